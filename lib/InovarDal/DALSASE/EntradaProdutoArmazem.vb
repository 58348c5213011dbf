Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_EntradaProdutoArmazem table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EntradaProdutoArmazem
		Inherits ActiveRecord(Of EntradaProdutoArmazem)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new record for insertion. The schema is set up before SetDefaults so the
		''' column list exists, and MarkNew comes last.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. ForceDefaults runs only when useDatabaseDefaults is True,
		''' and the record is then marked new.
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
		''' Loads by the primary key PK_EntradaProdutoArmazem. There is no MarkNew call here, so the
		''' record's state comes from the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column, e.g. Columns.Fk_Armazem with value 3; columnName should be
		''' a database name taken from Columns.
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
		''' If no instance has built the schema yet, the first access builds it, so the shared
		''' accessors below can be used on their own.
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
		''' The body runs only while the schema is uninitialised. The four columns are added in the
		''' order that gives the typed accessors their indexes 0 to 3.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_EntradaProdutoArmazem", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key is auto-incremented and non-nullable, so its value comes from
				' the database on insert.
				Dim colvarPk_EntradaProdutoArmazem As New TableSchema.TableColumn(schema)
				colvarPk_EntradaProdutoArmazem.ColumnName = "PK_EntradaProdutoArmazem"
				colvarPk_EntradaProdutoArmazem.DataType = DbType.Int32
				colvarPk_EntradaProdutoArmazem.MaxLength = 0
				colvarPk_EntradaProdutoArmazem.AutoIncrement = True
				colvarPk_EntradaProdutoArmazem.IsNullable = False
				colvarPk_EntradaProdutoArmazem.IsPrimaryKey = True
				colvarPk_EntradaProdutoArmazem.IsForeignKey = False
				colvarPk_EntradaProdutoArmazem.IsReadOnly = False
				schema.Columns.Add(colvarPk_EntradaProdutoArmazem)

				' This link to S_Armazem is nullable, like the link to S_ProdutoEntrada below.
				Dim colvarFk_Armazem As New TableSchema.TableColumn(schema)
				colvarFk_Armazem.ColumnName = "FK_Armazem"
				colvarFk_Armazem.DataType = DbType.Int32
				colvarFk_Armazem.MaxLength = 0
				colvarFk_Armazem.AutoIncrement = False
				colvarFk_Armazem.IsNullable = True
				colvarFk_Armazem.IsPrimaryKey = False
				colvarFk_Armazem.IsForeignKey = True
				colvarFk_Armazem.IsReadOnly = False
				colvarFk_Armazem.ForeignKeyTableName = "S_Armazem"
				schema.Columns.Add(colvarFk_Armazem)

				Dim colvarFk_ProdutoEntrada As New TableSchema.TableColumn(schema)
				colvarFk_ProdutoEntrada.ColumnName = "FK_ProdutoEntrada"
				colvarFk_ProdutoEntrada.DataType = DbType.Int32
				colvarFk_ProdutoEntrada.MaxLength = 0
				colvarFk_ProdutoEntrada.AutoIncrement = False
				colvarFk_ProdutoEntrada.IsNullable = True
				colvarFk_ProdutoEntrada.IsPrimaryKey = False
				colvarFk_ProdutoEntrada.IsForeignKey = True
				colvarFk_ProdutoEntrada.IsReadOnly = False
				colvarFk_ProdutoEntrada.ForeignKeyTableName = "S_ProdutoEntrada"
				schema.Columns.Add(colvarFk_ProdutoEntrada)

				Dim colvarQuantidadeEntrada As New TableSchema.TableColumn(schema)
				colvarQuantidadeEntrada.ColumnName = "QuantidadeEntrada"
				colvarQuantidadeEntrada.DataType = DbType.Decimal
				colvarQuantidadeEntrada.MaxLength = 0
				colvarQuantidadeEntrada.AutoIncrement = False
				colvarQuantidadeEntrada.IsNullable = True
				colvarQuantidadeEntrada.IsPrimaryKey = False
				colvarQuantidadeEntrada.IsForeignKey = False
				colvarQuantidadeEntrada.IsReadOnly = False
				schema.Columns.Add(colvarQuantidadeEntrada)

				' The schema is kept on the base class and registered with the
				' SubSonicProviderSase provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_EntradaProdutoArmazem", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read without a null check because its column is declared non-nullable.
		''' </summary>
		<XmlAttribute("Pk_EntradaProdutoArmazem")> _
		Public Property Pk_EntradaProdutoArmazem() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EntradaProdutoArmazem)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EntradaProdutoArmazem, value)
			End Set
		End Property

		''' <summary>
		''' A null reads as 0; check Fk_ArmazemHasValue wherever 0 could also be a real key.
		''' </summary>
		<XmlAttribute("Fk_Armazem")> _
		Public Property Fk_Armazem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Armazem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Armazem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ArmazemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Armazem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Armazem)
				If Not value Then
					SetColumnValue(Columns.Fk_Armazem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Armazem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProdutoEntrada")> _
		Public Property Fk_ProdutoEntrada() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProdutoEntrada)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProdutoEntrada, value)
			End Set
		End Property

		''' <summary>
		''' False stores null. True stores 0 only if the column is null; otherwise the current value
		''' stays.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProdutoEntradaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProdutoEntrada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProdutoEntrada)
				If Not value Then
					SetColumnValue(Columns.Fk_ProdutoEntrada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProdutoEntrada, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The quantity is a Decimal; a null quantity reads as 0 and serialises to XML as 0.
		''' </summary>
		<XmlAttribute("QuantidadeEntrada")> _
		Public Property QuantidadeEntrada() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeEntrada)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.QuantidadeEntrada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property QuantidadeEntradaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeEntrada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeEntrada)
				If Not value Then
					SetColumnValue(Columns.QuantidadeEntrada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.QuantidadeEntrada, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each index matches the Add order in GetTableSchema, so reordering the columns there
		''' changes what these accessors return.
		''' </summary>
		Public Shared ReadOnly Property Pk_EntradaProdutoArmazemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ArmazemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProdutoEntradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property QuantidadeEntradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Maps property names to database column names for GetColumnValue and SetColumnValue; keep
		''' these strings in step with the ColumnName values above.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' This field exists because a Visual Basic structure needs at least one instance
			''' member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_EntradaProdutoArmazem As String = "PK_EntradaProdutoArmazem"
			Public Shared Fk_Armazem As String = "FK_Armazem"
			Public Shared Fk_ProdutoEntrada As String = "FK_ProdutoEntrada"
			Public Shared QuantidadeEntrada As String = "QuantidadeEntrada"
		End Structure
#End Region
	End Class
End Namespace
