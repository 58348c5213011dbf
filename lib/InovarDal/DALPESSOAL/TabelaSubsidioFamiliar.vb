Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the TabelaSubsidioFamiliar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TabelaSubsidioFamiliar
		Inherits ActiveRecord(Of TabelaSubsidioFamiliar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. The shared schema is ensured first, so that SetDefaults and any
		''' later column access have column definitions to work with. The instance is then flagged
		''' new, so a later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. With False
		''' the record starts with no defaults applied at all. With True only ForceDefaults runs,
		''' and in both cases the instance is then flagged new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single point through which the parameterless, key and column/value constructors reach
		''' SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its PK_TabelaSubsidioFamiliar value instead of marking the
		''' record new. Defaults are applied before LoadByKey and never after it, so they cannot
		''' replace what the load brings in.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by matching one column against a value. Passing one of the Columns strings
		''' as columnName keeps the name identical to a ColumnName registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching column values. It only delegates to
		''' GetTableSchema, whose IsSchemaInitialized guard turns repeat calls into a check.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when BaseSchema is still Nothing. Shared callers such as
		''' CreateQuery and the typed column accessors therefore work even before any instance has
		''' been constructed.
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
		''' Defines the table once, skipping all work when IsSchemaInitialized already holds. It
		''' stores the definition in BaseSchema and registers it with the "SubSonicProviderPessoal"
		''' provider. The order of the Add calls fixes each column's position, which the typed
		''' column accessors rely on: AnoCivil 0, the key 1, NomeEscalao 2, LimiteInferior 3,
		''' LimiteSuperior 4, Ate12Meses 5, Entre12e36Meses 6, Maior12Meses 7.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("TabelaSubsidioFamiliar", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarAnoCivil As New TableSchema.TableColumn(schema)
				colvarAnoCivil.ColumnName = "AnoCivil"
				colvarAnoCivil.DataType = DbType.Int32
				colvarAnoCivil.MaxLength = 0
				colvarAnoCivil.AutoIncrement = False
				colvarAnoCivil.IsNullable = True
				colvarAnoCivil.IsPrimaryKey = False
				colvarAnoCivil.IsForeignKey = False
				colvarAnoCivil.IsReadOnly = False
				schema.Columns.Add(colvarAnoCivil)

				' The primary key is added second, so position 1 in Schema.Columns is the key for
				' this table, not position 0. It is the only non-nullable column and is flagged
				' auto-increment, so its value is expected to come from the database.
				Dim colvarPk_TabelaSubsidioFamiliar As New TableSchema.TableColumn(schema)
				colvarPk_TabelaSubsidioFamiliar.ColumnName = "PK_TabelaSubsidioFamiliar"
				colvarPk_TabelaSubsidioFamiliar.DataType = DbType.Int32
				colvarPk_TabelaSubsidioFamiliar.MaxLength = 0
				colvarPk_TabelaSubsidioFamiliar.AutoIncrement = True
				colvarPk_TabelaSubsidioFamiliar.IsNullable = False
				colvarPk_TabelaSubsidioFamiliar.IsPrimaryKey = True
				colvarPk_TabelaSubsidioFamiliar.IsForeignKey = False
				colvarPk_TabelaSubsidioFamiliar.IsReadOnly = False
				schema.Columns.Add(colvarPk_TabelaSubsidioFamiliar)

				' NomeEscalao is the only string column of the eight. It gets a plain property
				' with no HasValue pair.
				Dim colvarNomeEscalao As New TableSchema.TableColumn(schema)
				colvarNomeEscalao.ColumnName = "NomeEscalao"
				colvarNomeEscalao.DataType = DbType.String
				colvarNomeEscalao.MaxLength = 0
				colvarNomeEscalao.AutoIncrement = False
				colvarNomeEscalao.IsNullable = True
				colvarNomeEscalao.IsPrimaryKey = False
				colvarNomeEscalao.IsForeignKey = False
				colvarNomeEscalao.IsReadOnly = False
				schema.Columns.Add(colvarNomeEscalao)

				' The two limits and the three amount columns after them are nullable doubles.
				' Each one gets a value property that maps null to 0, plus a HasValue flag.
				Dim colvarLimiteInferior As New TableSchema.TableColumn(schema)
				colvarLimiteInferior.ColumnName = "LimiteInferior"
				colvarLimiteInferior.DataType = DbType.Double
				colvarLimiteInferior.MaxLength = 0
				colvarLimiteInferior.AutoIncrement = False
				colvarLimiteInferior.IsNullable = True
				colvarLimiteInferior.IsPrimaryKey = False
				colvarLimiteInferior.IsForeignKey = False
				colvarLimiteInferior.IsReadOnly = False
				schema.Columns.Add(colvarLimiteInferior)

				Dim colvarLimiteSuperior As New TableSchema.TableColumn(schema)
				colvarLimiteSuperior.ColumnName = "LimiteSuperior"
				colvarLimiteSuperior.DataType = DbType.Double
				colvarLimiteSuperior.MaxLength = 0
				colvarLimiteSuperior.AutoIncrement = False
				colvarLimiteSuperior.IsNullable = True
				colvarLimiteSuperior.IsPrimaryKey = False
				colvarLimiteSuperior.IsForeignKey = False
				colvarLimiteSuperior.IsReadOnly = False
				schema.Columns.Add(colvarLimiteSuperior)

				Dim colvarAte12Meses As New TableSchema.TableColumn(schema)
				colvarAte12Meses.ColumnName = "Ate12Meses"
				colvarAte12Meses.DataType = DbType.Double
				colvarAte12Meses.MaxLength = 0
				colvarAte12Meses.AutoIncrement = False
				colvarAte12Meses.IsNullable = True
				colvarAte12Meses.IsPrimaryKey = False
				colvarAte12Meses.IsForeignKey = False
				colvarAte12Meses.IsReadOnly = False
				schema.Columns.Add(colvarAte12Meses)

				Dim colvarEntre12e36Meses As New TableSchema.TableColumn(schema)
				colvarEntre12e36Meses.ColumnName = "Entre12e36Meses"
				colvarEntre12e36Meses.DataType = DbType.Double
				colvarEntre12e36Meses.MaxLength = 0
				colvarEntre12e36Meses.AutoIncrement = False
				colvarEntre12e36Meses.IsNullable = True
				colvarEntre12e36Meses.IsPrimaryKey = False
				colvarEntre12e36Meses.IsForeignKey = False
				colvarEntre12e36Meses.IsReadOnly = False
				schema.Columns.Add(colvarEntre12e36Meses)

				Dim colvarMaior12Meses As New TableSchema.TableColumn(schema)
				colvarMaior12Meses.ColumnName = "Maior12Meses"
				colvarMaior12Meses.DataType = DbType.Double
				colvarMaior12Meses.MaxLength = 0
				colvarMaior12Meses.AutoIncrement = False
				colvarMaior12Meses.IsNullable = True
				colvarMaior12Meses.IsPrimaryKey = False
				colvarMaior12Meses.IsForeignKey = False
				colvarMaior12Meses.IsReadOnly = False
				schema.Columns.Add(colvarMaior12Meses)

				' BaseSchema is assigned before the provider registration, so from here on the
				' Schema property returns this definition without rebuilding it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("TabelaSubsidioFamiliar", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property, so the table definition is built first if no instance
		''' has been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null column reads as 0, so a missing year and a stored 0 look the same here;
		''' AnoCivilHasValue tells them apart. Only this property carries an XmlAttribute, while the
		''' flag is XmlIgnore. A null year therefore serializes as 0, and deserializing writes a
		''' real 0 back.
		''' </summary>
		<XmlAttribute("AnoCivil")> _
		Public Property AnoCivil() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoCivil, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes Nothing to the column. Setting True writes 0 only when the column
		''' is currently null, so an existing value such as 5 is left untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If Not value Then
					SetColumnValue(Columns.AnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCivil, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer with no null check, unlike the other numeric columns, because
		''' the schema declares the key non-nullable.
		''' </summary>
		<XmlAttribute("Pk_TabelaSubsidioFamiliar")> _
		Public Property Pk_TabelaSubsidioFamiliar() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TabelaSubsidioFamiliar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TabelaSubsidioFamiliar, value)
			End Set
		End Property

		''' <summary>
		''' Passed straight through. No default is substituted and there is no HasValue pair.
		''' </summary>
		<XmlAttribute("NomeEscalao")> _
		Public Property NomeEscalao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeEscalao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeEscalao, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. LimiteInferiorHasValue is the only way to tell an unset lower limit
		''' from a real lower limit of 0.
		''' </summary>
		<XmlAttribute("LimiteInferior")> _
		Public Property LimiteInferior() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteInferior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.LimiteInferior, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to null. True stores 0 only when the column is null, so a limit
		''' already at 850.5 survives setting True.
		''' </summary>
		<XmlIgnore()> _
		Public Property LimiteInferiorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.LimiteInferior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteInferior)
				If Not value Then
					SetColumnValue(Columns.LimiteInferior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LimiteInferior, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 rule as LimiteInferior. Nothing in this class checks that LimiteSuperior
		''' is greater than or equal to LimiteInferior; both are stored as given.
		''' </summary>
		<XmlAttribute("LimiteSuperior")> _
		Public Property LimiteSuperior() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteSuperior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.LimiteSuperior, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property LimiteSuperiorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.LimiteSuperior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteSuperior)
				If Not value Then
					SetColumnValue(Columns.LimiteSuperior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LimiteSuperior, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Ate12Meses, Entre12e36Meses and Maior12Meses follow the same pattern. For example, with
		''' Ate12Meses null and Maior12Meses at 30, the getters return 0 and 30.
		''' </summary>
		<XmlAttribute("Ate12Meses")> _
		Public Property Ate12Meses() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ate12Meses)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Ate12Meses, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Ate12MesesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Ate12Meses) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ate12Meses)
				If Not value Then
					SetColumnValue(Columns.Ate12Meses, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ate12Meses, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Entre12e36Meses")> _
		Public Property Entre12e36Meses() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Entre12e36Meses)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Entre12e36Meses, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Entre12e36MesesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Entre12e36Meses) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Entre12e36Meses)
				If Not value Then
					SetColumnValue(Columns.Entre12e36Meses, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Entre12e36Meses, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Maior12Meses")> _
		Public Property Maior12Meses() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Maior12Meses)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Maior12Meses, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Maior12MesesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Maior12Meses) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Maior12Meses)
				If Not value Then
					SetColumnValue(Columns.Maior12Meses, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Maior12Meses, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup. Index 0 is valid only while AnoCivil remains the first Add in
		''' GetTableSchema. Reordering the Add calls without renumbering these accessors makes them
		''' return the wrong column.
		''' </summary>
		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is the key here because AnoCivil is added before it.
		''' </summary>
		Public Shared ReadOnly Property Pk_TabelaSubsidioFamiliarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NomeEscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property LimiteInferiorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property LimiteSuperiorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Ate12MesesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Entre12e36MesesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is the last of the eight columns added, so any column appended to GetTableSchema
		''' would take index 8.
		''' </summary>
		Public Shared ReadOnly Property Maior12MesesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings used by every property accessor. Each value must equal the
		''' ColumnName given in GetTableSchema, for example "PK_TabelaSubsidioFamiliar" with an
		''' upper-case PK although the member is spelled Pk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared Pk_TabelaSubsidioFamiliar As String = "PK_TabelaSubsidioFamiliar"
			Public Shared NomeEscalao As String = "NomeEscalao"
			Public Shared LimiteInferior As String = "LimiteInferior"
			Public Shared LimiteSuperior As String = "LimiteSuperior"
			Public Shared Ate12Meses As String = "Ate12Meses"
			Public Shared Entre12e36Meses As String = "Entre12e36Meses"
			Public Shared Maior12Meses As String = "Maior12Meses"
		End Structure
#End Region
	End Class
End Namespace
