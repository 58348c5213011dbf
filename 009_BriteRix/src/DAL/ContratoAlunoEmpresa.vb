Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ContratoAlunoEmpresa table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ContratoAlunoEmpresa
		Inherits ActiveRecord(Of ContratoAlunoEmpresa)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares a new contract record. The schema is ensured, defaults are applied, and MarkNew
		''' is called so a save inserts the row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' A variant that bypasses SetDefaults. It calls ForceDefaults only when requested, so
		''' New(False) leaves every column unset.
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
		''' Loads by primary key, with PK_ContratoAlunoEmpresa as the key column. Defaults are
		''' applied before the load overwrites them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the record whose named column equals columnValue, for example
		''' Columns.Fk_MatriculaAlunoFCT with a matriculation key.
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
		''' <summary>
		''' The lazy check means the typed column properties and CreateQuery work from shared code
		''' before any record exists.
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
		''' Builds the five-column description once, guarded by IsSchemaInitialized. The order is
		''' key, Clausula, FK_MatriculaAlunoFCT, TituloClausula, Contrato.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_ContratoAlunoEmpresa", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ContratoAlunoEmpresa As New TableSchema.TableColumn(schema)
				colvarPk_ContratoAlunoEmpresa.ColumnName = "PK_ContratoAlunoEmpresa"
				colvarPk_ContratoAlunoEmpresa.DataType = DbType.Int32
				colvarPk_ContratoAlunoEmpresa.MaxLength = 0
				colvarPk_ContratoAlunoEmpresa.AutoIncrement = True
				colvarPk_ContratoAlunoEmpresa.IsNullable = False
				colvarPk_ContratoAlunoEmpresa.IsPrimaryKey = True
				colvarPk_ContratoAlunoEmpresa.IsForeignKey = False
				colvarPk_ContratoAlunoEmpresa.IsReadOnly = False
				schema.Columns.Add(colvarPk_ContratoAlunoEmpresa)

				' Clausula and TituloClausula declare MaxLength 255, while Contrato below declares
				' 0.
				Dim colvarClausula As New TableSchema.TableColumn(schema)
				colvarClausula.ColumnName = "Clausula"
				colvarClausula.DataType = DbType.String
				colvarClausula.MaxLength = 255
				colvarClausula.AutoIncrement = False
				colvarClausula.IsNullable = True
				colvarClausula.IsPrimaryKey = False
				colvarClausula.IsForeignKey = False
				colvarClausula.IsReadOnly = False
				schema.Columns.Add(colvarClausula)

				' A nullable foreign key pointing at M_MatriculaAlunoFCT. The matching property
				' maps its null to 0.
				Dim colvarFk_MatriculaAlunoFCT As New TableSchema.TableColumn(schema)
				colvarFk_MatriculaAlunoFCT.ColumnName = "FK_MatriculaAlunoFCT"
				colvarFk_MatriculaAlunoFCT.DataType = DbType.Int32
				colvarFk_MatriculaAlunoFCT.MaxLength = 0
				colvarFk_MatriculaAlunoFCT.AutoIncrement = False
				colvarFk_MatriculaAlunoFCT.IsNullable = True
				colvarFk_MatriculaAlunoFCT.IsPrimaryKey = False
				colvarFk_MatriculaAlunoFCT.IsForeignKey = True
				colvarFk_MatriculaAlunoFCT.IsReadOnly = False
				colvarFk_MatriculaAlunoFCT.ForeignKeyTableName = "M_MatriculaAlunoFCT"
				schema.Columns.Add(colvarFk_MatriculaAlunoFCT)

				Dim colvarTituloClausula As New TableSchema.TableColumn(schema)
				colvarTituloClausula.ColumnName = "TituloClausula"
				colvarTituloClausula.DataType = DbType.String
				colvarTituloClausula.MaxLength = 255
				colvarTituloClausula.AutoIncrement = False
				colvarTituloClausula.IsNullable = True
				colvarTituloClausula.IsPrimaryKey = False
				colvarTituloClausula.IsForeignKey = False
				colvarTituloClausula.IsReadOnly = False
				schema.Columns.Add(colvarTituloClausula)

				' The fifth and last column, at index 4 in ContratoColumn.
				Dim colvarContrato As New TableSchema.TableColumn(schema)
				colvarContrato.ColumnName = "Contrato"
				colvarContrato.DataType = DbType.String
				colvarContrato.MaxLength = 0
				colvarContrato.AutoIncrement = False
				colvarContrato.IsNullable = True
				colvarContrato.IsPrimaryKey = False
				colvarContrato.IsForeignKey = False
				colvarContrato.IsReadOnly = False
				schema.Columns.Add(colvarContrato)

				' Publishes the schema through BaseSchema and registers it with the named
				' provider, so later calls skip the build.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_ContratoAlunoEmpresa", schema)
			End If
		End Sub

		''' <summary>
		''' Creates a Query over this table; Schema builds the table description first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ContratoAlunoEmpresa")> _
		Public Property Pk_ContratoAlunoEmpresa() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ContratoAlunoEmpresa)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ContratoAlunoEmpresa, value)
			End Set
		End Property

		<XmlAttribute("Clausula")> _
		Public Property Clausula() As String
			Get
				Return GetColumnValue(Of String)(Columns.Clausula)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Clausula, value)
			End Set
		End Property

		''' <summary>
		''' Reads null as 0. For example, an unlinked contract returns 0, and so does one that
		''' stores 0; Fk_MatriculaAlunoFCTHasValue is the way to tell them apart.
		''' </summary>
		<XmlAttribute("Fk_MatriculaAlunoFCT")> _
		Public Property Fk_MatriculaAlunoFCT() As Integer
			Get
				' Read as Nullable(Of Integer) because the schema allows null here.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoFCT)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatriculaAlunoFCT, value)
			End Set
		End Property

		''' <summary>
		''' Ignored by XML serialization. It reports or changes whether the foreign key column is
		''' null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatriculaAlunoFCTHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoFCT) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read up front so that a True assignment can avoid replacing
				' an existing key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoFCT)
				If Not value Then
					' Setting False stores a database null regardless of the current value.
					SetColumnValue(Columns.Fk_MatriculaAlunoFCT, Nothing)
				ElseIf columnValue Is Nothing Then
					' Setting True on a null column stores 0. For example, null becomes 0, while
					' an existing 12 is left unchanged.
					SetColumnValue(Columns.Fk_MatriculaAlunoFCT, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TituloClausula")> _
		Public Property TituloClausula() As String
			Get
				Return GetColumnValue(Of String)(Columns.TituloClausula)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TituloClausula, value)
			End Set
		End Property

		''' <summary>
		''' Returned as is, with Nothing when the column is null; no placeholder substitution is
		''' applied.
		''' </summary>
		<XmlAttribute("Contrato")> _
		Public Property Contrato() As String
			Get
				Return GetColumnValue(Of String)(Columns.Contrato)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Contrato, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ContratoAlunoEmpresaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ClausulaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 corresponds to FK_MatriculaAlunoFCT, the third column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_MatriculaAlunoFCTColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property TituloClausulaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ContratoColumn() As TableSchema.TableColumn
			Get
				' Index 4 is valid only while Contrato remains the fifth Add call in
				' GetTableSchema.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names for every accessor. They must equal the ColumnName strings in
		''' GetTableSchema, including the upper-case "PK_" and "FK_" prefixes.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Required because a VB Structure needs at least one instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ContratoAlunoEmpresa As String = "PK_ContratoAlunoEmpresa"
			Public Shared Clausula As String = "Clausula"
			Public Shared Fk_MatriculaAlunoFCT As String = "FK_MatriculaAlunoFCT"
			Public Shared TituloClausula As String = "TituloClausula"
			Public Shared Contrato As String = "Contrato"
		End Structure
#End Region
	End Class
End Namespace
