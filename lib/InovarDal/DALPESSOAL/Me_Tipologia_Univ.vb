Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_Tipologia_Univ table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_Tipologia_Univ
		Inherits ActiveRecord(Of Me_Tipologia_Univ)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record: schema, then defaults, then MarkNew so a save inserts.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False skips every default step; True applies ForceDefaults instead of SetDefaults.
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
		''' Loads the row whose PK_Tipologia_Univ equals keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column such as Columns.Descricao; the name must match the database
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
		''' <summary>
		''' Builds the schema on first read, so static callers never get Nothing.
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
		''' Runs once while IsSchemaInitialized is false. Descricao is added before the key, so the
		''' key sits at index 1.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_Tipologia_Univ", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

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

				Dim colvarPk_Tipologia_Univ As New TableSchema.TableColumn(schema)
				colvarPk_Tipologia_Univ.ColumnName = "PK_Tipologia_Univ"
				colvarPk_Tipologia_Univ.DataType = DbType.Int32
				colvarPk_Tipologia_Univ.MaxLength = 0
				' The key is produced by the database on insert and is meaningless before the
				' first save.
				colvarPk_Tipologia_Univ.AutoIncrement = True
				colvarPk_Tipologia_Univ.IsNullable = False
				colvarPk_Tipologia_Univ.IsPrimaryKey = True
				colvarPk_Tipologia_Univ.IsForeignKey = False
				colvarPk_Tipologia_Univ.IsReadOnly = False
				schema.Columns.Add(colvarPk_Tipologia_Univ)

				' Stored on the class and registered with the "SubSonicProviderPessoal" provider
				' so table-name lookups resolve here.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_Tipologia_Univ", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				' The column is nullable, so rows may carry no description.
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Pk_Tipologia_Univ")> _
		Public Property Pk_Tipologia_Univ() As Integer
			Get
				' The key is non-nullable, so it is read directly without NULL handling.
				Return GetColumnValue(Of Integer)(Columns.Pk_Tipologia_Univ)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Tipologia_Univ, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				' Index 0 is Descricao because of the add order in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_Tipologia_UnivColumn() As TableSchema.TableColumn
			Get
				' Index 1 is the key; changing the column order would break this.
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names; note "PK_Tipologia_Univ" versus the property Pk_Tipologia_Univ.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Descricao As String = "Descricao"
			Public Shared Pk_Tipologia_Univ As String = "PK_Tipologia_Univ"
		End Structure
#End Region
	End Class
End Namespace
