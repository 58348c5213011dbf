Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_ProdutoEntrada table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProdutoEntrada
		Inherits ActiveRecord(Of ProdutoEntrada)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank record for insertion. The schema is built before SetDefaults, and MarkNew makes a
		''' later save insert rather than update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Blank record that bypasses SetDefaults. True asks ForceDefaults for the database column
		''' defaults, while False leaves all six columns unset. The record is marked new either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Default step shared by the parameterless and both loading constructors, run before any
		''' load replaces the values.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads a single row by primary key. MarkNew is not called here, so the record's new or
		''' loaded state follows from LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any one column, e.g. Columns.Fk_EncargoProduto with a charge key, rather than
		''' the primary key.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor so the column list exists before defaults or loading
		''' use it; repeat calls do nothing once the schema is initialised.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access while BaseSchema is Nothing, so CreateQuery and the
		''' typed column properties work without an instance.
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
			' The guard keeps the six columns from being rebuilt and the table from being
			' registered a second time.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_ProdutoEntrada", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order fixes the typed column positions: key 0, DataEntrada 1,
				' FK_EncargoProduto 2, FK_MovimentoProgramaExterno 3,
				' FK_RelacaoNecessidadesProduto 4, QuantidadeEntrada 5. Inserting or moving a
				' column here shifts every later index.
				Dim colvarPk_ProdutoEntrada As New TableSchema.TableColumn(schema)
				colvarPk_ProdutoEntrada.ColumnName = "PK_ProdutoEntrada"
				colvarPk_ProdutoEntrada.DataType = DbType.Int32
				colvarPk_ProdutoEntrada.MaxLength = 0
				' Identity key: non-nullable and auto-incremented, so the database assigns it on
				' insert.
				colvarPk_ProdutoEntrada.AutoIncrement = True
				colvarPk_ProdutoEntrada.IsNullable = False
				colvarPk_ProdutoEntrada.IsPrimaryKey = True
				colvarPk_ProdutoEntrada.IsForeignKey = False
				colvarPk_ProdutoEntrada.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProdutoEntrada)

				Dim colvarDataEntrada As New TableSchema.TableColumn(schema)
				colvarDataEntrada.ColumnName = "DataEntrada"
				' Nullable date; the DataEntrada property below maps its null to a fixed
				' placeholder date.
				colvarDataEntrada.DataType = DbType.DateTime
				colvarDataEntrada.MaxLength = 0
				colvarDataEntrada.AutoIncrement = False
				colvarDataEntrada.IsNullable = True
				colvarDataEntrada.IsPrimaryKey = False
				colvarDataEntrada.IsForeignKey = False
				colvarDataEntrada.IsReadOnly = False
				schema.Columns.Add(colvarDataEntrada)

				' The three foreign keys below are all nullable, so an entry can hold any
				' combination of them, including none.
				Dim colvarFk_EncargoProduto As New TableSchema.TableColumn(schema)
				colvarFk_EncargoProduto.ColumnName = "FK_EncargoProduto"
				colvarFk_EncargoProduto.DataType = DbType.Int32
				colvarFk_EncargoProduto.MaxLength = 0
				colvarFk_EncargoProduto.AutoIncrement = False
				colvarFk_EncargoProduto.IsNullable = True
				colvarFk_EncargoProduto.IsPrimaryKey = False
				colvarFk_EncargoProduto.IsForeignKey = True
				colvarFk_EncargoProduto.IsReadOnly = False
				colvarFk_EncargoProduto.ForeignKeyTableName = "S_EncargoProduto"
				schema.Columns.Add(colvarFk_EncargoProduto)

				Dim colvarFk_MovimentoProgramaExterno As New TableSchema.TableColumn(schema)
				colvarFk_MovimentoProgramaExterno.ColumnName = "FK_MovimentoProgramaExterno"
				colvarFk_MovimentoProgramaExterno.DataType = DbType.Int32
				colvarFk_MovimentoProgramaExterno.MaxLength = 0
				colvarFk_MovimentoProgramaExterno.AutoIncrement = False
				colvarFk_MovimentoProgramaExterno.IsNullable = True
				colvarFk_MovimentoProgramaExterno.IsPrimaryKey = False
				colvarFk_MovimentoProgramaExterno.IsForeignKey = True
				colvarFk_MovimentoProgramaExterno.IsReadOnly = False
				colvarFk_MovimentoProgramaExterno.ForeignKeyTableName = "S_MovimentoProgramaExterno"
				schema.Columns.Add(colvarFk_MovimentoProgramaExterno)

				Dim colvarFk_RelacaoNecessidadesProduto As New TableSchema.TableColumn(schema)
				colvarFk_RelacaoNecessidadesProduto.ColumnName = "FK_RelacaoNecessidadesProduto"
				colvarFk_RelacaoNecessidadesProduto.DataType = DbType.Int32
				colvarFk_RelacaoNecessidadesProduto.MaxLength = 0
				colvarFk_RelacaoNecessidadesProduto.AutoIncrement = False
				colvarFk_RelacaoNecessidadesProduto.IsNullable = True
				colvarFk_RelacaoNecessidadesProduto.IsPrimaryKey = False
				colvarFk_RelacaoNecessidadesProduto.IsForeignKey = True
				colvarFk_RelacaoNecessidadesProduto.IsReadOnly = False
				colvarFk_RelacaoNecessidadesProduto.ForeignKeyTableName = "S_RelacaoNecessidadesProduto"
				schema.Columns.Add(colvarFk_RelacaoNecessidadesProduto)

				Dim colvarQuantidadeEntrada As New TableSchema.TableColumn(schema)
				colvarQuantidadeEntrada.ColumnName = "QuantidadeEntrada"
				' Nullable decimal quantity. MaxLength 0 here, as on every column, records no
				' precision or scale in the schema.
				colvarQuantidadeEntrada.DataType = DbType.Decimal
				colvarQuantidadeEntrada.MaxLength = 0
				colvarQuantidadeEntrada.AutoIncrement = False
				colvarQuantidadeEntrada.IsNullable = True
				colvarQuantidadeEntrada.IsPrimaryKey = False
				colvarQuantidadeEntrada.IsForeignKey = False
				colvarQuantidadeEntrada.IsReadOnly = False
				schema.Columns.Add(colvarQuantidadeEntrada)

				' Assigns BaseSchema, then registers the table with the SubSonicProviderSase
				' provider under "S_ProdutoEntrada". The provider is the same one passed when the
				' table object was created.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_ProdutoEntrada", schema)
			End If
		End Sub

		''' <summary>
		''' New Query per call, bound to this table. Reading Schema triggers the build if no
		''' constructor has run yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProdutoEntrada")> _
		Public Property Pk_ProdutoEntrada() As Integer
			Get
				' Read straight as Integer, since the key column is declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ProdutoEntrada)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProdutoEntrada, value)
			End Set
		End Property

		<XmlAttribute("DataEntrada")> _
		Public Property DataEntrada() As DateTime
			Get
				' A null date reads as 1 January 1900 rather than DateTime.MinValue. A stored date
				' of 1900-01-01 therefore looks the same as a null; DataEntradaHasValue tells them
				' apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEntrada)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEntrada, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so a null date serialises through DataEntrada as 1900-01-01.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataEntradaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEntrada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEntrada)
				' False stores a database null. True on a null stores 1900-01-01, the same date
				' the getter reports for null. An existing date, e.g. one in March, is left
				' unchanged.
				If Not value Then
					SetColumnValue(Columns.DataEntrada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEntrada, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_EncargoProduto")> _
		Public Property Fk_EncargoProduto() As Integer
			Get
				' Null reads as 0, indistinguishable from a stored 0; Fk_EncargoProdutoHasValue
				' reports which one it is.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncargoProduto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EncargoProduto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EncargoProdutoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncargoProduto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncargoProduto)
				' False clears the key to null. True fills a null with 0 and keeps an existing key
				' as it is.
				If Not value Then
					SetColumnValue(Columns.Fk_EncargoProduto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EncargoProduto, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MovimentoProgramaExterno")> _
		Public Property Fk_MovimentoProgramaExterno() As Integer
			Get
				' A null key reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MovimentoProgramaExterno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MovimentoProgramaExterno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MovimentoProgramaExternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MovimentoProgramaExterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MovimentoProgramaExterno)
				' Same rule as the other flags: only a null is replaced by 0 when True is set, and
				' False always writes null.
				If Not value Then
					SetColumnValue(Columns.Fk_MovimentoProgramaExterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MovimentoProgramaExterno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_RelacaoNecessidadesProduto")> _
		Public Property Fk_RelacaoNecessidadesProduto() As Integer
			Get
				' A null key reads as 0, the same as a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidadesProduto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RelacaoNecessidadesProduto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RelacaoNecessidadesProdutoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidadesProduto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidadesProduto)
				' False nulls the key, while True gives a null key the value 0.
				If Not value Then
					SetColumnValue(Columns.Fk_RelacaoNecessidadesProduto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RelacaoNecessidadesProduto, 0)
				End If
			End Set
		End Property

		<XmlAttribute("QuantidadeEntrada")> _
		Public Property QuantidadeEntrada() As Decimal
			Get
				' A null quantity reads as 0, so an entry with no quantity and one with quantity 0
				' look identical here.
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

		''' <summary>
		''' Not serialised; the QuantidadeEntrada attribute writes 0 for a null.
		''' </summary>
		<XmlIgnore()> _
		Public Property QuantidadeEntradaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeEntrada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeEntrada)
				' False stores a database null. True turns a null into 0 and leaves an existing
				' quantity, e.g. 12.5, unchanged.
				If Not value Then
					SetColumnValue(Columns.QuantidadeEntrada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.QuantidadeEntrada, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ProdutoEntradaColumn() As TableSchema.TableColumn
			Get
				' Position 0 is PK_ProdutoEntrada because it is the first column GetTableSchema
				' adds.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataEntradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EncargoProdutoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MovimentoProgramaExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RelacaoNecessidadesProdutoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property QuantidadeEntradaColumn() As TableSchema.TableColumn
			Get
				' Position 5 is QuantidadeEntrada, the last of the six columns added.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by GetColumnValue and SetColumnValue. Names differ
		''' in case from some properties, e.g. Fk_EncargoProduto maps to "FK_EncargoProduto".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a VB Structure needs at least one instance field; it is never read.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProdutoEntrada As String = "PK_ProdutoEntrada"
			Public Shared DataEntrada As String = "DataEntrada"
			Public Shared Fk_EncargoProduto As String = "FK_EncargoProduto"
			Public Shared Fk_MovimentoProgramaExterno As String = "FK_MovimentoProgramaExterno"
			Public Shared Fk_RelacaoNecessidadesProduto As String = "FK_RelacaoNecessidadesProduto"
			Public Shared QuantidadeEntrada As String = "QuantidadeEntrada"
		End Structure
#End Region
	End Class
End Namespace
