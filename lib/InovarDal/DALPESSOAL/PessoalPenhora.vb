Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalPenhoras table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalPenhora
		Inherits ActiveRecord(Of PessoalPenhora)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record in a fixed order: the shared schema is built first so column
		''' lookups work, SetDefaults fills starting values, and MarkNew flags the record as new so
		''' that saving it inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults; ForceDefaults
		''' runs only when useDatabaseDefaults is True, and with False the record is marked new with
		''' no defaults applied.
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
		''' Builds the schema and applies defaults, then loads the row whose primary key
		''' PK_PessoalPenhora equals keyID, so stored values replace the defaults.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Follows the same order as the key constructor but loads by any column; columnName should
		''' be one of the strings in Columns so it matches a schema column.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching column values, so an instance never runs
		''' against a schema that has not been built.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so shared members such as CreateQuery and the typed
		''' column properties work before any instance has been created.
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
			' The IsSchemaInitialized check means the column list is built and registered with the
			' provider once; later calls return without changing BaseSchema.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("PessoalPenhoras", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarFk_PessoalDesconto As New TableSchema.TableColumn(schema)
				colvarFk_PessoalDesconto.ColumnName = "FK_PessoalDesconto"
				colvarFk_PessoalDesconto.DataType = DbType.Int32
				colvarFk_PessoalDesconto.MaxLength = 0
				colvarFk_PessoalDesconto.AutoIncrement = False
				colvarFk_PessoalDesconto.IsNullable = True
				colvarFk_PessoalDesconto.IsPrimaryKey = False
				colvarFk_PessoalDesconto.IsForeignKey = False
				colvarFk_PessoalDesconto.IsReadOnly = False
				schema.Columns.Add(colvarFk_PessoalDesconto)

				Dim colvarDataInicioPenhora As New TableSchema.TableColumn(schema)
				colvarDataInicioPenhora.ColumnName = "DataInicioPenhora"
				colvarDataInicioPenhora.DataType = DbType.DateTime
				colvarDataInicioPenhora.MaxLength = 0
				colvarDataInicioPenhora.AutoIncrement = False
				colvarDataInicioPenhora.IsNullable = True
				colvarDataInicioPenhora.IsPrimaryKey = False
				colvarDataInicioPenhora.IsForeignKey = False
				colvarDataInicioPenhora.IsReadOnly = False
				schema.Columns.Add(colvarDataInicioPenhora)

				Dim colvarEmailEntidadePenhora As New TableSchema.TableColumn(schema)
				colvarEmailEntidadePenhora.ColumnName = "EmailEntidadePenhora"
				colvarEmailEntidadePenhora.DataType = DbType.String
				colvarEmailEntidadePenhora.MaxLength = 0
				colvarEmailEntidadePenhora.AutoIncrement = False
				colvarEmailEntidadePenhora.IsNullable = True
				colvarEmailEntidadePenhora.IsPrimaryKey = False
				colvarEmailEntidadePenhora.IsForeignKey = False
				colvarEmailEntidadePenhora.IsReadOnly = False
				schema.Columns.Add(colvarEmailEntidadePenhora)

				' The only key column: AutoIncrement is True and IsNullable is False, so the
				' database supplies its value on insert.
				Dim colvarPk_PessoalPenhora As New TableSchema.TableColumn(schema)
				colvarPk_PessoalPenhora.ColumnName = "PK_PessoalPenhora"
				colvarPk_PessoalPenhora.DataType = DbType.Int32
				colvarPk_PessoalPenhora.MaxLength = 0
				colvarPk_PessoalPenhora.AutoIncrement = True
				colvarPk_PessoalPenhora.IsNullable = False
				colvarPk_PessoalPenhora.IsPrimaryKey = True
				colvarPk_PessoalPenhora.IsForeignKey = False
				colvarPk_PessoalPenhora.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalPenhora)

				' The class (through BaseSchema) and the provider named for the table both hold
				' this same table object.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalPenhoras", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query over this table, and going through Schema forces the
		''' schema to be built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_PessoalDesconto")> _
		Public Property Fk_PessoalDesconto() As Integer
			Get
				' The column is nullable, so an empty value reads back as 0; a row holding NULL
				' and a row holding 0 both return 0, and only Fk_PessoalDescontoHasValue tells
				' them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalDesconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_PessoalDesconto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PessoalDescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalDesconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores Nothing; setting True stores 0 only when the column is
				' empty, so an existing value such as 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalDesconto)
				If Not value Then
					SetColumnValue(Columns.Fk_PessoalDesconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_PessoalDesconto, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataInicioPenhora")> _
		Public Property DataInicioPenhora() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicioPenhora)
				If columnValue Is Nothing Then
					' A NULL start date is reported as 1 January 1900 rather than Nothing; check
					' DataInicioPenhoraHasValue before treating that date as real.
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataInicioPenhora, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataInicioPenhoraHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicioPenhora) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicioPenhora)
				If Not value Then
					SetColumnValue(Columns.DataInicioPenhora, Nothing)
				ElseIf columnValue Is Nothing Then
					' Turning HasValue on for an empty column writes the same 1900-01-01
					' placeholder that the getter returns, so the date read back does not change
					' until a real date is set.
					SetColumnValue(Columns.DataInicioPenhora, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("EmailEntidadePenhora")> _
		Public Property EmailEntidadePenhora() As String
			Get
				' Unlike the value-typed columns, this one has no HasValue companion or
				' placeholder; the getter passes the column value straight through as a String.
				Return GetColumnValue(Of String)(Columns.EmailEntidadePenhora)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailEntidadePenhora, value)
			End Set
		End Property

		<XmlAttribute("Pk_PessoalPenhora")> _
		Public Property Pk_PessoalPenhora() As Integer
			Get
				' Read as a plain Integer rather than a Nullable, in line with the key column
				' being declared not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalPenhora)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalPenhora, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Fk_PessoalDescontoColumn() As TableSchema.TableColumn
			Get
				' Indexes follow the order of the Add calls in GetTableSchema (0
				' FK_PessoalDesconto, 1 DataInicioPenhora, 2 EmailEntidadePenhora, 3
				' PK_PessoalPenhora); reordering those calls would make these properties return
				' the wrong column.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataInicioPenhoraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EmailEntidadePenhoraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_PessoalPenhoraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by every property getter and setter; the names keep
		''' database casing, so the property Fk_PessoalDesconto maps to the column
		''' FK_PessoalDesconto.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and this field
			''' meets that rule; callers use only the shared names.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_PessoalDesconto As String = "FK_PessoalDesconto"
			Public Shared DataInicioPenhora As String = "DataInicioPenhora"
			Public Shared EmailEntidadePenhora As String = "EmailEntidadePenhora"
			Public Shared Pk_PessoalPenhora As String = "PK_PessoalPenhora"
		End Structure
#End Region
	End Class
End Namespace
