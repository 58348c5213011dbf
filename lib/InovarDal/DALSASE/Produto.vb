Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_Produto table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Produto
		Inherits ActiveRecord(Of Produto)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for insertion. The schema must be built first because SetDefaults
		''' and MarkNew work against the column list. MarkNew flags the instance as new, so a later
		''' save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This blank constructor skips SetDefaults. With True it applies the database column
		''' defaults through ForceDefaults. With False no defaults are applied at all. Either way
		''' the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper that gives the constructors calling it one shared default step, run before any
		''' load overwrites the values.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads one row by its primary key value. Unlike the blank constructors it does not call
		''' MarkNew, so the record's state is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column against a value. The column is named by a string, such as
		''' Columns.NomeProduto, rather than by the key.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It only delegates to GetTableSchema, whose guard
		''' makes repeated calls do nothing after the first build.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access while BaseSchema is still Nothing. This lets
		''' shared callers such as CreateQuery and the typed column properties work before any
		''' instance exists.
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
			' Skips the whole build once the base class reports the schema initialised, so the
			' table is defined and registered only once.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_Produto", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in this order, and the typed column properties read them back
				' by position 0 to 3. Reordering or inserting a column here shifts those indexes.
				Dim colvarPk_Produto As New TableSchema.TableColumn(schema)
				colvarPk_Produto.ColumnName = "PK_Produto"
				colvarPk_Produto.DataType = DbType.Int32
				colvarPk_Produto.MaxLength = 0
				' An identity key: AutoIncrement with IsNullable False leaves the value to the
				' database on insert rather than to the caller.
				colvarPk_Produto.AutoIncrement = True
				colvarPk_Produto.IsNullable = False
				colvarPk_Produto.IsPrimaryKey = True
				colvarPk_Produto.IsForeignKey = False
				colvarPk_Produto.IsReadOnly = False
				schema.Columns.Add(colvarPk_Produto)

				' Nullable foreign key recorded against S_Escola. ForeignKeyTableName is schema
				' metadata, and the FK_Escola setter passes through whatever integer it is given.
				Dim colvarFK_Escola As New TableSchema.TableColumn(schema)
				colvarFK_Escola.ColumnName = "FK_Escola"
				colvarFK_Escola.DataType = DbType.Int32
				colvarFK_Escola.MaxLength = 0
				colvarFK_Escola.AutoIncrement = False
				colvarFK_Escola.IsNullable = True
				colvarFK_Escola.IsPrimaryKey = False
				colvarFK_Escola.IsForeignKey = True
				colvarFK_Escola.IsReadOnly = False
				colvarFK_Escola.ForeignKeyTableName = "S_Escola"
				schema.Columns.Add(colvarFK_Escola)

				Dim colvarFK_ProdutoOutroPrograma As New TableSchema.TableColumn(schema)
				colvarFK_ProdutoOutroPrograma.ColumnName = "FK_ProdutoOutroPrograma"
				colvarFK_ProdutoOutroPrograma.DataType = DbType.Int32
				colvarFK_ProdutoOutroPrograma.MaxLength = 0
				colvarFK_ProdutoOutroPrograma.AutoIncrement = False
				colvarFK_ProdutoOutroPrograma.IsNullable = True
				colvarFK_ProdutoOutroPrograma.IsPrimaryKey = False
				colvarFK_ProdutoOutroPrograma.IsForeignKey = True
				colvarFK_ProdutoOutroPrograma.IsReadOnly = False
				colvarFK_ProdutoOutroPrograma.ForeignKeyTableName = "S_ProdutoOutroPrograma"
				schema.Columns.Add(colvarFK_ProdutoOutroPrograma)

				Dim colvarNomeProduto As New TableSchema.TableColumn(schema)
				colvarNomeProduto.ColumnName = "NomeProduto"
				colvarNomeProduto.DataType = DbType.String
				colvarNomeProduto.MaxLength = 0
				colvarNomeProduto.AutoIncrement = False
				colvarNomeProduto.IsNullable = True
				colvarNomeProduto.IsPrimaryKey = False
				colvarNomeProduto.IsForeignKey = False
				colvarNomeProduto.IsReadOnly = False
				schema.Columns.Add(colvarNomeProduto)

				' Stores the finished table as this class's schema, then registers it with the
				' SubSonicProviderSase provider under its table name. This is the same provider
				' the table was constructed with.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("P_Produto", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query bound to this table; reading Schema builds the schema
		''' first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Produto")> _
		Public Property Pk_Produto() As Integer
			Get
				' Read as a plain Integer with no null branch, because the column is declared
				' non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_Produto)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Produto, value)
			End Set
		End Property

		<XmlAttribute("FK_Escola")> _
		Public Property FK_Escola() As Integer
			Get
				' A database null is reported as 0, so a 0 here cannot be told apart from a stored
				' 0. Check FK_EscolaHasValue when the difference matters.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_Escola, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so the serialised FK_Escola attribute shows 0 for a null key.
		''' </summary>
		<XmlIgnore()> _
		Public Property FK_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Escola)
				' Setting False writes a database null. Setting True fills a null with 0 but
				' leaves an existing value alone, so 7 stays 7 while null becomes 0.
				If Not value Then
					SetColumnValue(Columns.FK_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FK_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FK_ProdutoOutroPrograma")> _
		Public Property FK_ProdutoOutroPrograma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_ProdutoOutroPrograma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_ProdutoOutroPrograma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FK_ProdutoOutroProgramaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FK_ProdutoOutroPrograma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_ProdutoOutroPrograma)
				If Not value Then
					SetColumnValue(Columns.FK_ProdutoOutroPrograma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FK_ProdutoOutroPrograma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeProduto")> _
		Public Property NomeProduto() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeProduto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeProduto, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ProdutoColumn() As TableSchema.TableColumn
			Get
				' Position 0 is PK_Produto only because GetTableSchema adds that column first.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property FK_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FK_ProdutoOutroProgramaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NomeProdutoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that GetColumnValue and SetColumnValue look up. Some
		''' property names differ from them in case, e.g. Pk_Produto maps to "PK_Produto".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must declare at least one instance field, and this member supplies
			''' it; the column names are shared fields.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Produto As String = "PK_Produto"
			Public Shared FK_Escola As String = "FK_Escola"
			Public Shared FK_ProdutoOutroPrograma As String = "FK_ProdutoOutroPrograma"
			Public Shared NomeProduto As String = "NomeProduto"
		End Structure
#End Region
	End Class
End Namespace
