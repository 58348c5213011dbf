Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_LigacaoExameDisciplinaENE table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LigacaoExameDisciplinaENE
		Inherits ActiveRecord(Of LigacaoExameDisciplinaENE)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The D_LigacaoExameDisciplinaENE schema is registered before SetDefaults needs its
		''' columns. MarkNew then makes a later save insert a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, neither SetDefaults nor ForceDefaults runs. With True, only ForceDefaults
		''' runs, which differs from the parameterless constructor.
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
		''' Applies defaults first and then loads by PK_LigacaoExameDisciplinaENE, so whatever the
		''' load fills in replaces those defaults.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Pass a database column name, for example Columns.CodExame, whose value is "CodExame".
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
		''' Builds and registers the schema on first use if no constructor has done so yet.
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
		''' The IsSchemaInitialized guard makes this a one-time build per type. The four Adds
		''' produce indexes 0 to 3, which the typed column accessors rely on.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_LigacaoExameDisciplinaENE", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_LigacaoExameDisciplinaENE As New TableSchema.TableColumn(schema)
				colvarPk_LigacaoExameDisciplinaENE.ColumnName = "PK_LigacaoExameDisciplinaENE"
				colvarPk_LigacaoExameDisciplinaENE.DataType = DbType.Int32
				colvarPk_LigacaoExameDisciplinaENE.MaxLength = 0
				colvarPk_LigacaoExameDisciplinaENE.AutoIncrement = True
				colvarPk_LigacaoExameDisciplinaENE.IsNullable = False
				colvarPk_LigacaoExameDisciplinaENE.IsPrimaryKey = True
				colvarPk_LigacaoExameDisciplinaENE.IsForeignKey = False
				colvarPk_LigacaoExameDisciplinaENE.IsReadOnly = False
				schema.Columns.Add(colvarPk_LigacaoExameDisciplinaENE)

				' A nullable string column. Unlike the nullable integer columns, it has no
				' HasValue companion.
				Dim colvarCodExame As New TableSchema.TableColumn(schema)
				colvarCodExame.ColumnName = "CodExame"
				colvarCodExame.DataType = DbType.String
				colvarCodExame.MaxLength = 0
				colvarCodExame.AutoIncrement = False
				colvarCodExame.IsNullable = True
				colvarCodExame.IsPrimaryKey = False
				colvarCodExame.IsForeignKey = False
				colvarCodExame.IsReadOnly = False
				schema.Columns.Add(colvarCodExame)

				' A nullable Int32, exposed through Fk_DisciplinaENES and
				' Fk_DisciplinaENESHasValue below.
				Dim colvarFk_DisciplinaENES As New TableSchema.TableColumn(schema)
				colvarFk_DisciplinaENES.ColumnName = "FK_DisciplinaENES"
				colvarFk_DisciplinaENES.DataType = DbType.Int32
				colvarFk_DisciplinaENES.MaxLength = 0
				colvarFk_DisciplinaENES.AutoIncrement = False
				colvarFk_DisciplinaENES.IsNullable = True
				colvarFk_DisciplinaENES.IsPrimaryKey = False
				colvarFk_DisciplinaENES.IsForeignKey = False
				colvarFk_DisciplinaENES.IsReadOnly = False
				schema.Columns.Add(colvarFk_DisciplinaENES)

				Dim colvarCodDisciplinaStr As New TableSchema.TableColumn(schema)
				colvarCodDisciplinaStr.ColumnName = "CodDisciplinaStr"
				colvarCodDisciplinaStr.DataType = DbType.String
				colvarCodDisciplinaStr.MaxLength = 0
				colvarCodDisciplinaStr.AutoIncrement = False
				colvarCodDisciplinaStr.IsNullable = True
				colvarCodDisciplinaStr.IsPrimaryKey = False
				colvarCodDisciplinaStr.IsForeignKey = False
				colvarCodDisciplinaStr.IsReadOnly = False
				schema.Columns.Add(colvarCodDisciplinaStr)

				BaseSchema = schema
				' Registered under the table name with the same provider used to build it, so
				' queries from CreateQuery resolve against this definition.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_LigacaoExameDisciplinaENE", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_LigacaoExameDisciplinaENE")> _
		Public Property Pk_LigacaoExameDisciplinaENE() As Integer
			Get
				' The schema makes this key not nullable and auto-increment, so reading it needs
				' no NULL check.
				Return GetColumnValue(Of Integer)(Columns.Pk_LigacaoExameDisciplinaENE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LigacaoExameDisciplinaENE, value)
			End Set
		End Property

		<XmlAttribute("CodExame")> _
		Public Property CodExame() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodExame)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodExame, value)
			End Set
		End Property

		<XmlAttribute("Fk_DisciplinaENES")> _
		Public Property Fk_DisciplinaENES() As Integer
			Get
				' A NULL FK_DisciplinaENES reads as 0. Check Fk_DisciplinaENESHasValue whenever 0
				' could also be a real stored value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaENES)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning through this property always writes a number, never NULL.
				SetColumnValue(Columns.Fk_DisciplinaENES, value)
			End Set
		End Property

		''' <summary>
		''' Left out of XML, so only the Fk_DisciplinaENES attribute is written, and a NULL travels
		''' as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinaENESHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaENES) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaENES)
				' Setting False writes NULL. Setting True writes 0 if the column is NULL, and
				' changes nothing if it already holds a value, say 12.
				If Not value Then
					SetColumnValue(Columns.Fk_DisciplinaENES, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DisciplinaENES, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CodDisciplinaStr")> _
		Public Property CodDisciplinaStr() As String
			Get
				' Returns Nothing when the column is NULL.
				Return GetColumnValue(Of String)(Columns.CodDisciplinaStr)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodDisciplinaStr, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Add in GetTableSchema, and the accessors below follow the same
		''' order, so CodDisciplinaStrColumn is index 3.
		''' </summary>
		Public Shared ReadOnly Property Pk_LigacaoExameDisciplinaENEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodExameColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaENESColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CodDisciplinaStrColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x exists only because a Visual Basic structure needs one instance member. The shared
		''' strings give the database spelling of each column, with PK_ and FK_ in capitals unlike
		''' the property names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_LigacaoExameDisciplinaENE As String = "PK_LigacaoExameDisciplinaENE"
			Public Shared CodExame As String = "CodExame"
			Public Shared Fk_DisciplinaENES As String = "FK_DisciplinaENES"
			Public Shared CodDisciplinaStr As String = "CodDisciplinaStr"
		End Structure
#End Region
	End Class
End Namespace
