Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the grupoescalao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class GrupoEscalao
		Inherits ActiveRecord(Of GrupoEscalao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared schema first, because SetDefaults and every column read or
		''' write look columns up in it. It then applies defaults and marks the record new, so a
		''' later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor never calls SetDefaults. True applies ForceDefaults instead, and False
		''' applies no defaults at all before the record is marked new.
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
		''' Loads the row whose PK_GrupoEscalao equals keyID. Defaults are set before the load, and
		''' MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Picks the row by any column. Pass a name from the Columns structure so that it matches a
		''' ColumnName set in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter pass through here, so one schema per type is
		''' built and shared by all instances.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Lets shared members such as CreateQuery and the typed column properties build
				' the schema before any instance exists.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The guard stops the column list from being built and registered again on later
			' calls.
			If Not IsSchemaInitialized Then
				' The provider name must match a configured provider. The table name here is also
				' the key passed to AddSchema at the end, so the two strings must stay equal.
				Dim schema As New TableSchema.Table("grupoescalao", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column order here fixes the indexes that the typed column properties return:
				' PK_GrupoEscalao is 0, IDCategoria is 1 and Pessoal is 2. Reordering or inserting
				' columns means updating those indexes.
				Dim colvarPk_GrupoEscalao As New TableSchema.TableColumn(schema)
				colvarPk_GrupoEscalao.ColumnName = "PK_GrupoEscalao"
				colvarPk_GrupoEscalao.DataType = DbType.Int32
				colvarPk_GrupoEscalao.MaxLength = 0
				' Because the key is auto-incremented, the database supplies it on insert.
				colvarPk_GrupoEscalao.AutoIncrement = True
				colvarPk_GrupoEscalao.IsNullable = False
				colvarPk_GrupoEscalao.IsPrimaryKey = True
				colvarPk_GrupoEscalao.IsForeignKey = False
				colvarPk_GrupoEscalao.IsReadOnly = False
				schema.Columns.Add(colvarPk_GrupoEscalao)

				Dim colvarIDCategoria As New TableSchema.TableColumn(schema)
				colvarIDCategoria.ColumnName = "IDCategoria"
				colvarIDCategoria.DataType = DbType.Int32
				colvarIDCategoria.MaxLength = 0
				colvarIDCategoria.AutoIncrement = False
				colvarIDCategoria.IsNullable = True
				colvarIDCategoria.IsPrimaryKey = False
				colvarIDCategoria.IsForeignKey = False
				colvarIDCategoria.IsReadOnly = False
				schema.Columns.Add(colvarIDCategoria)

				Dim colvarPessoal As New TableSchema.TableColumn(schema)
				colvarPessoal.ColumnName = "Pessoal"
				colvarPessoal.DataType = DbType.String
				colvarPessoal.MaxLength = 0
				colvarPessoal.AutoIncrement = False
				colvarPessoal.IsNullable = True
				colvarPessoal.IsPrimaryKey = False
				colvarPessoal.IsForeignKey = False
				colvarPessoal.IsReadOnly = False
				schema.Columns.Add(colvarPessoal)

				' The schema becomes the shared BaseSchema only after all three columns are added.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("grupoescalao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_GrupoEscalao")> _
		Public Property Pk_GrupoEscalao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_GrupoEscalao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_GrupoEscalao, value)
			End Set
		End Property

		<XmlAttribute("IDCategoria")> _
		Public Property IDCategoria() As Integer
			Get
				' A null IDCategoria reads as 0, so a stored 0 looks the same as null here. Check
				' IDCategoriaHasValue when the difference matters.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDCategoria)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDCategoria, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDCategoriaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDCategoria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False always stores null. True fills in 0 only when the column is null: null
				' becomes 0, but an existing 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDCategoria)
				If Not value Then
					SetColumnValue(Columns.IDCategoria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDCategoria, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pessoal")> _
		Public Property Pessoal() As String
			Get
				' A String can already hold Nothing, so this column has no HasValue companion.
				Return GetColumnValue(Of String)(Columns.Pessoal)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Pessoal, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_GrupoEscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property IDCategoriaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name constants used with GetColumnValue, SetColumnValue and
		''' LoadByParam. Their values are the database names, so Pk_GrupoEscalao maps to
		''' "PK_GrupoEscalao" with different casing.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must declare at least one instance member, and this field meets that
			''' rule.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_GrupoEscalao As String = "PK_GrupoEscalao"
			Public Shared IDCategoria As String = "IDCategoria"
			Public Shared Pessoal As String = "Pessoal"
		End Structure
#End Region
	End Class
End Namespace
