Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosDoenca table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosDoenca
		Inherits ActiveRecord(Of VencimentosDoenca)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared table schema, applies the in-code defaults through
		''' InitSetDefaults, then marks the instance as new so that a later save inserts a row
		''' instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one skips InitSetDefaults. With True it calls
		''' ForceDefaults to take the database defaults; with False neither kind of default is
		''' applied here. In both cases the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The constructors route default-setting through this one method, so the key-loading and
		''' parameter-loading constructors apply the same defaults before loading data.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are set first and are then overwritten by whatever LoadByKey reads for the
		''' given PK_VencimentosDoenca value.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. Pass a name from the Columns structure so it matches the schema's
		''' ColumnName exactly; for example, Columns.Fk_Vencimento gives "FK_Vencimento".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the schema exists before any column value is read
		''' or written. After the first call it does nothing, because GetTableSchema checks
		''' IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor used by CreateQuery and the typed column properties. Shared callers get a
		''' schema even if no instance has ever been constructed.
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
		''' Builds the column list once and registers it with the "SubSonicProviderPessoal"
		''' provider. Columns are added in a fixed order, and the typed column properties read them
		''' back by position. Inserting, removing or reordering a column here must be mirrored in
		''' those index numbers.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosDoenca", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Declared nullable, which is why the Fk_Vencimento getter turns a missing value
				' into 0. It is not flagged as a foreign key in this schema.
				Dim colvarFk_Vencimento As New TableSchema.TableColumn(schema)
				colvarFk_Vencimento.ColumnName = "FK_Vencimento"
				colvarFk_Vencimento.DataType = DbType.Int32
				colvarFk_Vencimento.MaxLength = 0
				colvarFk_Vencimento.AutoIncrement = False
				colvarFk_Vencimento.IsNullable = True
				colvarFk_Vencimento.IsPrimaryKey = False
				colvarFk_Vencimento.IsForeignKey = False
				colvarFk_Vencimento.IsReadOnly = False
				schema.Columns.Add(colvarFk_Vencimento)

				' This column and the five Double columns after it share one pattern: nullable, no
				' length limit (MaxLength 0) and writable. Each is wrapped by a value property
				' plus a HasValue flag.
				Dim colvarDiasZeroPerc As New TableSchema.TableColumn(schema)
				colvarDiasZeroPerc.ColumnName = "DiasZeroPerc"
				colvarDiasZeroPerc.DataType = DbType.Double
				colvarDiasZeroPerc.MaxLength = 0
				colvarDiasZeroPerc.AutoIncrement = False
				colvarDiasZeroPerc.IsNullable = True
				colvarDiasZeroPerc.IsPrimaryKey = False
				colvarDiasZeroPerc.IsForeignKey = False
				colvarDiasZeroPerc.IsReadOnly = False
				schema.Columns.Add(colvarDiasZeroPerc)

				Dim colvarDiasNoventaPerc As New TableSchema.TableColumn(schema)
				colvarDiasNoventaPerc.ColumnName = "DiasNoventaPerc"
				colvarDiasNoventaPerc.DataType = DbType.Double
				colvarDiasNoventaPerc.MaxLength = 0
				colvarDiasNoventaPerc.AutoIncrement = False
				colvarDiasNoventaPerc.IsNullable = True
				colvarDiasNoventaPerc.IsPrimaryKey = False
				colvarDiasNoventaPerc.IsForeignKey = False
				colvarDiasNoventaPerc.IsReadOnly = False
				schema.Columns.Add(colvarDiasNoventaPerc)

				Dim colvarDiasCemPerc As New TableSchema.TableColumn(schema)
				colvarDiasCemPerc.ColumnName = "DiasCemPerc"
				colvarDiasCemPerc.DataType = DbType.Double
				colvarDiasCemPerc.MaxLength = 0
				colvarDiasCemPerc.AutoIncrement = False
				colvarDiasCemPerc.IsNullable = True
				colvarDiasCemPerc.IsPrimaryKey = False
				colvarDiasCemPerc.IsForeignKey = False
				colvarDiasCemPerc.IsReadOnly = False
				schema.Columns.Add(colvarDiasCemPerc)

				Dim colvarValorDiasZeroPerc As New TableSchema.TableColumn(schema)
				colvarValorDiasZeroPerc.ColumnName = "ValorDiasZeroPerc"
				colvarValorDiasZeroPerc.DataType = DbType.Double
				colvarValorDiasZeroPerc.MaxLength = 0
				colvarValorDiasZeroPerc.AutoIncrement = False
				colvarValorDiasZeroPerc.IsNullable = True
				colvarValorDiasZeroPerc.IsPrimaryKey = False
				colvarValorDiasZeroPerc.IsForeignKey = False
				colvarValorDiasZeroPerc.IsReadOnly = False
				schema.Columns.Add(colvarValorDiasZeroPerc)

				Dim colvarValorDiasNoventaPerc As New TableSchema.TableColumn(schema)
				colvarValorDiasNoventaPerc.ColumnName = "ValorDiasNoventaPerc"
				colvarValorDiasNoventaPerc.DataType = DbType.Double
				colvarValorDiasNoventaPerc.MaxLength = 0
				colvarValorDiasNoventaPerc.AutoIncrement = False
				colvarValorDiasNoventaPerc.IsNullable = True
				colvarValorDiasNoventaPerc.IsPrimaryKey = False
				colvarValorDiasNoventaPerc.IsForeignKey = False
				colvarValorDiasNoventaPerc.IsReadOnly = False
				schema.Columns.Add(colvarValorDiasNoventaPerc)

				Dim colvarValorFinalNoventaPerc As New TableSchema.TableColumn(schema)
				colvarValorFinalNoventaPerc.ColumnName = "ValorFinalNoventaPerc"
				colvarValorFinalNoventaPerc.DataType = DbType.Double
				colvarValorFinalNoventaPerc.MaxLength = 0
				colvarValorFinalNoventaPerc.AutoIncrement = False
				colvarValorFinalNoventaPerc.IsNullable = True
				colvarValorFinalNoventaPerc.IsPrimaryKey = False
				colvarValorFinalNoventaPerc.IsForeignKey = False
				colvarValorFinalNoventaPerc.IsReadOnly = False
				schema.Columns.Add(colvarValorFinalNoventaPerc)

				' The only non-nullable column and the primary key. AutoIncrement tells the
				' framework that the database generates the value. Because it is added last, it
				' sits at index 7.
				Dim colvarPk_VencimentosDoenca As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosDoenca.ColumnName = "PK_VencimentosDoenca"
				colvarPk_VencimentosDoenca.DataType = DbType.Int32
				colvarPk_VencimentosDoenca.MaxLength = 0
				colvarPk_VencimentosDoenca.AutoIncrement = True
				colvarPk_VencimentosDoenca.IsNullable = False
				colvarPk_VencimentosDoenca.IsPrimaryKey = True
				colvarPk_VencimentosDoenca.IsForeignKey = False
				colvarPk_VencimentosDoenca.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosDoenca)

				' Schema checks BaseSchema for Nothing, so setting it here ends lazy
				' initialisation. Registering with the provider makes the table known by name to
				' that provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosDoenca", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table's schema; reading Schema builds the schema first if
		''' needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The getter turns NULL into 0, so a stored 0 and a missing value read the same; check
		''' Fk_VencimentoHasValue to tell them apart. A NULL also serializes to XML as 0.
		''' </summary>
		<XmlAttribute("Fk_Vencimento")> _
		Public Property Fk_Vencimento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Vencimento, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Setting False stores NULL. Setting True stores 0 only when the column
		''' is currently NULL, so an existing value such as 42 is left unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If Not value Then
					SetColumnValue(Columns.Fk_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 rule as Fk_Vencimento, but for a Double: a NULL column reads as 0.0.
		''' Assigning any Double, including 0, makes the column non-NULL.
		''' </summary>
		<XmlAttribute("DiasZeroPerc")> _
		Public Property DiasZeroPerc() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DiasZeroPerc)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DiasZeroPerc, value)
			End Set
		End Property

		''' <summary>
		''' Worked case: with DiasZeroPerc stored as 12.5, setting True leaves 12.5. Setting False
		''' writes NULL, after which DiasZeroPerc reads 0 and this flag reads False.
		''' </summary>
		<XmlIgnore()> _
		Public Property DiasZeroPercHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DiasZeroPerc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DiasZeroPerc)
				If Not value Then
					SetColumnValue(Columns.DiasZeroPerc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiasZeroPerc, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads as 0 when NULL; use DiasNoventaPercHasValue when a real 0 must be told apart from
		''' a missing value.
		''' </summary>
		<XmlAttribute("DiasNoventaPerc")> _
		Public Property DiasNoventaPerc() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DiasNoventaPerc)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DiasNoventaPerc, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiasNoventaPercHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DiasNoventaPerc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DiasNoventaPerc)
				If Not value Then
					SetColumnValue(Columns.DiasNoventaPerc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiasNoventaPerc, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads as 0 when NULL. Like every setter here, assigning writes through SetColumnValue by
		''' the name from Columns, so that string must match the schema.
		''' </summary>
		<XmlAttribute("DiasCemPerc")> _
		Public Property DiasCemPerc() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DiasCemPerc)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DiasCemPerc, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiasCemPercHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DiasCemPerc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DiasCemPerc)
				If Not value Then
					SetColumnValue(Columns.DiasCemPerc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiasCemPerc, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads as 0 when NULL; the paired HasValue flag is the only way to see that the column is
		''' empty.
		''' </summary>
		<XmlAttribute("ValorDiasZeroPerc")> _
		Public Property ValorDiasZeroPerc() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDiasZeroPerc)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDiasZeroPerc, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorDiasZeroPercHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDiasZeroPerc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDiasZeroPerc)
				If Not value Then
					SetColumnValue(Columns.ValorDiasZeroPerc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDiasZeroPerc, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same nullable Double pattern: the getter returns 0 for NULL, and the setter always
		''' stores the given value.
		''' </summary>
		<XmlAttribute("ValorDiasNoventaPerc")> _
		Public Property ValorDiasNoventaPerc() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDiasNoventaPerc)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDiasNoventaPerc, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorDiasNoventaPercHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDiasNoventaPerc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDiasNoventaPerc)
				If Not value Then
					SetColumnValue(Columns.ValorDiasNoventaPerc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDiasNoventaPerc, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Last nullable Double column, at schema index 6. It follows the same NULL-to-0 read rule.
		''' </summary>
		<XmlAttribute("ValorFinalNoventaPerc")> _
		Public Property ValorFinalNoventaPerc() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFinalNoventaPerc)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorFinalNoventaPerc, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorFinalNoventaPercHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorFinalNoventaPerc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFinalNoventaPerc)
				If Not value Then
					SetColumnValue(Columns.ValorFinalNoventaPerc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorFinalNoventaPerc, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer with no NULL check, which matches the column being declared
		''' non-nullable and auto-incremented.
		''' </summary>
		<XmlAttribute("Pk_VencimentosDoenca")> _
		Public Property Pk_VencimentosDoenca() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosDoenca)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentosDoenca, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 follows the add order in GetTableSchema. These properties go through Schema, so
		''' calling any of them builds the schema if it does not exist yet.
		''' </summary>
		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DiasZeroPercColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DiasNoventaPercColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DiasCemPercColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDiasZeroPercColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDiasNoventaPercColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ValorFinalNoventaPercColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7, because the primary key column is added last in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_VencimentosDoencaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names spelled exactly as in the schema, including the uppercase PK and FK
		''' prefixes; every property accessor looks up its column by these strings.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, which this field
			''' provides; nothing reads it.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared DiasZeroPerc As String = "DiasZeroPerc"
			Public Shared DiasNoventaPerc As String = "DiasNoventaPerc"
			Public Shared DiasCemPerc As String = "DiasCemPerc"
			Public Shared ValorDiasZeroPerc As String = "ValorDiasZeroPerc"
			Public Shared ValorDiasNoventaPerc As String = "ValorDiasNoventaPerc"
			Public Shared ValorFinalNoventaPerc As String = "ValorFinalNoventaPerc"
			Public Shared Pk_VencimentosDoenca As String = "PK_VencimentosDoenca"
		End Structure
#End Region
	End Class
End Namespace
