Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ExportacaoMISIDadosPreEscolar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ExportacaoMISIDadosPreEscolar
		Inherits ActiveRecord(Of ExportacaoMISIDadosPreEscolar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row. SetSQLProps runs first because SetDefaults and every column
		''' accessor read the schema. MarkNew then flags the record as new, so a later save inserts
		''' a row and leaves the auto-increment key to the database.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. With useDatabaseDefaults True, ForceDefaults fills the columns
		''' instead; with False, no default pass runs before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its PK_ExportacaoMISIDadosPreEscolar value. Unlike the
		''' parameterless constructor it does not call MarkNew, since the record is read from the
		''' database.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. Pass a name from Columns, e.g. Columns.Fk_Escola with 12,
		''' because those strings carry the database spelling ("FK_Escola"), not the property
		''' spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' BaseSchema stays Nothing until GetTableSchema has run once, so the first access
				' builds the schema and later calls return the cached table.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The IsSchemaInitialized guard builds and registers the table definition only once.
			' The three columns are added in the order the Typed Columns accessors index as 0, 1
			' and 2.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_ExportacaoMISIDadosPreEscolar", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ExportacaoMISIDadosPreEscolar As New TableSchema.TableColumn(schema)
				colvarPk_ExportacaoMISIDadosPreEscolar.ColumnName = "PK_ExportacaoMISIDadosPreEscolar"
				colvarPk_ExportacaoMISIDadosPreEscolar.DataType = DbType.Int32
				colvarPk_ExportacaoMISIDadosPreEscolar.MaxLength = 0
				colvarPk_ExportacaoMISIDadosPreEscolar.AutoIncrement = True
				colvarPk_ExportacaoMISIDadosPreEscolar.IsNullable = False
				colvarPk_ExportacaoMISIDadosPreEscolar.IsPrimaryKey = True
				colvarPk_ExportacaoMISIDadosPreEscolar.IsForeignKey = False
				colvarPk_ExportacaoMISIDadosPreEscolar.IsReadOnly = False
				schema.Columns.Add(colvarPk_ExportacaoMISIDadosPreEscolar)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarMomento As New TableSchema.TableColumn(schema)
				colvarMomento.ColumnName = "Momento"
				colvarMomento.DataType = DbType.String
				colvarMomento.MaxLength = 0
				colvarMomento.AutoIncrement = False
				colvarMomento.IsNullable = True
				colvarMomento.IsPrimaryKey = False
				colvarMomento.IsForeignKey = False
				colvarMomento.IsReadOnly = False
				schema.Columns.Add(colvarMomento)

				BaseSchema = schema
				' Uses the same provider name as the GetInstance call above, so the schema is
				' registered with the provider the table was built for.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_ExportacaoMISIDadosPreEscolar", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ExportacaoMISIDadosPreEscolar")> _
		Public Property Pk_ExportacaoMISIDadosPreEscolar() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ExportacaoMISIDadosPreEscolar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ExportacaoMISIDadosPreEscolar, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A null FK_Escola reads as 0, so a stored 0 and a null look alike here. Check
				' Fk_EscolaHasValue when the difference matters.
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
				' Setting False writes null. Setting True only fills a null column with 0 and
				' leaves an existing value alone, e.g. 15 stays 15.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Momento")> _
		Public Property Momento() As String
			Get
				Return GetColumnValue(Of String)(Columns.Momento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Momento, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ExportacaoMISIDadosPreEscolarColumn() As TableSchema.TableColumn
			Get
				' Index is positional: reordering the Columns.Add calls in GetTableSchema changes
				' which column each of these accessors returns.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property MomentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Unused field. A Visual Basic structure must declare at least one instance member,
			''' and the column names below are all Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ExportacaoMISIDadosPreEscolar As String = "PK_ExportacaoMISIDadosPreEscolar"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Momento As String = "Momento"
		End Structure
#End Region
	End Class
End Namespace
