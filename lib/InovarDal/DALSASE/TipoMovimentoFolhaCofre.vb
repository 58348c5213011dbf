Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_TipoMovimentoFolhaCofre table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipoMovimentoFolhaCofre
		Inherits ActiveRecord(Of TipoMovimentoFolhaCofre)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record. The schema is built first so that column reads and writes
		''' can find their columns. SetDefaults then fills the starting column values. MarkNew flags
		''' the record as new, so a later save inserts a row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. When
		''' useDatabaseDefaults is True it calls ForceDefaults instead. When it is False, no
		''' defaults are applied before the record is marked new.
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
		''' Loads an existing row through LoadByKey, matching keyID against the primary key column
		''' PK_TipoMovimentoFolhaCofres. MarkNew is not called, so the record's state comes from the
		''' load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. Pass a name from the Columns structure so that it matches the
		''' ColumnName strings defined in GetTableSchema exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching any column, because GetColumnValue and
		''' SetColumnValue depend on the table schema already existing.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access if BaseSchema is still Nothing. This lets shared
		''' callers such as CreateQuery and the typed column accessors work before any instance
		''' exists.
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
		''' The IsSchemaInitialized guard makes every call after the first a no-op. Columns are
		''' added in a fixed order, and the Typed Columns accessors rely on that order by numeric
		''' index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_TipoMovimentoFolhaCofre", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' This is the real primary key. It is auto-increment and not nullable, so the
				' database assigns its value on insert.
				Dim colvarPk_TipoMovimentoFolhaCofres As New TableSchema.TableColumn(schema)
				colvarPk_TipoMovimentoFolhaCofres.ColumnName = "PK_TipoMovimentoFolhaCofres"
				colvarPk_TipoMovimentoFolhaCofres.DataType = DbType.Int32
				colvarPk_TipoMovimentoFolhaCofres.MaxLength = 0
				colvarPk_TipoMovimentoFolhaCofres.AutoIncrement = True
				colvarPk_TipoMovimentoFolhaCofres.IsNullable = False
				colvarPk_TipoMovimentoFolhaCofres.IsPrimaryKey = True
				colvarPk_TipoMovimentoFolhaCofres.IsForeignKey = False
				colvarPk_TipoMovimentoFolhaCofres.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoMovimentoFolhaCofres)

				Dim colvarCodigoInternoTipoMovimento As New TableSchema.TableColumn(schema)
				colvarCodigoInternoTipoMovimento.ColumnName = "CodigoInternoTipoMovimento"
				colvarCodigoInternoTipoMovimento.DataType = DbType.String
				colvarCodigoInternoTipoMovimento.MaxLength = 0
				colvarCodigoInternoTipoMovimento.AutoIncrement = False
				colvarCodigoInternoTipoMovimento.IsNullable = True
				colvarCodigoInternoTipoMovimento.IsPrimaryKey = False
				colvarCodigoInternoTipoMovimento.IsForeignKey = False
				colvarCodigoInternoTipoMovimento.IsReadOnly = False
				schema.Columns.Add(colvarCodigoInternoTipoMovimento)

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

				' Despite its near-identical name, this is a separate nullable integer column. It
				' is neither a key nor auto-increment, and it is distinct from
				' PK_TipoMovimentoFolhaCofres above.
				Dim colvarPk_TipoMovimentoFolhaCofre As New TableSchema.TableColumn(schema)
				colvarPk_TipoMovimentoFolhaCofre.ColumnName = "PK_TipoMovimentoFolhaCofre"
				colvarPk_TipoMovimentoFolhaCofre.DataType = DbType.Int32
				colvarPk_TipoMovimentoFolhaCofre.MaxLength = 0
				colvarPk_TipoMovimentoFolhaCofre.AutoIncrement = False
				colvarPk_TipoMovimentoFolhaCofre.IsNullable = True
				colvarPk_TipoMovimentoFolhaCofre.IsPrimaryKey = False
				colvarPk_TipoMovimentoFolhaCofre.IsForeignKey = False
				colvarPk_TipoMovimentoFolhaCofre.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoMovimentoFolhaCofre)

				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.String
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

				' Stores the finished schema as BaseSchema and registers it with the
				' SubSonicProviderSase provider under the table name, so the provider can resolve
				' this table by name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_TipoMovimentoFolhaCofre", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table. Reading the Schema property builds the schema if it
		''' does not exist yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TipoMovimentoFolhaCofres")> _
		Public Property Pk_TipoMovimentoFolhaCofres() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoMovimentoFolhaCofres)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoMovimentoFolhaCofres, value)
			End Set
		End Property

		<XmlAttribute("CodigoInternoTipoMovimento")> _
		Public Property CodigoInternoTipoMovimento() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoInternoTipoMovimento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoInternoTipoMovimento, value)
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

		<XmlAttribute("Pk_TipoMovimentoFolhaCofre")> _
		Public Property Pk_TipoMovimentoFolhaCofre() As Integer
			Get
				' The column is nullable, so a database null is reported as 0. Use
				' Pk_TipoMovimentoFolhaCofreHasValue to tell a null apart from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_TipoMovimentoFolhaCofre)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoMovimentoFolhaCofre, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML serialization. The getter returns True when the column is not null.
		''' Setting False stores null. Setting True stores 0 only when the column is currently null,
		''' so an existing value such as 7 stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property Pk_TipoMovimentoFolhaCofreHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_TipoMovimentoFolhaCofre) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_TipoMovimentoFolhaCofre)
				If Not value Then
					SetColumnValue(Columns.Pk_TipoMovimentoFolhaCofre, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_TipoMovimentoFolhaCofre, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Tipo")> _
		Public Property Tipo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Tipo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed column accessors look columns up in Schema.Columns by position. Index 0 must match
		''' the order of the Add calls in GetTableSchema, and reordering those calls would change
		''' what each accessor returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoMovimentoFolhaCofresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoInternoTipoMovimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_TipoMovimentoFolhaCofreColumn() As TableSchema.TableColumn
			Get
				' Index 3 is PK_TipoMovimentoFolhaCofre, the fourth column added. The primary key
				' PK_TipoMovimentoFolhaCofres sits at index 0.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name keys used by every property getter and setter. Each value must equal the
		''' ColumnName set in GetTableSchema, including the uppercase PK_ prefix.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB structure must declare at least one instance member, which is the only thing
			''' this field provides. All the names below are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_TipoMovimentoFolhaCofres As String = "PK_TipoMovimentoFolhaCofres"
			Public Shared CodigoInternoTipoMovimento As String = "CodigoInternoTipoMovimento"
			Public Shared Descricao As String = "Descricao"
			Public Shared Pk_TipoMovimentoFolhaCofre As String = "PK_TipoMovimentoFolhaCofre"
			Public Shared Tipo As String = "Tipo"
		End Structure
#End Region
	End Class
End Namespace
