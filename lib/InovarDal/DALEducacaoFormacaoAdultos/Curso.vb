Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALEducacaoFormacaoAdultos
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_Curso table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Curso
		Inherits ActiveRecord(Of Curso)

#Region ".ctors and Default Settings"
		''' <summary>
		''' A new, unsaved record is built in three steps. First the shared schema is built, so the
		''' defaults and MarkNew have a table to work against. Then the column defaults are applied.
		''' Last, the row is flagged new, so a later save inserts instead of updating.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' InitSetDefaults is skipped here. With useDatabaseDefaults False the columns start with
		''' no defaults applied at all, and with True ForceDefaults runs in its place. Either way
		''' the record ends up marked new.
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
		''' Loads an existing C_Curso row by its primary key, PK_Curso. SetSQLProps runs first so
		''' the schema exists before LoadByKey uses it.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. Pass a name from the Columns structure, for example
		''' Columns.Designacao, so it matches the schema's ColumnName exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter come through here. It only forwards to
		''' GetTableSchema, which builds nothing once the schema is initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor that builds the schema if BaseSchema is still Nothing. This lets
		''' CreateQuery and the typed column properties run before any instance exists.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name SubSonicProviderEFA appears here, in the AddSchema call below
				' and in DB.Provider, so all three must change together.
				Dim schema As New TableSchema.Table("C_Curso", TableType.Table, DataService.GetInstance("SubSonicProviderEFA"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, PK_Curso at index 0 through Opcoes at index
				' 3. The typed column properties read them by those indexes. Only the key is
				' auto-incremented and non-nullable.
				Dim colvarPk_Curso As New TableSchema.TableColumn(schema)
				colvarPk_Curso.ColumnName = "PK_Curso"
				colvarPk_Curso.DataType = DbType.Int32
				colvarPk_Curso.MaxLength = 0
				colvarPk_Curso.AutoIncrement = True
				colvarPk_Curso.IsNullable = False
				colvarPk_Curso.IsPrimaryKey = True
				colvarPk_Curso.IsForeignKey = False
				colvarPk_Curso.IsReadOnly = False
				schema.Columns.Add(colvarPk_Curso)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				Dim colvarNiveis As New TableSchema.TableColumn(schema)
				colvarNiveis.ColumnName = "Niveis"
				colvarNiveis.DataType = DbType.String
				colvarNiveis.MaxLength = 0
				colvarNiveis.AutoIncrement = False
				colvarNiveis.IsNullable = True
				colvarNiveis.IsPrimaryKey = False
				colvarNiveis.IsForeignKey = False
				colvarNiveis.IsReadOnly = False
				schema.Columns.Add(colvarNiveis)

				Dim colvarOpcoes As New TableSchema.TableColumn(schema)
				colvarOpcoes.ColumnName = "Opcoes"
				colvarOpcoes.DataType = DbType.String
				colvarOpcoes.MaxLength = 0
				colvarOpcoes.AutoIncrement = False
				colvarOpcoes.IsNullable = True
				colvarOpcoes.IsPrimaryKey = False
				colvarOpcoes.IsForeignKey = False
				colvarOpcoes.IsReadOnly = False
				schema.Columns.Add(colvarOpcoes)

				' Stores the finished schema as this type's BaseSchema and registers it with the
				' provider under the table name C_Curso.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEFA").AddSchema("C_Curso", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Curso")> _
		Public Property Pk_Curso() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Curso)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Curso, value)
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		<XmlAttribute("Niveis")> _
		Public Property Niveis() As String
			Get
				Return GetColumnValue(Of String)(Columns.Niveis)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Niveis, value)
			End Set
		End Property

		<XmlAttribute("Opcoes")> _
		Public Property Opcoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Opcoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Opcoes, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Reads by position, so moving a column in GetTableSchema would silently make this return
		''' a different column.
		''' </summary>
		Public Shared ReadOnly Property Pk_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NiveisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property OpcoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x exists only because a VB Structure must declare at least one instance member. The
		''' shared strings carry the database column names with their casing, e.g. Columns.Pk_Curso
		''' holds PK_Curso, and the properties pass them to GetColumnValue and SetColumnValue.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Curso As String = "PK_Curso"
			Public Shared Designacao As String = "Designacao"
			Public Shared Niveis As String = "Niveis"
			Public Shared Opcoes As String = "Opcoes"
		End Structure
#End Region
	End Class
End Namespace
