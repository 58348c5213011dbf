Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_RegulamentoFCT table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RegulamentoFCT
		Inherits ActiveRecord(Of RegulamentoFCT)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The shared schema is prepared first, then the column defaults are applied. MarkNew makes
		''' a later Save insert a new D_RegulamentoFCT row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' ForceDefaults is used instead of SetDefaults when useDatabaseDefaults is True. When it
		''' is False, no defaults are set. The record is marked new either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The one place where SetDefaults is called, shared by three of the constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_RegulamentoFCT equals keyID, after defaults have been applied.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching columnName to columnValue. Use a name from the Columns structure.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor. It defers to GetTableSchema, which builds the schema
		''' once per type.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Built on first access, so shared members work before any instance exists.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Runs only while IsSchemaInitialized is False. The Add order below fixes the positions
		''' that the typed column properties read.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_RegulamentoFCT", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_RegulamentoFCT As New TableSchema.TableColumn(schema)
				colvarPk_RegulamentoFCT.ColumnName = "PK_RegulamentoFCT"
				colvarPk_RegulamentoFCT.DataType = DbType.Int32
				colvarPk_RegulamentoFCT.MaxLength = 0
				' The database supplies this key on insert.
				colvarPk_RegulamentoFCT.AutoIncrement = True
				colvarPk_RegulamentoFCT.IsNullable = False
				colvarPk_RegulamentoFCT.IsPrimaryKey = True
				colvarPk_RegulamentoFCT.IsForeignKey = False
				colvarPk_RegulamentoFCT.IsReadOnly = False
				schema.Columns.Add(colvarPk_RegulamentoFCT)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				' FK_Escola references D_Escola. Being nullable, it comes with Fk_EscolaHasValue.
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarClausula As New TableSchema.TableColumn(schema)
				colvarClausula.ColumnName = "Clausula"
				colvarClausula.DataType = DbType.String
				' Clausula and Titulo are declared with a maximum length of 255. Descricao is
				' declared with MaxLength 0.
				colvarClausula.MaxLength = 255
				colvarClausula.AutoIncrement = False
				colvarClausula.IsNullable = True
				colvarClausula.IsPrimaryKey = False
				colvarClausula.IsForeignKey = False
				colvarClausula.IsReadOnly = False
				schema.Columns.Add(colvarClausula)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				Dim colvarTitulo As New TableSchema.TableColumn(schema)
				colvarTitulo.ColumnName = "Titulo"
				colvarTitulo.DataType = DbType.String
				colvarTitulo.MaxLength = 255
				colvarTitulo.AutoIncrement = False
				colvarTitulo.IsNullable = True
				colvarTitulo.IsPrimaryKey = False
				colvarTitulo.IsForeignKey = False
				colvarTitulo.IsReadOnly = False
				schema.Columns.Add(colvarTitulo)

				' Stored in the base class and registered with the SubSonicProvider provider under
				' "D_RegulamentoFCT".
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_RegulamentoFCT", schema)
			End If
		End Sub

		''' <summary>
		''' Legacy Query over the table. Going through Schema guarantees the schema exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RegulamentoFCT")> _
		Public Property Pk_RegulamentoFCT() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RegulamentoFCT)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RegulamentoFCT, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' NULL is returned as 0, so a regulation with no school and one stored with school
				' 0 look alike here.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only when the column is NULL, so an existing
				' school id such as 7 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Clausula")> _
		Public Property Clausula() As String
			Get
				' No HasValue companion exists for the string columns. The getter returns what
				' GetColumnValue yields.
				Return GetColumnValue(Of String)(Columns.Clausula)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Clausula, value)
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Titulo")> _
		Public Property Titulo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Titulo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Titulo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 is PK_RegulamentoFCT, the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_RegulamentoFCTColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Position 1 is FK_Escola, the second column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ClausulaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property TituloColumn() As TableSchema.TableColumn
			Get
				' Position 4 is Titulo, the last column added. A new column needs its own accessor
				' with the next position.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database spellings of the column names, such as "FK_Escola". The properties and the
		''' load-by-column constructor use them.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_RegulamentoFCT As String = "PK_RegulamentoFCT"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Clausula As String = "Clausula"
			Public Shared Descricao As String = "Descricao"
			Public Shared Titulo As String = "Titulo"
		End Structure
#End Region
	End Class
End Namespace
