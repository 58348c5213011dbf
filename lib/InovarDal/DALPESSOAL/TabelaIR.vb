Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the TabelaIRS table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TabelaIR
		Inherits ActiveRecord(Of TabelaIR)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared table description first, because the defaults and every later column
		''' read or write go through it. It then applies the library's default values and flags the
		''' record as new, so a later save treats it as a row that does not exist yet.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults True, ForceDefaults runs instead of SetDefaults. With False,
		''' neither runs, so every column starts unset. In both cases SetSQLProps comes first and
		''' the record is flagged as new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults so that the parameterless constructor and the two loading constructors
		''' apply defaults the same way.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose primary key (PK_TabelaIRS) equals keyID. Defaults are applied before
		''' the load, so any column the load fills replaces its default. No MarkNew call is made
		''' here, so the instance represents an existing row rather than a new one.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by a single column match. The columnName is expected to be one of the names
		''' in the Columns structure, such as Columns.AnoCivil. As with the key constructor,
		''' defaults are set first and then overwritten by the loaded values.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property call this. Building the column list is
		''' therefore in place before any GetColumnValue or SetColumnValue call needs it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the table description lazily on first access when BaseSchema is still Nothing.
		''' Later calls return the stored instance without rebuilding it.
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
		''' Runs the body only while the schema is not yet initialized, so the column list is built
		''' once per type and then reused. The order of the Columns.Add calls below fixes each
		''' column's index: AnoCivil is 0 and ParcelaAdicionalAbaterDep is 18. The typed column
		''' properties further down read those indexes, so inserting or reordering an Add call here
		''' shifts what they return.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The database table is named TabelaIRS, which is not the class name TabelaIR. The
				' provider name given here must match the one used for AddSchema at the end of
				' this method, so the schema is registered with the same provider it was created
				' for.
				Dim schema As New TableSchema.Table("TabelaIRS", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column index 0, a nullable Int32. Because it may be NULL, its property below has
				' a HasValue companion.
				Dim colvarAnoCivil As New TableSchema.TableColumn(schema)
				colvarAnoCivil.ColumnName = "AnoCivil"
				colvarAnoCivil.DataType = DbType.Int32
				' MaxLength is 0 for this numeric column and for every other column in the table,
				' including the two string columns.
				colvarAnoCivil.MaxLength = 0
				colvarAnoCivil.AutoIncrement = False
				colvarAnoCivil.IsNullable = True
				colvarAnoCivil.IsPrimaryKey = False
				colvarAnoCivil.IsForeignKey = False
				colvarAnoCivil.IsReadOnly = False
				schema.Columns.Add(colvarAnoCivil)

				' Column index 1 and the only primary key. It is auto-increment and not nullable,
				' so the database supplies its value on insert. LoadByKey in the key constructor
				' matches against it. It is the only column marked non-nullable, which is why its
				' property has no HasValue companion.
				Dim colvarPk_TabelaIRS As New TableSchema.TableColumn(schema)
				colvarPk_TabelaIRS.ColumnName = "PK_TabelaIRS"
				colvarPk_TabelaIRS.DataType = DbType.Int32
				colvarPk_TabelaIRS.MaxLength = 0
				' AutoIncrement True marks the key as generated by the database rather than
				' supplied by the caller.
				colvarPk_TabelaIRS.AutoIncrement = True
				colvarPk_TabelaIRS.IsNullable = False
				colvarPk_TabelaIRS.IsPrimaryKey = True
				colvarPk_TabelaIRS.IsForeignKey = False
				colvarPk_TabelaIRS.IsReadOnly = False
				schema.Columns.Add(colvarPk_TabelaIRS)

				' Column index 2, a nullable string. Strings carry their own empty state, so no
				' HasValue property exists for it.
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

				' Column index 3, the second nullable string column, handled the same way as Tipo.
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

				' Column indexes 4 and 5 hold the lower and upper limits as nullable Doubles.
				' Their getters below read NULL as 0.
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

				' Column index 5, the upper limit. It is declared exactly like the lower limit.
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

				' Dep0 through Dep4 and Dep5Mais form six consecutive nullable Double columns at
				' indexes 6 to 11. They are added in this order so the matching typed column
				' properties line up.
				Dim colvarDep0 As New TableSchema.TableColumn(schema)
				colvarDep0.ColumnName = "Dep0"
				colvarDep0.DataType = DbType.Double
				colvarDep0.MaxLength = 0
				colvarDep0.AutoIncrement = False
				colvarDep0.IsNullable = True
				colvarDep0.IsPrimaryKey = False
				colvarDep0.IsForeignKey = False
				colvarDep0.IsReadOnly = False
				schema.Columns.Add(colvarDep0)

				Dim colvarDep1 As New TableSchema.TableColumn(schema)
				colvarDep1.ColumnName = "Dep1"
				colvarDep1.DataType = DbType.Double
				colvarDep1.MaxLength = 0
				colvarDep1.AutoIncrement = False
				colvarDep1.IsNullable = True
				colvarDep1.IsPrimaryKey = False
				colvarDep1.IsForeignKey = False
				colvarDep1.IsReadOnly = False
				schema.Columns.Add(colvarDep1)

				Dim colvarDep2 As New TableSchema.TableColumn(schema)
				colvarDep2.ColumnName = "Dep2"
				colvarDep2.DataType = DbType.Double
				colvarDep2.MaxLength = 0
				colvarDep2.AutoIncrement = False
				colvarDep2.IsNullable = True
				colvarDep2.IsPrimaryKey = False
				colvarDep2.IsForeignKey = False
				colvarDep2.IsReadOnly = False
				schema.Columns.Add(colvarDep2)

				Dim colvarDep3 As New TableSchema.TableColumn(schema)
				colvarDep3.ColumnName = "Dep3"
				colvarDep3.DataType = DbType.Double
				colvarDep3.MaxLength = 0
				colvarDep3.AutoIncrement = False
				colvarDep3.IsNullable = True
				colvarDep3.IsPrimaryKey = False
				colvarDep3.IsForeignKey = False
				colvarDep3.IsReadOnly = False
				schema.Columns.Add(colvarDep3)

				Dim colvarDep4 As New TableSchema.TableColumn(schema)
				colvarDep4.ColumnName = "Dep4"
				colvarDep4.DataType = DbType.Double
				colvarDep4.MaxLength = 0
				colvarDep4.AutoIncrement = False
				colvarDep4.IsNullable = True
				colvarDep4.IsPrimaryKey = False
				colvarDep4.IsForeignKey = False
				colvarDep4.IsReadOnly = False
				schema.Columns.Add(colvarDep4)

				' Dep5Mais at index 11 closes the Dep group. TxMarginalMaxima follows it at index
				' 12.
				Dim colvarDep5Mais As New TableSchema.TableColumn(schema)
				colvarDep5Mais.ColumnName = "Dep5Mais"
				colvarDep5Mais.DataType = DbType.Double
				colvarDep5Mais.MaxLength = 0
				colvarDep5Mais.AutoIncrement = False
				colvarDep5Mais.IsNullable = True
				colvarDep5Mais.IsPrimaryKey = False
				colvarDep5Mais.IsForeignKey = False
				colvarDep5Mais.IsReadOnly = False
				schema.Columns.Add(colvarDep5Mais)

				' Column index 12, a nullable Double.
				Dim colvarTxMarginalMaxima As New TableSchema.TableColumn(schema)
				colvarTxMarginalMaxima.ColumnName = "TxMarginalMaxima"
				colvarTxMarginalMaxima.DataType = DbType.Double
				colvarTxMarginalMaxima.MaxLength = 0
				colvarTxMarginalMaxima.AutoIncrement = False
				colvarTxMarginalMaxima.IsNullable = True
				colvarTxMarginalMaxima.IsPrimaryKey = False
				colvarTxMarginalMaxima.IsForeignKey = False
				colvarTxMarginalMaxima.IsReadOnly = False
				schema.Columns.Add(colvarTxMarginalMaxima)

				' Column index 13, a nullable Double.
				Dim colvarParcelaAbater As New TableSchema.TableColumn(schema)
				colvarParcelaAbater.ColumnName = "ParcelaAbater"
				colvarParcelaAbater.DataType = DbType.Double
				colvarParcelaAbater.MaxLength = 0
				colvarParcelaAbater.AutoIncrement = False
				colvarParcelaAbater.IsNullable = True
				colvarParcelaAbater.IsPrimaryKey = False
				colvarParcelaAbater.IsForeignKey = False
				colvarParcelaAbater.IsReadOnly = False
				schema.Columns.Add(colvarParcelaAbater)

				' Column index 14 and the only Boolean column. Its getter reads NULL as False, not
				' 0.
				Dim colvarParcelaAbaterComFormula As New TableSchema.TableColumn(schema)
				colvarParcelaAbaterComFormula.ColumnName = "ParcelaAbaterComFormula"
				colvarParcelaAbaterComFormula.DataType = DbType.Boolean
				colvarParcelaAbaterComFormula.MaxLength = 0
				colvarParcelaAbaterComFormula.AutoIncrement = False
				colvarParcelaAbaterComFormula.IsNullable = True
				colvarParcelaAbaterComFormula.IsPrimaryKey = False
				colvarParcelaAbaterComFormula.IsForeignKey = False
				colvarParcelaAbaterComFormula.IsReadOnly = False
				schema.Columns.Add(colvarParcelaAbaterComFormula)

				' ParcelaAbaterX1, X2 and X3 occupy indexes 15, 16 and 17 in that order.
				Dim colvarParcelaAbaterX1 As New TableSchema.TableColumn(schema)
				colvarParcelaAbaterX1.ColumnName = "ParcelaAbaterX1"
				colvarParcelaAbaterX1.DataType = DbType.Double
				colvarParcelaAbaterX1.MaxLength = 0
				colvarParcelaAbaterX1.AutoIncrement = False
				colvarParcelaAbaterX1.IsNullable = True
				colvarParcelaAbaterX1.IsPrimaryKey = False
				colvarParcelaAbaterX1.IsForeignKey = False
				colvarParcelaAbaterX1.IsReadOnly = False
				schema.Columns.Add(colvarParcelaAbaterX1)

				Dim colvarParcelaAbaterX2 As New TableSchema.TableColumn(schema)
				colvarParcelaAbaterX2.ColumnName = "ParcelaAbaterX2"
				colvarParcelaAbaterX2.DataType = DbType.Double
				colvarParcelaAbaterX2.MaxLength = 0
				colvarParcelaAbaterX2.AutoIncrement = False
				colvarParcelaAbaterX2.IsNullable = True
				colvarParcelaAbaterX2.IsPrimaryKey = False
				colvarParcelaAbaterX2.IsForeignKey = False
				colvarParcelaAbaterX2.IsReadOnly = False
				schema.Columns.Add(colvarParcelaAbaterX2)

				Dim colvarParcelaAbaterX3 As New TableSchema.TableColumn(schema)
				colvarParcelaAbaterX3.ColumnName = "ParcelaAbaterX3"
				colvarParcelaAbaterX3.DataType = DbType.Double
				colvarParcelaAbaterX3.MaxLength = 0
				colvarParcelaAbaterX3.AutoIncrement = False
				colvarParcelaAbaterX3.IsNullable = True
				colvarParcelaAbaterX3.IsPrimaryKey = False
				colvarParcelaAbaterX3.IsForeignKey = False
				colvarParcelaAbaterX3.IsReadOnly = False
				schema.Columns.Add(colvarParcelaAbaterX3)

				' Column index 18, the last column. Any new column added after it would take index
				' 19.
				Dim colvarParcelaAdicionalAbaterDep As New TableSchema.TableColumn(schema)
				colvarParcelaAdicionalAbaterDep.ColumnName = "ParcelaAdicionalAbaterDep"
				colvarParcelaAdicionalAbaterDep.DataType = DbType.Double
				colvarParcelaAdicionalAbaterDep.MaxLength = 0
				colvarParcelaAdicionalAbaterDep.AutoIncrement = False
				colvarParcelaAdicionalAbaterDep.IsNullable = True
				colvarParcelaAdicionalAbaterDep.IsPrimaryKey = False
				colvarParcelaAdicionalAbaterDep.IsForeignKey = False
				colvarParcelaAdicionalAbaterDep.IsReadOnly = False
				schema.Columns.Add(colvarParcelaAdicionalAbaterDep)

				' BaseSchema is assigned only after all nineteen columns are added. The Schema
				' property tests BaseSchema for Nothing, so it never returns a partially built
				' description from this method.
				BaseSchema = schema
				' Registers the finished table under the name TabelaIRS with the same provider
				' name used when creating it. This lets the provider find the schema by table
				' name.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("TabelaIRS", schema)
			End If
		End Sub

		''' <summary>
		''' Going through the Schema property makes this work even before any instance has been
		''' constructed, because that property builds the schema on demand.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The getter converts a NULL column to 0. A row with no year and a row whose year is
		''' really 0 therefore read the same here, and AnoCivilHasValue is the way to tell them
		''' apart.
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
				' The setter always stores a non-null Integer. To put NULL back into the column,
				' set AnoCivilHasValue to False.
				SetColumnValue(Columns.AnoCivil, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML serialization, so only the value attribute is
		''' written. Setting the flag to False stores NULL. Setting it to True stores 0 only when
		''' the column is currently NULL and leaves an existing value unchanged. For example, a
		''' stored 2010 with the flag set True stays 2010, while NULL with the flag set True becomes
		''' 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read before deciding, so that setting True on a column that
				' already has a value does not overwrite it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If Not value Then
					SetColumnValue(Columns.AnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCivil, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The value is read as a plain Integer with no NULL substitution, because the column is
		''' declared non-nullable. On a new record it stays whatever the library holds until the
		''' insert assigns the generated key.
		''' </summary>
		<XmlAttribute("Pk_TabelaIRS")> _
		Public Property Pk_TabelaIRS() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TabelaIRS)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TabelaIRS, value)
			End Set
		End Property

		''' <summary>
		''' The value is returned as read, with no substitution and no HasValue companion.
		''' </summary>
		<XmlAttribute("Tipo")> _
		Public Property Tipo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Tipo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property

		''' <summary>
		''' Same pattern as Tipo. The value is returned as read and written without any NULL
		''' handling in this class.
		''' </summary>
		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. With both limits NULL, the lower and upper limits both read 0, so only
		''' LimiteInferiorHasValue and LimiteSuperiorHasValue show whether a range was actually
		''' stored.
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
		''' False stores NULL. True turns NULL into 0 and leaves any stored limit as it is.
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
		''' NULL reads as 0, the same as for the lower limit. A stored upper limit of 0 cannot be
		''' told apart from a missing one without LimiteSuperiorHasValue.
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

		''' <summary>
		''' This follows the same three-way rule as the other HasValue setters: False clears the
		''' column, True on NULL stores 0, and True on a value leaves it unchanged.
		''' </summary>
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
		''' Dep0 through Dep5Mais all share this getter shape. Each column is read as a nullable
		''' Double and 0 is returned when it is NULL.
		''' </summary>
		<XmlAttribute("Dep0")> _
		Public Property Dep0() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dep0)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Dep0, value)
			End Set
		End Property

		''' <summary>
		''' The getter is True only when the stored value is not NULL. A stored 0 gives True, while
		''' NULL gives False even though Dep0 itself reads 0 in both cases.
		''' </summary>
		<XmlIgnore()> _
		Public Property Dep0HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Dep0) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dep0)
				If Not value Then
					SetColumnValue(Columns.Dep0, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dep0, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 reading as Dep0, applied to index 7.
		''' </summary>
		<XmlAttribute("Dep1")> _
		Public Property Dep1() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dep1)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Dep1, value)
			End Set
		End Property

		''' <summary>
		''' Clearing with False writes NULL. Setting True on a NULL column writes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Dep1HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Dep1) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dep1)
				If Not value Then
					SetColumnValue(Columns.Dep1, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dep1, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 reading, applied to index 8.
		''' </summary>
		<XmlAttribute("Dep2")> _
		Public Property Dep2() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dep2)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Dep2, value)
			End Set
		End Property

		''' <summary>
		''' Same HasValue rule, applied to Dep2.
		''' </summary>
		<XmlIgnore()> _
		Public Property Dep2HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Dep2) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dep2)
				If Not value Then
					SetColumnValue(Columns.Dep2, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dep2, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 reading, applied to index 9.
		''' </summary>
		<XmlAttribute("Dep3")> _
		Public Property Dep3() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dep3)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Dep3, value)
			End Set
		End Property

		''' <summary>
		''' Same HasValue rule, applied to Dep3.
		''' </summary>
		<XmlIgnore()> _
		Public Property Dep3HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Dep3) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dep3)
				If Not value Then
					SetColumnValue(Columns.Dep3, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dep3, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 reading, applied to index 10.
		''' </summary>
		<XmlAttribute("Dep4")> _
		Public Property Dep4() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dep4)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Dep4, value)
			End Set
		End Property

		''' <summary>
		''' Same HasValue rule, applied to Dep4.
		''' </summary>
		<XmlIgnore()> _
		Public Property Dep4HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Dep4) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dep4)
				If Not value Then
					SetColumnValue(Columns.Dep4, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dep4, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The last column of the Dep group, at index 11, read with the same NULL-to-0 rule.
		''' </summary>
		<XmlAttribute("Dep5Mais")> _
		Public Property Dep5Mais() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dep5Mais)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Dep5Mais, value)
			End Set
		End Property

		''' <summary>
		''' Same HasValue rule, applied to Dep5Mais.
		''' </summary>
		<XmlIgnore()> _
		Public Property Dep5MaisHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Dep5Mais) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dep5Mais)
				If Not value Then
					SetColumnValue(Columns.Dep5Mais, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dep5Mais, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, so a missing rate and a zero rate look identical through this property.
		''' </summary>
		<XmlAttribute("TxMarginalMaxima")> _
		Public Property TxMarginalMaxima() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TxMarginalMaxima)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TxMarginalMaxima, value)
			End Set
		End Property

		''' <summary>
		''' Use this flag to tell a stored 0 from NULL for TxMarginalMaxima.
		''' </summary>
		<XmlIgnore()> _
		Public Property TxMarginalMaximaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TxMarginalMaxima) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TxMarginalMaxima)
				If Not value Then
					SetColumnValue(Columns.TxMarginalMaxima, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TxMarginalMaxima, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, the same as a stored zero amount.
		''' </summary>
		<XmlAttribute("ParcelaAbater")> _
		Public Property ParcelaAbater() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ParcelaAbater)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ParcelaAbater, value)
			End Set
		End Property

		''' <summary>
		''' Same HasValue rule, applied to ParcelaAbater.
		''' </summary>
		<XmlIgnore()> _
		Public Property ParcelaAbaterHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ParcelaAbater) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ParcelaAbater)
				If Not value Then
					SetColumnValue(Columns.ParcelaAbater, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ParcelaAbater, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' This is the Boolean counterpart of the numeric getters. NULL reads as False, so an unset
		''' flag and an explicit False look the same here.
		''' </summary>
		<XmlAttribute("ParcelaAbaterComFormula")> _
		Public Property ParcelaAbaterComFormula() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ParcelaAbaterComFormula)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ParcelaAbaterComFormula, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores False rather than 0, which matches the column's
		''' Boolean type. Setting False clears the column to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property ParcelaAbaterComFormulaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ParcelaAbaterComFormula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ParcelaAbaterComFormula)
				If Not value Then
					SetColumnValue(Columns.ParcelaAbaterComFormula, Nothing)
				ElseIf columnValue Is Nothing Then
					' False is the neutral value written here, in the same way 0 is written for
					' the numeric columns.
					SetColumnValue(Columns.ParcelaAbaterComFormula, False)
				End If
			End Set
		End Property

		''' <summary>
		''' ParcelaAbaterX1, X2 and X3 each use the NULL-to-0 getter at indexes 15 to 17.
		''' </summary>
		<XmlAttribute("ParcelaAbaterX1")> _
		Public Property ParcelaAbaterX1() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ParcelaAbaterX1)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ParcelaAbaterX1, value)
			End Set
		End Property

		''' <summary>
		''' Same HasValue rule, applied to ParcelaAbaterX1.
		''' </summary>
		<XmlIgnore()> _
		Public Property ParcelaAbaterX1HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ParcelaAbaterX1) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ParcelaAbaterX1)
				If Not value Then
					SetColumnValue(Columns.ParcelaAbaterX1, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ParcelaAbaterX1, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 reading, applied to index 16.
		''' </summary>
		<XmlAttribute("ParcelaAbaterX2")> _
		Public Property ParcelaAbaterX2() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ParcelaAbaterX2)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ParcelaAbaterX2, value)
			End Set
		End Property

		''' <summary>
		''' Same HasValue rule, applied to ParcelaAbaterX2.
		''' </summary>
		<XmlIgnore()> _
		Public Property ParcelaAbaterX2HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ParcelaAbaterX2) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ParcelaAbaterX2)
				If Not value Then
					SetColumnValue(Columns.ParcelaAbaterX2, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ParcelaAbaterX2, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 reading, applied to index 17.
		''' </summary>
		<XmlAttribute("ParcelaAbaterX3")> _
		Public Property ParcelaAbaterX3() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ParcelaAbaterX3)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ParcelaAbaterX3, value)
			End Set
		End Property

		''' <summary>
		''' Same HasValue rule, applied to ParcelaAbaterX3.
		''' </summary>
		<XmlIgnore()> _
		Public Property ParcelaAbaterX3HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ParcelaAbaterX3) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ParcelaAbaterX3)
				If Not value Then
					SetColumnValue(Columns.ParcelaAbaterX3, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ParcelaAbaterX3, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The last property, at index 18. NULL reads as 0.
		''' </summary>
		<XmlAttribute("ParcelaAdicionalAbaterDep")> _
		Public Property ParcelaAdicionalAbaterDep() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ParcelaAdicionalAbaterDep)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ParcelaAdicionalAbaterDep, value)
			End Set
		End Property

		''' <summary>
		''' Same HasValue rule, applied to ParcelaAdicionalAbaterDep.
		''' </summary>
		<XmlIgnore()> _
		Public Property ParcelaAdicionalAbaterDepHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ParcelaAdicionalAbaterDep) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ParcelaAdicionalAbaterDep)
				If Not value Then
					SetColumnValue(Columns.ParcelaAdicionalAbaterDep, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ParcelaAdicionalAbaterDep, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property returns the column by its position in Schema.Columns, not by
		''' its name. The position comes from the order of Add calls in GetTableSchema, so AnoCivil
		''' is index 0 because it was added first. Reading Schema also builds the table description
		''' if it does not exist yet.
		''' </summary>
		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is the primary key, because it was added second.
		''' </summary>
		Public Shared ReadOnly Property Pk_TabelaIRSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is Tipo, the first string column.
		''' </summary>
		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is Descricao.
		''' </summary>
		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is the lower limit.
		''' </summary>
		Public Shared ReadOnly Property LimiteInferiorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is the upper limit.
		''' </summary>
		Public Shared ReadOnly Property LimiteSuperiorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 begins the Dep group.
		''' </summary>
		Public Shared ReadOnly Property Dep0Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is Dep1.
		''' </summary>
		Public Shared ReadOnly Property Dep1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is Dep2.
		''' </summary>
		Public Shared ReadOnly Property Dep2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is Dep3.
		''' </summary>
		Public Shared ReadOnly Property Dep3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10 is Dep4.
		''' </summary>
		Public Shared ReadOnly Property Dep4Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11 is Dep5Mais, the last of the Dep group.
		''' </summary>
		Public Shared ReadOnly Property Dep5MaisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12 is TxMarginalMaxima.
		''' </summary>
		Public Shared ReadOnly Property TxMarginalMaximaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13 is ParcelaAbater.
		''' </summary>
		Public Shared ReadOnly Property ParcelaAbaterColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14 is the Boolean column.
		''' </summary>
		Public Shared ReadOnly Property ParcelaAbaterComFormulaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Indexes 15 to 17 hold ParcelaAbaterX1 to ParcelaAbaterX3, in that order.
		''' </summary>
		Public Shared ReadOnly Property ParcelaAbaterX1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Index 16 is ParcelaAbaterX2.
		''' </summary>
		Public Shared ReadOnly Property ParcelaAbaterX2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		''' <summary>
		''' Index 17 is ParcelaAbaterX3.
		''' </summary>
		Public Shared ReadOnly Property ParcelaAbaterX3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		''' <summary>
		''' Index 18 is the last column. Adding a column after it would need a new property reading
		''' index 19.
		''' </summary>
		Public Shared ReadOnly Property ParcelaAdicionalAbaterDepColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names as shared strings. Every property getter and setter passes these
		''' to GetColumnValue and SetColumnValue, and callers can pass them to LoadByParam. Each
		''' string has to equal the ColumnName set in GetTableSchema, or the lookup would not reach
		''' the intended column.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and this field
			''' satisfies that requirement. All the useful members are shared.
			''' </summary>
			Dim x As Integer
			Public Shared AnoCivil As String = "AnoCivil"
			''' <summary>
			''' The member is named Pk_TabelaIRS, but the text is PK_TabelaIRS, which matches the
			''' ColumnName given to the key column in the schema.
			''' </summary>
			Public Shared Pk_TabelaIRS As String = "PK_TabelaIRS"
			Public Shared Tipo As String = "Tipo"
			Public Shared Descricao As String = "Descricao"
			Public Shared LimiteInferior As String = "LimiteInferior"
			Public Shared LimiteSuperior As String = "LimiteSuperior"
			Public Shared Dep0 As String = "Dep0"
			Public Shared Dep1 As String = "Dep1"
			Public Shared Dep2 As String = "Dep2"
			Public Shared Dep3 As String = "Dep3"
			Public Shared Dep4 As String = "Dep4"
			Public Shared Dep5Mais As String = "Dep5Mais"
			Public Shared TxMarginalMaxima As String = "TxMarginalMaxima"
			Public Shared ParcelaAbater As String = "ParcelaAbater"
			Public Shared ParcelaAbaterComFormula As String = "ParcelaAbaterComFormula"
			Public Shared ParcelaAbaterX1 As String = "ParcelaAbaterX1"
			Public Shared ParcelaAbaterX2 As String = "ParcelaAbaterX2"
			Public Shared ParcelaAbaterX3 As String = "ParcelaAbaterX3"
			Public Shared ParcelaAdicionalAbaterDep As String = "ParcelaAdicionalAbaterDep"
		End Structure
#End Region
	End Class
End Namespace
