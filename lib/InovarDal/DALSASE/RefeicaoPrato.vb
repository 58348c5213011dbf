Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_RefeicaoPrato table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RefeicaoPrato
		Inherits ActiveRecord(Of RefeicaoPrato)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built first so that SetDefaults and later
		''' column access can find the column definitions. MarkNew then flags the instance so that
		''' the first save inserts a row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, this constructor applies no defaults at all, because it
		''' skips InitSetDefaults. With True it calls ForceDefaults instead. Either way the record
		''' is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Every constructor except the Boolean one calls this, and always after SetSQLProps, so
		''' the column list already exists.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Sets defaults first, then LoadByKey fills the record from the row whose PK_RefeicaoPrato
		''' matches keyID. That is the only column the schema marks as primary key.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching any column. Pass a name from the Columns structure so that it matches
		''' the schema's ColumnName string exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this. GetTableSchema builds nothing once IsSchemaInitialized is
		''' true, so the table definition is created only the first time.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access. This lets shared members such as CreateQuery and the
		''' typed column properties work before any instance exists.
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
		''' Builds the six-column definition once, guarded by IsSchemaInitialized. It stores the
		''' result in BaseSchema and registers it with the SubSonicProviderSase provider under the
		''' table name. The order of the Columns.Add calls fixes the indexes used by the typed
		''' column properties below.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_RefeicaoPrato", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' This is the only column marked as primary key. It is AutoIncrement, so its value
				' comes from the database on insert rather than from the caller.
				Dim colvarPk_RefeicaoPrato As New TableSchema.TableColumn(schema)
				colvarPk_RefeicaoPrato.ColumnName = "PK_RefeicaoPrato"
				colvarPk_RefeicaoPrato.DataType = DbType.Int32
				colvarPk_RefeicaoPrato.MaxLength = 0
				colvarPk_RefeicaoPrato.AutoIncrement = True
				colvarPk_RefeicaoPrato.IsNullable = False
				colvarPk_RefeicaoPrato.IsPrimaryKey = True
				colvarPk_RefeicaoPrato.IsForeignKey = False
				colvarPk_RefeicaoPrato.IsReadOnly = False
				schema.Columns.Add(colvarPk_RefeicaoPrato)

				Dim colvarCustoTotal As New TableSchema.TableColumn(schema)
				colvarCustoTotal.ColumnName = "CustoTotal"
				colvarCustoTotal.DataType = DbType.Decimal
				colvarCustoTotal.MaxLength = 0
				colvarCustoTotal.AutoIncrement = False
				colvarCustoTotal.IsNullable = True
				colvarCustoTotal.IsPrimaryKey = False
				colvarCustoTotal.IsForeignKey = False
				colvarCustoTotal.IsReadOnly = False
				schema.Columns.Add(colvarCustoTotal)

				Dim colvarDescricaoPrato As New TableSchema.TableColumn(schema)
				colvarDescricaoPrato.ColumnName = "DescricaoPrato"
				colvarDescricaoPrato.DataType = DbType.String
				colvarDescricaoPrato.MaxLength = 0
				colvarDescricaoPrato.AutoIncrement = False
				colvarDescricaoPrato.IsNullable = True
				colvarDescricaoPrato.IsPrimaryKey = False
				colvarDescricaoPrato.IsForeignKey = False
				colvarDescricaoPrato.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoPrato)

				' The three FK columns are all nullable integers. ForeignKeyTableName records
				' which table each one references.
				Dim colvarFk_RefeicaoDia As New TableSchema.TableColumn(schema)
				colvarFk_RefeicaoDia.ColumnName = "FK_RefeicaoDia"
				colvarFk_RefeicaoDia.DataType = DbType.Int32
				colvarFk_RefeicaoDia.MaxLength = 0
				colvarFk_RefeicaoDia.AutoIncrement = False
				colvarFk_RefeicaoDia.IsNullable = True
				colvarFk_RefeicaoDia.IsPrimaryKey = False
				colvarFk_RefeicaoDia.IsForeignKey = True
				colvarFk_RefeicaoDia.IsReadOnly = False
				colvarFk_RefeicaoDia.ForeignKeyTableName = "S_RefeicaoDia"
				schema.Columns.Add(colvarFk_RefeicaoDia)

				Dim colvarFk_TipoEmentaTipoPrato As New TableSchema.TableColumn(schema)
				colvarFk_TipoEmentaTipoPrato.ColumnName = "FK_TipoEmentaTipoPrato"
				colvarFk_TipoEmentaTipoPrato.DataType = DbType.Int32
				colvarFk_TipoEmentaTipoPrato.MaxLength = 0
				colvarFk_TipoEmentaTipoPrato.AutoIncrement = False
				colvarFk_TipoEmentaTipoPrato.IsNullable = True
				colvarFk_TipoEmentaTipoPrato.IsPrimaryKey = False
				colvarFk_TipoEmentaTipoPrato.IsForeignKey = True
				colvarFk_TipoEmentaTipoPrato.IsReadOnly = False
				colvarFk_TipoEmentaTipoPrato.ForeignKeyTableName = "S_TipoEmentaTipoPrato"
				schema.Columns.Add(colvarFk_TipoEmentaTipoPrato)

				Dim colvarFk_TipoPrato As New TableSchema.TableColumn(schema)
				colvarFk_TipoPrato.ColumnName = "FK_TipoPrato"
				colvarFk_TipoPrato.DataType = DbType.Int32
				colvarFk_TipoPrato.MaxLength = 0
				colvarFk_TipoPrato.AutoIncrement = False
				colvarFk_TipoPrato.IsNullable = True
				colvarFk_TipoPrato.IsPrimaryKey = False
				colvarFk_TipoPrato.IsForeignKey = True
				colvarFk_TipoPrato.IsReadOnly = False
				colvarFk_TipoPrato.ForeignKeyTableName = "S_TipoPrato"
				schema.Columns.Add(colvarFk_TipoPrato)

				' Once BaseSchema is assigned, the Schema property no longer rebuilds the
				' definition and returns this instance.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_RefeicaoPrato", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema guarantees the table definition exists before the Query is built
		''' over it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RefeicaoPrato")> _
		Public Property Pk_RefeicaoPrato() As Integer
			Get
				' Read as a plain Integer, unlike the other columns, because the key column is
				' declared not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_RefeicaoPrato)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RefeicaoPrato, value)
			End Set
		End Property

		<XmlAttribute("CustoTotal")> _
		Public Property CustoTotal() As Decimal
			Get
				' A null in the record reads as 0, so a returned 0 cannot be told apart from a
				' missing cost. Check CustoTotalHasValue when that matters.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.CustoTotal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.CustoTotal, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of serialized XML. The XML therefore carries only the
		''' CustoTotal attribute, which reads 0 for a null value.
		''' </summary>
		<XmlIgnore()> _
		Public Property CustoTotalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.CustoTotal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False always clears the column to null. Setting True writes 0 only when
				' the column is currently null, so an existing cost such as 12.5 is kept.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.CustoTotal)
				If Not value Then
					SetColumnValue(Columns.CustoTotal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CustoTotal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DescricaoPrato")> _
		Public Property DescricaoPrato() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoPrato)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoPrato, value)
			End Set
		End Property

		<XmlAttribute("Fk_RefeicaoDia")> _
		Public Property Fk_RefeicaoDia() As Integer
			Get
				' Follows the same null-to-0 rule as CustoTotal. A row with FK_RefeicaoDia null
				' reads 0 here, while Fk_RefeicaoDiaHasValue reads False.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RefeicaoDia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Writing 0 stores the value 0, not null. To clear the reference, set
				' Fk_RefeicaoDiaHasValue to False.
				SetColumnValue(Columns.Fk_RefeicaoDia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RefeicaoDiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RefeicaoDia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RefeicaoDia)
				If Not value Then
					SetColumnValue(Columns.Fk_RefeicaoDia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RefeicaoDia, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoEmentaTipoPrato")> _
		Public Property Fk_TipoEmentaTipoPrato() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoEmentaTipoPrato)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoEmentaTipoPrato, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoEmentaTipoPratoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoEmentaTipoPrato) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoEmentaTipoPrato)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoEmentaTipoPrato, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoEmentaTipoPrato, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoPrato")> _
		Public Property Fk_TipoPrato() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoPrato)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoPrato, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoPratoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoPrato) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoPrato)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoPrato, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoPrato, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns the column by position, matching the Add order in GetTableSchema: 0 is
		''' PK_RefeicaoPrato and 5 is FK_TipoPrato. Reordering those calls would make these
		''' properties return the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Pk_RefeicaoPratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CustoTotalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoPratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RefeicaoDiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoEmentaTipoPratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoPratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Maps each property to the exact database column name, whose casing can differ: property
		''' Pk_RefeicaoPrato maps to column PK_RefeicaoPrato. These strings are the keys passed to
		''' GetColumnValue, SetColumnValue and LoadByParam.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and this field
			''' provides it.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_RefeicaoPrato As String = "PK_RefeicaoPrato"
			Public Shared CustoTotal As String = "CustoTotal"
			Public Shared DescricaoPrato As String = "DescricaoPrato"
			Public Shared Fk_RefeicaoDia As String = "FK_RefeicaoDia"
			Public Shared Fk_TipoEmentaTipoPrato As String = "FK_TipoEmentaTipoPrato"
			Public Shared Fk_TipoPrato As String = "FK_TipoPrato"
		End Structure
#End Region
	End Class
End Namespace
