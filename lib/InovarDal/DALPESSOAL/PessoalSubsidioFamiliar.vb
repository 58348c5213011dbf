Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalSubsidioFamiliar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalSubsidioFamiliar
		Inherits ActiveRecord(Of PessoalSubsidioFamiliar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps runs first because SetDefaults and every column accessor look columns up in
		''' the shared schema. MarkNew comes last, so a later save treats the instance as a new row.
		''' XmlSerializer creates objects through this public parameterless constructor, so a record
		''' rebuilt from XML also starts out marked new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor never calls InitSetDefaults. With True it applies ForceDefaults in
		''' place of SetDefaults. With False no defaults of either kind are applied before the
		''' instance is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			' MarkNew is outside the If, so the record is flagged new whichever way
			' useDatabaseDefaults is set.
			MarkNew()
		End Sub

		''' <summary>
		''' A thin wrapper over the inherited SetDefaults. Three of the four constructors reach it;
		''' the Boolean constructor is the only one that bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' keyID is matched against PK_PessoalSubsidioFamiliar, the column marked IsPrimaryKey in
		''' GetTableSchema. No MarkNew follows, so the instance's state after loading is whatever
		''' LoadByKey leaves.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Pass a string from the Columns structure as columnName. Those strings are the exact
		''' ColumnName values declared in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Because it is Shared, the schema is built once per type rather than per instance. Every
		''' constructor calls it first, and the Schema property calls it lazily.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns the shared BaseSchema and builds it on first access. CreateQuery and the typed
		''' column properties read through here, so they work even before any instance has been
		''' constructed.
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
		''' The IsSchemaInitialized guard keeps repeated calls from rebuilding the table or
		''' registering it twice. The Add order fixes each column's index, from the key at 0 to
		''' Gravidez at 7, and the typed column properties rely on those numbers. Inserting a column
		''' anywhere but the end shifts every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here and the one used for AddSchema at the end must stay
				' identical. Otherwise the schema would be built against one provider and
				' registered with another.
				Dim schema As New TableSchema.Table("PessoalSubsidioFamiliar", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_PessoalSubsidioFamiliar As New TableSchema.TableColumn(schema)
				colvarPk_PessoalSubsidioFamiliar.ColumnName = "PK_PessoalSubsidioFamiliar"
				colvarPk_PessoalSubsidioFamiliar.DataType = DbType.Int32
				colvarPk_PessoalSubsidioFamiliar.MaxLength = 0
				' The database supplies this value on insert. It is the only column in this table
				' declared non-nullable.
				colvarPk_PessoalSubsidioFamiliar.AutoIncrement = True
				colvarPk_PessoalSubsidioFamiliar.IsNullable = False
				colvarPk_PessoalSubsidioFamiliar.IsPrimaryKey = True
				colvarPk_PessoalSubsidioFamiliar.IsForeignKey = False
				colvarPk_PessoalSubsidioFamiliar.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalSubsidioFamiliar)

				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				' Declared nullable and with IsForeignKey False, so the schema records no
				' relationship to another table. SubSonic handles the value as a plain optional
				' integer.
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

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

				Dim colvarRendimentoAgregado As New TableSchema.TableColumn(schema)
				colvarRendimentoAgregado.ColumnName = "RendimentoAgregado"
				' RendimentoAgregado and RendimentoEscalao are the table's two Double columns.
				' Their properties read a null in either one as 0.
				colvarRendimentoAgregado.DataType = DbType.Double
				colvarRendimentoAgregado.MaxLength = 0
				colvarRendimentoAgregado.AutoIncrement = False
				colvarRendimentoAgregado.IsNullable = True
				colvarRendimentoAgregado.IsPrimaryKey = False
				colvarRendimentoAgregado.IsForeignKey = False
				colvarRendimentoAgregado.IsReadOnly = False
				schema.Columns.Add(colvarRendimentoAgregado)

				Dim colvarRendimentoEscalao As New TableSchema.TableColumn(schema)
				colvarRendimentoEscalao.ColumnName = "RendimentoEscalao"
				colvarRendimentoEscalao.DataType = DbType.Double
				colvarRendimentoEscalao.MaxLength = 0
				colvarRendimentoEscalao.AutoIncrement = False
				colvarRendimentoEscalao.IsNullable = True
				colvarRendimentoEscalao.IsPrimaryKey = False
				colvarRendimentoEscalao.IsForeignKey = False
				colvarRendimentoEscalao.IsReadOnly = False
				schema.Columns.Add(colvarRendimentoEscalao)

				Dim colvarEscalao As New TableSchema.TableColumn(schema)
				colvarEscalao.ColumnName = "Escalao"
				colvarEscalao.DataType = DbType.String
				colvarEscalao.MaxLength = 0
				colvarEscalao.AutoIncrement = False
				colvarEscalao.IsNullable = True
				colvarEscalao.IsPrimaryKey = False
				colvarEscalao.IsForeignKey = False
				colvarEscalao.IsReadOnly = False
				schema.Columns.Add(colvarEscalao)

				Dim colvarRegimeMonoparental As New TableSchema.TableColumn(schema)
				colvarRegimeMonoparental.ColumnName = "RegimeMonoparental"
				' The two Boolean columns are nullable, so each can hold true, false or null,
				' although the matching properties expose only two states.
				colvarRegimeMonoparental.DataType = DbType.Boolean
				colvarRegimeMonoparental.MaxLength = 0
				colvarRegimeMonoparental.AutoIncrement = False
				colvarRegimeMonoparental.IsNullable = True
				colvarRegimeMonoparental.IsPrimaryKey = False
				colvarRegimeMonoparental.IsForeignKey = False
				colvarRegimeMonoparental.IsReadOnly = False
				schema.Columns.Add(colvarRegimeMonoparental)

				Dim colvarGravidez As New TableSchema.TableColumn(schema)
				colvarGravidez.ColumnName = "Gravidez"
				colvarGravidez.DataType = DbType.Boolean
				colvarGravidez.MaxLength = 0
				colvarGravidez.AutoIncrement = False
				colvarGravidez.IsNullable = True
				colvarGravidez.IsPrimaryKey = False
				colvarGravidez.IsForeignKey = False
				colvarGravidez.IsReadOnly = False
				schema.Columns.Add(colvarGravidez)

				' BaseSchema is set before registering with the provider. From here on the Schema
				' property stops calling SetSQLProps.
				BaseSchema = schema
				' The schema is registered under the table name, which is the key the provider
				' uses to find it.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalSubsidioFamiliar", schema)
			End If
		End Sub

		''' <summary>
		''' Reads through the Schema property, so the schema is built if needed before the Query is
		''' bound to it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer, with no null handling and no HasValue companion,
		''' matching its non-nullable column.
		''' </summary>
		<XmlAttribute("Pk_PessoalSubsidioFamiliar")> _
		Public Property Pk_PessoalSubsidioFamiliar() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalSubsidioFamiliar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalSubsidioFamiliar, value)
			End Set
		End Property

		''' <summary>
		''' A null FK_Pessoal reads as 0, so 0 alone cannot tell a missing reference from a stored
		''' 0. Fk_PessoalHasValue tells them apart.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of the XML. Setter traced with FK_Pessoal = 42: assigning
		''' True leaves 42 untouched, and only a null would become 0. Assigning False stores null,
		''' after which Fk_Pessoal reads 0 and this flag reads False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Only the value goes to XML, because the HasValue flag is ignored. So a null AnoCivil is
		''' written as 0 and, after deserialization, comes back as a stored 0 with AnoCivilHasValue
		''' True.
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
		''' Same contract as Fk_PessoalHasValue. False clears the column to null; True writes 0 only
		''' when the column is currently null.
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
		''' For a Double, null reads as 0.0, so a stored 0.0 and a missing value look the same here.
		''' RendimentoAgregadoHasValue is the way to tell them apart.
		''' </summary>
		<XmlAttribute("RendimentoAgregado")> _
		Public Property RendimentoAgregado() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RendimentoAgregado)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.RendimentoAgregado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RendimentoAgregadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.RendimentoAgregado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RendimentoAgregado)
				If Not value Then
					SetColumnValue(Columns.RendimentoAgregado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RendimentoAgregado, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as RendimentoAgregado. The two columns are independent, and
		''' nothing in this class derives one from the other.
		''' </summary>
		<XmlAttribute("RendimentoEscalao")> _
		Public Property RendimentoEscalao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RendimentoEscalao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.RendimentoEscalao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RendimentoEscalaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.RendimentoEscalao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RendimentoEscalao)
				If Not value Then
					SetColumnValue(Columns.RendimentoEscalao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RendimentoEscalao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' No null substitution and no HasValue companion. The getter returns whatever
		''' GetColumnValue yields for the column, and the setter passes the value, Nothing included,
		''' straight through.
		''' </summary>
		<XmlAttribute("Escalao")> _
		Public Property Escalao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Escalao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Escalao, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as False, so False here covers both an explicit false and an unset column.
		''' </summary>
		<XmlAttribute("RegimeMonoparental")> _
		Public Property RegimeMonoparental() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegimeMonoparental)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RegimeMonoparental, value)
			End Set
		End Property

		''' <summary>
		''' Switching on from null stores False, not True. Trace: null, then set True, and
		''' RegimeMonoparental still reads False, but the column is now non-null.
		''' </summary>
		<XmlIgnore()> _
		Public Property RegimeMonoparentalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RegimeMonoparental) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegimeMonoparental)
				If Not value Then
					SetColumnValue(Columns.RegimeMonoparental, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegimeMonoparental, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Another three-state column read as two states: both null and False return False.
		''' </summary>
		<XmlAttribute("Gravidez")> _
		Public Property Gravidez() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Gravidez)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Gravidez, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores null, and a later True writes False. The visible Gravidez value
		''' therefore stays False across both steps while the null state flips.
		''' </summary>
		<XmlIgnore()> _
		Public Property GravidezHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Gravidez) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Gravidez)
				If Not value Then
					SetColumnValue(Columns.Gravidez, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Gravidez, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property indexes Schema.Columns by position, which is the Add order in
		''' GetTableSchema. In this table index 0 is the primary key.
		''' </summary>
		Public Shared ReadOnly Property Pk_PessoalSubsidioFamiliarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property RendimentoAgregadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property RendimentoEscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property RegimeMonoparentalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property GravidezColumn() As TableSchema.TableColumn
			Get
				' Index 7 is the last of the eight columns. A column appended to the schema would
				' become index 8.
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' VB requires a Structure to declare at least one instance member, and Shared fields do
		''' not count, hence the unused x. The Shared strings are the exact ColumnName values: note
		''' the upper-case "PK_"/"FK_" in the strings versus "Pk_"/"Fk_" in the member names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_PessoalSubsidioFamiliar As String = "PK_PessoalSubsidioFamiliar"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared RendimentoAgregado As String = "RendimentoAgregado"
			Public Shared RendimentoEscalao As String = "RendimentoEscalao"
			Public Shared Escalao As String = "Escalao"
			Public Shared RegimeMonoparental As String = "RegimeMonoparental"
			Public Shared Gravidez As String = "Gravidez"
		End Structure
#End Region
	End Class
End Namespace
