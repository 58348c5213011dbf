Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_CursosSuperiores table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_CursosSuperiore
		Inherits ActiveRecord(Of Me_CursosSuperiore)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps comes first so SetDefaults can see the column definitions. MarkNew flags the
		''' instance as a new record.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, no default logic runs. With True, ForceDefaults stands
		''' in for SetDefaults.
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
		''' Loads the row whose PK_CursoSuperior equals keyID after the defaults are applied;
		''' MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be Columns.Curso or Columns.Pk_CursoSuperior so it matches a
		''' ColumnName in the schema.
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
		''' Builds the schema lazily if BaseSchema is still Nothing, so static use works before any
		''' construction.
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
		''' Guarded by IsSchemaInitialized. Only two columns are added: Curso at index 0 and
		''' PK_CursoSuperior at index 1, and the typed column properties rely on that order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_CursosSuperiores", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarCurso As New TableSchema.TableColumn(schema)
				colvarCurso.ColumnName = "Curso"
				colvarCurso.DataType = DbType.String
				colvarCurso.MaxLength = 0
				colvarCurso.AutoIncrement = False
				colvarCurso.IsNullable = True
				colvarCurso.IsPrimaryKey = False
				colvarCurso.IsForeignKey = False
				colvarCurso.IsReadOnly = False
				schema.Columns.Add(colvarCurso)

				' The key is auto-incremented and cannot be null, unlike Curso.
				Dim colvarPk_CursoSuperior As New TableSchema.TableColumn(schema)
				colvarPk_CursoSuperior.ColumnName = "PK_CursoSuperior"
				colvarPk_CursoSuperior.DataType = DbType.Int32
				colvarPk_CursoSuperior.MaxLength = 0
				colvarPk_CursoSuperior.AutoIncrement = True
				colvarPk_CursoSuperior.IsNullable = False
				colvarPk_CursoSuperior.IsPrimaryKey = True
				colvarPk_CursoSuperior.IsForeignKey = False
				colvarPk_CursoSuperior.IsReadOnly = False
				schema.Columns.Add(colvarPk_CursoSuperior)

				' Publishes the schema as BaseSchema and registers it with the
				' SubSonicProviderPessoal provider under "ME_CursosSuperiores".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_CursosSuperiores", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema so the table definition is built before the Query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Curso")> _
		Public Property Curso() As String
			Get
				Return GetColumnValue(Of String)(Columns.Curso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Curso, value)
			End Set
		End Property

		<XmlAttribute("Pk_CursoSuperior")> _
		Public Property Pk_CursoSuperior() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CursoSuperior)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CursoSuperior, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 because PK_CursoSuperior is the second and last column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_CursoSuperiorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Pk_CursoSuperior holds "PK_CursoSuperior", with an upper-case PK, to match the schema's
		''' ColumnName, not the member name.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Curso As String = "Curso"
			Public Shared Pk_CursoSuperior As String = "PK_CursoSuperior"
		End Structure
#End Region
	End Class
End Namespace
