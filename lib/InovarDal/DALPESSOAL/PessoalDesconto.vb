Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalDescontos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalDesconto
		Inherits ActiveRecord(Of PessoalDesconto)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. The schema is ensured first so that SetDefaults and
		''' MarkNew work against the known column list. The record is then flagged new, so a later
		''' save inserts a row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Works like the parameterless constructor, except that SetDefaults is never called. When
		''' useDatabaseDefaults is True, ForceDefaults is applied. When it is False, no default step
		''' runs at all before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The parameterless and loading constructors apply SetDefaults through this one call, and
		''' they make it before any load runs.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose primary key, PK_PessoalDescontos, equals keyID. Defaults are set
		''' before the load, and unlike the other constructors this one never calls MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. Pass a name from the Columns structure, such as
		''' Columns.Fk_Pessoal, which holds "FK_Pessoal", so that the name matches the schema
		''' exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It delegates to GetTableSchema, whose
		''' IsSchemaInitialized guard means repeat calls cost only that check.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' CreateQuery and every typed-column accessor reach the table through this lazy accessor.
		''' If BaseSchema is still Nothing, it builds the table first, so those members work even
		''' before any instance has been constructed.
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
		''' Builds the column metadata for dbo.PessoalDescontos on the SubSonicProviderPessoal
		''' provider. Columns are added in a fixed order, FK_Pessoal first and ModifiedOn sixteenth.
		''' The typed-column properties read them back by that position, so inserting, removing or
		''' reordering an Add call here shifts the index each of those properties must use.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("PessoalDescontos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Every column except the key is declared nullable, non-key and writable.
				' IsForeignKey stays False even for the FK_ columns, so this schema records no
				' relationship for them.
				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarFk_Desconto As New TableSchema.TableColumn(schema)
				colvarFk_Desconto.ColumnName = "FK_Desconto"
				colvarFk_Desconto.DataType = DbType.Int32
				colvarFk_Desconto.MaxLength = 0
				colvarFk_Desconto.AutoIncrement = False
				colvarFk_Desconto.IsNullable = True
				colvarFk_Desconto.IsPrimaryKey = False
				colvarFk_Desconto.IsForeignKey = False
				colvarFk_Desconto.IsReadOnly = False
				schema.Columns.Add(colvarFk_Desconto)

				Dim colvarNumBeneficiario As New TableSchema.TableColumn(schema)
				colvarNumBeneficiario.ColumnName = "NumBeneficiario"
				' MaxLength is left at 0 for the string columns as well, so no length limit is
				' recorded for NumBeneficiario, TipoValorPercent, ObsDesconto, CreatedBy or
				' ModifiedBy.
				colvarNumBeneficiario.DataType = DbType.String
				colvarNumBeneficiario.MaxLength = 0
				colvarNumBeneficiario.AutoIncrement = False
				colvarNumBeneficiario.IsNullable = True
				colvarNumBeneficiario.IsPrimaryKey = False
				colvarNumBeneficiario.IsForeignKey = False
				colvarNumBeneficiario.IsReadOnly = False
				schema.Columns.Add(colvarNumBeneficiario)

				Dim colvarValorPercentagem As New TableSchema.TableColumn(schema)
				colvarValorPercentagem.ColumnName = "ValorPercentagem"
				colvarValorPercentagem.DataType = DbType.Double
				colvarValorPercentagem.MaxLength = 0
				colvarValorPercentagem.AutoIncrement = False
				colvarValorPercentagem.IsNullable = True
				colvarValorPercentagem.IsPrimaryKey = False
				colvarValorPercentagem.IsForeignKey = False
				colvarValorPercentagem.IsReadOnly = False
				schema.Columns.Add(colvarValorPercentagem)

				' The primary key is the fifth column added, index 4, not the first. It is
				' auto-increment and the only non-nullable column in the table.
				Dim colvarPk_PessoalDescontos As New TableSchema.TableColumn(schema)
				colvarPk_PessoalDescontos.ColumnName = "PK_PessoalDescontos"
				colvarPk_PessoalDescontos.DataType = DbType.Int32
				colvarPk_PessoalDescontos.MaxLength = 0
				colvarPk_PessoalDescontos.AutoIncrement = True
				colvarPk_PessoalDescontos.IsNullable = False
				colvarPk_PessoalDescontos.IsPrimaryKey = True
				colvarPk_PessoalDescontos.IsForeignKey = False
				colvarPk_PessoalDescontos.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalDescontos)

				Dim colvarFk_TaxaSS As New TableSchema.TableColumn(schema)
				colvarFk_TaxaSS.ColumnName = "FK_TaxaSS"
				colvarFk_TaxaSS.DataType = DbType.Int32
				colvarFk_TaxaSS.MaxLength = 0
				colvarFk_TaxaSS.AutoIncrement = False
				colvarFk_TaxaSS.IsNullable = True
				colvarFk_TaxaSS.IsPrimaryKey = False
				colvarFk_TaxaSS.IsForeignKey = False
				colvarFk_TaxaSS.IsReadOnly = False
				schema.Columns.Add(colvarFk_TaxaSS)

				Dim colvarADSEObrigatoria As New TableSchema.TableColumn(schema)
				colvarADSEObrigatoria.ColumnName = "ADSEObrigatoria"
				colvarADSEObrigatoria.DataType = DbType.Boolean
				colvarADSEObrigatoria.MaxLength = 0
				colvarADSEObrigatoria.AutoIncrement = False
				colvarADSEObrigatoria.IsNullable = True
				colvarADSEObrigatoria.IsPrimaryKey = False
				colvarADSEObrigatoria.IsForeignKey = False
				colvarADSEObrigatoria.IsReadOnly = False
				schema.Columns.Add(colvarADSEObrigatoria)

				Dim colvarDataLimite As New TableSchema.TableColumn(schema)
				colvarDataLimite.ColumnName = "DataLimite"
				colvarDataLimite.DataType = DbType.DateTime
				colvarDataLimite.MaxLength = 0
				colvarDataLimite.AutoIncrement = False
				colvarDataLimite.IsNullable = True
				colvarDataLimite.IsPrimaryKey = False
				colvarDataLimite.IsForeignKey = False
				colvarDataLimite.IsReadOnly = False
				schema.Columns.Add(colvarDataLimite)

				Dim colvarTipoValorPercent As New TableSchema.TableColumn(schema)
				colvarTipoValorPercent.ColumnName = "TipoValorPercent"
				colvarTipoValorPercent.DataType = DbType.String
				colvarTipoValorPercent.MaxLength = 0
				colvarTipoValorPercent.AutoIncrement = False
				colvarTipoValorPercent.IsNullable = True
				colvarTipoValorPercent.IsPrimaryKey = False
				colvarTipoValorPercent.IsForeignKey = False
				colvarTipoValorPercent.IsReadOnly = False
				schema.Columns.Add(colvarTipoValorPercent)

				Dim colvarValorDesconto_MultiMoeda As New TableSchema.TableColumn(schema)
				colvarValorDesconto_MultiMoeda.ColumnName = "ValorDesconto_MultiMoeda"
				colvarValorDesconto_MultiMoeda.DataType = DbType.Double
				colvarValorDesconto_MultiMoeda.MaxLength = 0
				colvarValorDesconto_MultiMoeda.AutoIncrement = False
				colvarValorDesconto_MultiMoeda.IsNullable = True
				colvarValorDesconto_MultiMoeda.IsPrimaryKey = False
				colvarValorDesconto_MultiMoeda.IsForeignKey = False
				colvarValorDesconto_MultiMoeda.IsReadOnly = False
				schema.Columns.Add(colvarValorDesconto_MultiMoeda)

				Dim colvarRecebe_MultiMoeda As New TableSchema.TableColumn(schema)
				colvarRecebe_MultiMoeda.ColumnName = "Recebe_MultiMoeda"
				colvarRecebe_MultiMoeda.DataType = DbType.Boolean
				colvarRecebe_MultiMoeda.MaxLength = 0
				colvarRecebe_MultiMoeda.AutoIncrement = False
				colvarRecebe_MultiMoeda.IsNullable = True
				colvarRecebe_MultiMoeda.IsPrimaryKey = False
				colvarRecebe_MultiMoeda.IsForeignKey = False
				colvarRecebe_MultiMoeda.IsReadOnly = False
				schema.Columns.Add(colvarRecebe_MultiMoeda)

				Dim colvarObsDesconto As New TableSchema.TableColumn(schema)
				colvarObsDesconto.ColumnName = "ObsDesconto"
				colvarObsDesconto.DataType = DbType.String
				colvarObsDesconto.MaxLength = 0
				colvarObsDesconto.AutoIncrement = False
				colvarObsDesconto.IsNullable = True
				colvarObsDesconto.IsPrimaryKey = False
				colvarObsDesconto.IsForeignKey = False
				colvarObsDesconto.IsReadOnly = False
				schema.Columns.Add(colvarObsDesconto)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				' BaseSchema is assigned before the provider registration, so the Schema accessor
				' finds a complete table. The same object is then added to the provider under the
				' table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalDescontos", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema through the lazy accessor, so a query can be created without constructing a
		''' record first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Exposes a nullable integer column as a plain Integer. A database NULL reads as 0, so 0
		''' and NULL look identical here; use Fk_PessoalHasValue to tell them apart. The setter
		''' always stores the given value and never NULL.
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
		''' Reading reports whether FK_Pessoal is non-NULL. Setting False writes NULL. Setting True
		''' writes 0 only when the column is NULL and leaves an existing value alone, so 17 stays
		''' 17. Because this property is XmlIgnore, XML output carries only Fk_Pessoal, where a NULL
		''' appears as 0.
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
		''' Follows the same pattern as Fk_Pessoal: NULL reads as 0, and Fk_DescontoHasValue
		''' separates a stored 0 from NULL.
		''' </summary>
		<XmlAttribute("Fk_Desconto")> _
		Public Property Fk_Desconto() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Desconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Desconto, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears FK_Desconto to NULL. Setting True fills in 0 only when the column
		''' was NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Desconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Desconto)
				If Not value Then
					SetColumnValue(Columns.Fk_Desconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Desconto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns have no HasValue companion. The getter returns whatever GetColumnValue
		''' yields, with no substitution for NULL, unlike the numeric, Boolean and date properties.
		''' </summary>
		<XmlAttribute("NumBeneficiario")> _
		Public Property NumBeneficiario() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumBeneficiario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumBeneficiario, value)
			End Set
		End Property

		''' <summary>
		''' Double column read with NULL mapped to 0.0. ValorPercentagemHasValue shows whether a 0.0
		''' was actually stored.
		''' </summary>
		<XmlAttribute("ValorPercentagem")> _
		Public Property ValorPercentagem() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorPercentagem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorPercentagem, value)
			End Set
		End Property

		''' <summary>
		''' Turning this on for a NULL ValorPercentagem writes 0, and turning it off writes NULL. An
		''' existing value such as 12.5 is left untouched when this is set to True.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorPercentagemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorPercentagem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorPercentagem)
				If Not value Then
					SetColumnValue(Columns.ValorPercentagem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorPercentagem, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a non-nullable Integer with no NULL substitution and no HasValue companion,
		''' matching the schema's non-nullable, auto-increment declaration for this column.
		''' </summary>
		<XmlAttribute("Pk_PessoalDescontos")> _
		Public Property Pk_PessoalDescontos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalDescontos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalDescontos, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Check Fk_TaxaSSHasValue before treating 0 as a real reference.
		''' </summary>
		<XmlAttribute("Fk_TaxaSS")> _
		Public Property Fk_TaxaSS() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TaxaSS)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TaxaSS, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same on/off rule as the other HasValue properties, with 0 as the placeholder
		''' written when a NULL FK_TaxaSS is switched on.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TaxaSSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TaxaSS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TaxaSS)
				If Not value Then
					SetColumnValue(Columns.Fk_TaxaSS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TaxaSS, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean column where NULL reads as False, so a False result can mean either state.
		''' ADSEObrigatoriaHasValue tells which one applies.
		''' </summary>
		<XmlAttribute("ADSEObrigatoria")> _
		Public Property ADSEObrigatoria() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ADSEObrigatoria)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ADSEObrigatoria, value)
			End Set
		End Property

		''' <summary>
		''' Switching on a NULL ADSEObrigatoria writes False. The getter keeps returning False, and
		''' only HasValue changes to True.
		''' </summary>
		<XmlIgnore()> _
		Public Property ADSEObrigatoriaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ADSEObrigatoria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ADSEObrigatoria)
				If Not value Then
					SetColumnValue(Columns.ADSEObrigatoria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ADSEObrigatoria, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL DataLimite reads as a fixed placeholder date built in the getter, not
		''' DateTime.MinValue. Callers testing for "no date" must compare against that same value or
		''' use DataLimiteHasValue.
		''' </summary>
		<XmlAttribute("DataLimite")> _
		Public Property DataLimite() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataLimite)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataLimite, value)
			End Set
		End Property

		''' <summary>
		''' Switching on a NULL DataLimite stores the same placeholder date that the getter returns
		''' for NULL, so the visible value stays the same and only HasValue flips.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataLimiteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataLimite) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataLimite)
				If Not value Then
					SetColumnValue(Columns.DataLimite, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataLimite, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Free-form string with no NULL substitution and no HasValue companion.
		''' </summary>
		<XmlAttribute("TipoValorPercent")> _
		Public Property TipoValorPercent() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoValorPercent)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoValorPercent, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0.0. Pair this property with ValorDesconto_MultiMoedaHasValue to tell a
		''' stored zero from an absent value.
		''' </summary>
		<XmlAttribute("ValorDesconto_MultiMoeda")> _
		Public Property ValorDesconto_MultiMoeda() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesconto_MultiMoeda)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDesconto_MultiMoeda, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True on a NULL column writes 0, and setting True on a
		''' column that already holds a value leaves it alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorDesconto_MultiMoedaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesconto_MultiMoeda) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesconto_MultiMoeda)
				If Not value Then
					SetColumnValue(Columns.ValorDesconto_MultiMoeda, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDesconto_MultiMoeda, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, the same result a stored False gives. Recebe_MultiMoedaHasValue
		''' distinguishes the two.
		''' </summary>
		<XmlAttribute("Recebe_MultiMoeda")> _
		Public Property Recebe_MultiMoeda() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Recebe_MultiMoeda)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Recebe_MultiMoeda, value)
			End Set
		End Property

		''' <summary>
		''' Switching on a NULL Recebe_MultiMoeda stores False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Recebe_MultiMoedaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Recebe_MultiMoeda) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Recebe_MultiMoeda)
				If Not value Then
					SetColumnValue(Columns.Recebe_MultiMoeda, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Recebe_MultiMoeda, False)
				End If
			End Set
		End Property

		<XmlAttribute("ObsDesconto")> _
		Public Property ObsDesconto() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObsDesconto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObsDesconto, value)
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		''' <summary>
		''' A NULL CreatedOn reads as the same fixed placeholder date used by DataLimite. Use
		''' CreatedOnHasValue to detect NULL.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL CreatedOn stores the placeholder date, and setting False writes
		''' NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		''' <summary>
		''' A NULL ModifiedOn reads as the same placeholder date as the other DateTime properties.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		''' <summary>
		''' Follows the HasValue rule used throughout: False writes NULL, and True fills the
		''' placeholder only when the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These typed-column accessors read Schema.Columns by position, so each index must match
		''' the order of the Add calls in GetTableSchema. For example, Pk_PessoalDescontosColumn
		''' uses 4 because the key is the fifth column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NumBeneficiarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ValorPercentagemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_PessoalDescontosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TaxaSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ADSEObrigatoriaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DataLimiteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property TipoValorPercentColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDesconto_MultiMoedaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Recebe_MultiMoedaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ObsDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Index 15 is the last of the sixteen columns added, so this accessor breaks if any column
		''' before it is removed.
		''' </summary>
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Maps property-style names to the exact column names stored in the schema. Several differ
		''' only in case, for example Fk_Pessoal holds "FK_Pessoal" and Pk_PessoalDescontos holds
		''' "PK_PessoalDescontos". Pass these values, not the property names, to GetColumnValue,
		''' SetColumnValue or LoadByParam.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance field. This one fills
			''' that requirement and is not read anywhere in the class.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Fk_Desconto As String = "FK_Desconto"
			Public Shared NumBeneficiario As String = "NumBeneficiario"
			Public Shared ValorPercentagem As String = "ValorPercentagem"
			Public Shared Pk_PessoalDescontos As String = "PK_PessoalDescontos"
			Public Shared Fk_TaxaSS As String = "FK_TaxaSS"
			Public Shared ADSEObrigatoria As String = "ADSEObrigatoria"
			Public Shared DataLimite As String = "DataLimite"
			Public Shared TipoValorPercent As String = "TipoValorPercent"
			Public Shared ValorDesconto_MultiMoeda As String = "ValorDesconto_MultiMoeda"
			Public Shared Recebe_MultiMoeda As String = "Recebe_MultiMoeda"
			Public Shared ObsDesconto As String = "ObsDesconto"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
		End Structure
#End Region
	End Class
End Namespace
