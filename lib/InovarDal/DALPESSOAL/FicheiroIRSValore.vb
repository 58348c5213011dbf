Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheiroIRSValores table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheiroIRSValore
		Inherits ActiveRecord(Of FicheiroIRSValore)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank record for insertion. The schema build must come before SetDefaults, and MarkNew
		''' runs last so the object starts flagged as new rather than as a loaded row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. With True, ForceDefaults runs instead; with False, the
		''' record gets neither step before being marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Called by three of the four constructors; the useDatabaseDefaults constructor is the one
		''' that bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its PK_FicheiroIRSValore value. There is no MarkNew call here,
		''' so the instance is not flagged as new the way blank records are.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Looks a row up by any column. columnName should be one of the Columns strings, for
		''' example Columns.Fk_Pessoal, so that it names a column GetTableSchema registered.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' First step of each constructor. It delegates to GetTableSchema, whose
		''' IsSchemaInitialized guard makes each call after the first return without rebuilding.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds on demand while BaseSchema is still Nothing, so the shared column accessors and
		''' CreateQuery can be used before any record exists.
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
		''' Defines the FicheiroIRSValores table once per type by adding sixteen columns in a fixed
		''' order. The Typed Columns accessors depend on that order, from Fk_FicheiroIRSColumn at
		''' index 0 to Pk_FicheiroIRSValoreColumn at index 15. Moving or inserting an Add call means
		''' renumbering every accessor after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("FicheiroIRSValores", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The column name is spelled "FK_FicheiroIRS" while the property is
				' Fk_FicheiroIRS. Lookups go through Columns.Fk_FicheiroIRS, whose string must
				' stay identical to this ColumnName.
				Dim colvarFk_FicheiroIRS As New TableSchema.TableColumn(schema)
				colvarFk_FicheiroIRS.ColumnName = "FK_FicheiroIRS"
				colvarFk_FicheiroIRS.DataType = DbType.Int32
				colvarFk_FicheiroIRS.MaxLength = 0
				colvarFk_FicheiroIRS.AutoIncrement = False
				colvarFk_FicheiroIRS.IsNullable = True
				colvarFk_FicheiroIRS.IsPrimaryKey = False
				colvarFk_FicheiroIRS.IsForeignKey = False
				colvarFk_FicheiroIRS.IsReadOnly = False
				schema.Columns.Add(colvarFk_FicheiroIRS)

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

				' Declared as Double, and the TipoRendimento property reads and writes Nullable(Of
				' Double). A change of type here has to be mirrored in the property and in its
				' HasValue companion.
				Dim colvarTipoRendimento As New TableSchema.TableColumn(schema)
				colvarTipoRendimento.ColumnName = "TipoRendimento"
				colvarTipoRendimento.DataType = DbType.Double
				colvarTipoRendimento.MaxLength = 0
				colvarTipoRendimento.AutoIncrement = False
				colvarTipoRendimento.IsNullable = True
				colvarTipoRendimento.IsPrimaryKey = False
				colvarTipoRendimento.IsForeignKey = False
				colvarTipoRendimento.IsReadOnly = False
				schema.Columns.Add(colvarTipoRendimento)

				' One of two string columns in this table, along with Nif. String columns get no
				' HasValue property and no substitution with 0.
				Dim colvarNomeBeneficiario As New TableSchema.TableColumn(schema)
				colvarNomeBeneficiario.ColumnName = "NomeBeneficiario"
				colvarNomeBeneficiario.DataType = DbType.String
				colvarNomeBeneficiario.MaxLength = 0
				colvarNomeBeneficiario.AutoIncrement = False
				colvarNomeBeneficiario.IsNullable = True
				colvarNomeBeneficiario.IsPrimaryKey = False
				colvarNomeBeneficiario.IsForeignKey = False
				colvarNomeBeneficiario.IsReadOnly = False
				schema.Columns.Add(colvarNomeBeneficiario)

				Dim colvarValorAnosAnteriores As New TableSchema.TableColumn(schema)
				colvarValorAnosAnteriores.ColumnName = "ValorAnosAnteriores"
				colvarValorAnosAnteriores.DataType = DbType.Double
				colvarValorAnosAnteriores.MaxLength = 0
				colvarValorAnosAnteriores.AutoIncrement = False
				colvarValorAnosAnteriores.IsNullable = True
				colvarValorAnosAnteriores.IsPrimaryKey = False
				colvarValorAnosAnteriores.IsForeignKey = False
				colvarValorAnosAnteriores.IsReadOnly = False
				schema.Columns.Add(colvarValorAnosAnteriores)

				Dim colvarRendimentosAno As New TableSchema.TableColumn(schema)
				colvarRendimentosAno.ColumnName = "RendimentosAno"
				colvarRendimentosAno.DataType = DbType.Double
				colvarRendimentosAno.MaxLength = 0
				colvarRendimentosAno.AutoIncrement = False
				colvarRendimentosAno.IsNullable = True
				colvarRendimentosAno.IsPrimaryKey = False
				colvarRendimentosAno.IsForeignKey = False
				colvarRendimentosAno.IsReadOnly = False
				schema.Columns.Add(colvarRendimentosAno)

				Dim colvarQuotizacaoSindicatos As New TableSchema.TableColumn(schema)
				colvarQuotizacaoSindicatos.ColumnName = "QuotizacaoSindicatos"
				colvarQuotizacaoSindicatos.DataType = DbType.Double
				colvarQuotizacaoSindicatos.MaxLength = 0
				colvarQuotizacaoSindicatos.AutoIncrement = False
				colvarQuotizacaoSindicatos.IsNullable = True
				colvarQuotizacaoSindicatos.IsPrimaryKey = False
				colvarQuotizacaoSindicatos.IsForeignKey = False
				colvarQuotizacaoSindicatos.IsReadOnly = False
				schema.Columns.Add(colvarQuotizacaoSindicatos)

				Dim colvarContribuicoesADSE As New TableSchema.TableColumn(schema)
				colvarContribuicoesADSE.ColumnName = "ContribuicoesADSE"
				colvarContribuicoesADSE.DataType = DbType.Double
				colvarContribuicoesADSE.MaxLength = 0
				colvarContribuicoesADSE.AutoIncrement = False
				colvarContribuicoesADSE.IsNullable = True
				colvarContribuicoesADSE.IsPrimaryKey = False
				colvarContribuicoesADSE.IsForeignKey = False
				colvarContribuicoesADSE.IsReadOnly = False
				schema.Columns.Add(colvarContribuicoesADSE)

				Dim colvarContribuicoesCGA As New TableSchema.TableColumn(schema)
				colvarContribuicoesCGA.ColumnName = "ContribuicoesCGA"
				colvarContribuicoesCGA.DataType = DbType.Double
				colvarContribuicoesCGA.MaxLength = 0
				colvarContribuicoesCGA.AutoIncrement = False
				colvarContribuicoesCGA.IsNullable = True
				colvarContribuicoesCGA.IsPrimaryKey = False
				colvarContribuicoesCGA.IsForeignKey = False
				colvarContribuicoesCGA.IsReadOnly = False
				schema.Columns.Add(colvarContribuicoesCGA)

				Dim colvarContribuicoesSS As New TableSchema.TableColumn(schema)
				colvarContribuicoesSS.ColumnName = "ContribuicoesSS"
				colvarContribuicoesSS.DataType = DbType.Double
				colvarContribuicoesSS.MaxLength = 0
				colvarContribuicoesSS.AutoIncrement = False
				colvarContribuicoesSS.IsNullable = True
				colvarContribuicoesSS.IsPrimaryKey = False
				colvarContribuicoesSS.IsForeignKey = False
				colvarContribuicoesSS.IsReadOnly = False
				schema.Columns.Add(colvarContribuicoesSS)

				Dim colvarRetencaoAno As New TableSchema.TableColumn(schema)
				colvarRetencaoAno.ColumnName = "RetencaoAno"
				colvarRetencaoAno.DataType = DbType.Double
				colvarRetencaoAno.MaxLength = 0
				colvarRetencaoAno.AutoIncrement = False
				colvarRetencaoAno.IsNullable = True
				colvarRetencaoAno.IsPrimaryKey = False
				colvarRetencaoAno.IsForeignKey = False
				colvarRetencaoAno.IsReadOnly = False
				schema.Columns.Add(colvarRetencaoAno)

				Dim colvarDescontoIRSSupl As New TableSchema.TableColumn(schema)
				colvarDescontoIRSSupl.ColumnName = "DescontoIRSSupl"
				colvarDescontoIRSSupl.DataType = DbType.Double
				colvarDescontoIRSSupl.MaxLength = 0
				colvarDescontoIRSSupl.AutoIncrement = False
				colvarDescontoIRSSupl.IsNullable = True
				colvarDescontoIRSSupl.IsPrimaryKey = False
				colvarDescontoIRSSupl.IsForeignKey = False
				colvarDescontoIRSSupl.IsReadOnly = False
				schema.Columns.Add(colvarDescontoIRSSupl)

				' Nif sits between DescontoIRSSupl and TributavelIRSSupl, which gives it index 12
				' in NifColumn, unlike its index 5 in the FicheiroIRS schema.
				Dim colvarNif As New TableSchema.TableColumn(schema)
				colvarNif.ColumnName = "Nif"
				colvarNif.DataType = DbType.String
				colvarNif.MaxLength = 0
				colvarNif.AutoIncrement = False
				colvarNif.IsNullable = True
				colvarNif.IsPrimaryKey = False
				colvarNif.IsForeignKey = False
				colvarNif.IsReadOnly = False
				schema.Columns.Add(colvarNif)

				Dim colvarTributavelIRSSupl As New TableSchema.TableColumn(schema)
				colvarTributavelIRSSupl.ColumnName = "TributavelIRSSupl"
				colvarTributavelIRSSupl.DataType = DbType.Double
				colvarTributavelIRSSupl.MaxLength = 0
				colvarTributavelIRSSupl.AutoIncrement = False
				colvarTributavelIRSSupl.IsNullable = True
				colvarTributavelIRSSupl.IsPrimaryKey = False
				colvarTributavelIRSSupl.IsForeignKey = False
				colvarTributavelIRSSupl.IsReadOnly = False
				schema.Columns.Add(colvarTributavelIRSSupl)

				Dim colvarContribuicoesFacultativas As New TableSchema.TableColumn(schema)
				colvarContribuicoesFacultativas.ColumnName = "ContribuicoesFacultativas"
				colvarContribuicoesFacultativas.DataType = DbType.Double
				colvarContribuicoesFacultativas.MaxLength = 0
				colvarContribuicoesFacultativas.AutoIncrement = False
				colvarContribuicoesFacultativas.IsNullable = True
				colvarContribuicoesFacultativas.IsPrimaryKey = False
				colvarContribuicoesFacultativas.IsForeignKey = False
				colvarContribuicoesFacultativas.IsReadOnly = False
				schema.Columns.Add(colvarContribuicoesFacultativas)

				' The primary key is the last column added. It is the only one here that is
				' non-nullable and auto-increment, so Pk_FicheiroIRSValoreColumn reads index 15.
				Dim colvarPk_FicheiroIRSValore As New TableSchema.TableColumn(schema)
				colvarPk_FicheiroIRSValore.ColumnName = "PK_FicheiroIRSValore"
				colvarPk_FicheiroIRSValore.DataType = DbType.Int32
				colvarPk_FicheiroIRSValore.MaxLength = 0
				colvarPk_FicheiroIRSValore.AutoIncrement = True
				colvarPk_FicheiroIRSValore.IsNullable = False
				colvarPk_FicheiroIRSValore.IsPrimaryKey = True
				colvarPk_FicheiroIRSValore.IsForeignKey = False
				colvarPk_FicheiroIRSValore.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheiroIRSValore)

				' From this assignment on, the Schema property returns the built table instead of
				' calling SetSQLProps again.
				BaseSchema = schema
				' The registration key is the table name "FicheiroIRSValores", not the class name
				' FicheiroIRSValore.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("FicheiroIRSValores", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema rather than BaseSchema, so a query can be created even when no instance has
		''' built the schema yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The getter maps a null column to 0. For example, a row whose FK_FicheiroIRS is NULL
		''' reads as 0, while one holding 42 reads as 42. Check Fk_FicheiroIRSHasValue when 0 could
		''' be a real value.
		''' </summary>
		<XmlAttribute("Fk_FicheiroIRS")> _
		Public Property Fk_FicheiroIRS() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroIRS)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FicheiroIRS, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to Nothing. True writes 0 only if the column is currently null;
		''' if it already holds 42, the set leaves 42 in place, so setting True never overwrites
		''' existing data.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FicheiroIRSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroIRS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroIRS)
				If Not value Then
					SetColumnValue(Columns.Fk_FicheiroIRS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FicheiroIRS, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as Fk_FicheiroIRS. The setter takes an Integer, so this property
		''' cannot write null; set Fk_PessoalHasValue to False for that.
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
		''' Reports whether FK_Pessoal is non-null, whatever its value. A stored 0 gives True and a
		''' NULL gives False, even though both read as 0 through Fk_Pessoal.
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
		''' Returns 0 when TipoRendimento is null. A stored 3.0 comes back as 3.0, since the column
		''' and the property share the Double type.
		''' </summary>
		<XmlAttribute("TipoRendimento")> _
		Public Property TipoRendimento() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TipoRendimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TipoRendimento, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null TipoRendimento stores 0. After that, TipoRendimento reads 0 and
		''' this getter reports True.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoRendimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TipoRendimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TipoRendimento)
				If Not value Then
					SetColumnValue(Columns.TipoRendimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoRendimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Plain pass-through for a string column with no substitution on null, so callers handle
		''' whatever GetColumnValue(Of String) returns.
		''' </summary>
		<XmlAttribute("NomeBeneficiario")> _
		Public Property NomeBeneficiario() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeBeneficiario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeBeneficiario, value)
			End Set
		End Property

		''' <summary>
		''' A null ValorAnosAnteriores reads as 0, and a stored 1250.75 reads as 1250.75. Summing
		''' this property over rows therefore counts missing amounts as zero.
		''' </summary>
		<XmlAttribute("ValorAnosAnteriores")> _
		Public Property ValorAnosAnteriores() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAnosAnteriores)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorAnosAnteriores, value)
			End Set
		End Property

		''' <summary>
		''' Pair with ValorAnosAnteriores when 0 must be told apart from a missing value. Setting
		''' False writes Nothing; setting True on a non-null value changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorAnosAnterioresHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorAnosAnteriores) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAnosAnteriores)
				If Not value Then
					SetColumnValue(Columns.ValorAnosAnteriores, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorAnosAnteriores, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Writing any Double, including 0, makes the column non-null, so RendimentosAnoHasValue
		''' reads True afterward.
		''' </summary>
		<XmlAttribute("RendimentosAno")> _
		Public Property RendimentosAno() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RendimentosAno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.RendimentosAno, value)
			End Set
		End Property

		''' <summary>
		''' True with a null column stores 0, and True with 980.4 keeps 980.4. False clears the
		''' column whatever it held.
		''' </summary>
		<XmlIgnore()> _
		Public Property RendimentosAnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.RendimentosAno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RendimentosAno)
				If Not value Then
					SetColumnValue(Columns.RendimentosAno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RendimentosAno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, and any other value is returned unchanged.
		''' </summary>
		<XmlAttribute("QuotizacaoSindicatos")> _
		Public Property QuotizacaoSindicatos() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.QuotizacaoSindicatos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.QuotizacaoSindicatos, value)
			End Set
		End Property

		''' <summary>
		''' Reads the raw nullable value, so it reports False only when QuotizacaoSindicatos is
		''' actually null, not when it is 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property QuotizacaoSindicatosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.QuotizacaoSindicatos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.QuotizacaoSindicatos)
				If Not value Then
					SetColumnValue(Columns.QuotizacaoSindicatos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.QuotizacaoSindicatos, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A caller cannot tell from this getter alone whether ContribuicoesADSE was recorded,
		''' because null also comes back as 0.
		''' </summary>
		<XmlAttribute("ContribuicoesADSE")> _
		Public Property ContribuicoesADSE() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ContribuicoesADSE)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ContribuicoesADSE, value)
			End Set
		End Property

		''' <summary>
		''' Setting False is the way to return ContribuicoesADSE to null, since the typed property
		''' setter only accepts a Double.
		''' </summary>
		<XmlIgnore()> _
		Public Property ContribuicoesADSEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ContribuicoesADSE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ContribuicoesADSE)
				If Not value Then
					SetColumnValue(Columns.ContribuicoesADSE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ContribuicoesADSE, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Assigning 0 through this setter stores 0, not null, so ContribuicoesCGAHasValue then
		''' reports True.
		''' </summary>
		<XmlAttribute("ContribuicoesCGA")> _
		Public Property ContribuicoesCGA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ContribuicoesCGA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ContribuicoesCGA, value)
			End Set
		End Property

		''' <summary>
		''' Reads the current value before acting. True on a column already at 15.2 does nothing,
		''' while True on a null column stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property ContribuicoesCGAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ContribuicoesCGA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ContribuicoesCGA)
				If Not value Then
					SetColumnValue(Columns.ContribuicoesCGA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ContribuicoesCGA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The value is stored as given, with no rounding or checks in this class. A null reads
		''' back as 0.
		''' </summary>
		<XmlAttribute("ContribuicoesSS")> _
		Public Property ContribuicoesSS() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ContribuicoesSS)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ContribuicoesSS, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column. True fills a null with 0, and True on a present value leaves it
		''' alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property ContribuicoesSSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ContribuicoesSS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ContribuicoesSS)
				If Not value Then
					SetColumnValue(Columns.ContribuicoesSS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ContribuicoesSS, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Substitutes 0 only when RetencaoAno is null; every stored value, negative ones included,
		''' is returned unchanged.
		''' </summary>
		<XmlAttribute("RetencaoAno")> _
		Public Property RetencaoAno() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RetencaoAno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.RetencaoAno, value)
			End Set
		End Property

		''' <summary>
		''' The fill with 0 depends on the column's state at the moment of the set, because the
		''' value is read first and compared afterward.
		''' </summary>
		<XmlIgnore()> _
		Public Property RetencaoAnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.RetencaoAno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RetencaoAno)
				If Not value Then
					SetColumnValue(Columns.RetencaoAno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RetencaoAno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns the stored Double, or 0 for null. For example, NULL gives 0 and 12.5 gives 12.5.
		''' </summary>
		<XmlAttribute("DescontoIRSSupl")> _
		Public Property DescontoIRSSupl() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoIRSSupl)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontoIRSSupl, value)
			End Set
		End Property

		''' <summary>
		''' Distinguishes a recorded discount of 0 from no recorded discount at all.
		''' </summary>
		<XmlIgnore()> _
		Public Property DescontoIRSSuplHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontoIRSSupl) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoIRSSupl)
				If Not value Then
					SetColumnValue(Columns.DescontoIRSSupl, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoIRSSupl, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Unlike the Double amounts around it, Nif has no null fallback. Its value reaches the
		''' "Nif" column through Columns.Nif.
		''' </summary>
		<XmlAttribute("Nif")> _
		Public Property Nif() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nif)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nif, value)
			End Set
		End Property

		''' <summary>
		''' Reads 0 when null. This column sits at index 13, right after Nif.
		''' </summary>
		<XmlAttribute("TributavelIRSSupl")> _
		Public Property TributavelIRSSupl() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelIRSSupl)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TributavelIRSSupl, value)
			End Set
		End Property

		''' <summary>
		''' After setting False, TributavelIRSSupl reads 0 while this getter gives False.
		''' </summary>
		<XmlIgnore()> _
		Public Property TributavelIRSSuplHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TributavelIRSSupl) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelIRSSupl)
				If Not value Then
					SetColumnValue(Columns.TributavelIRSSupl, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TributavelIRSSupl, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Last nullable Double before the key; null reads as 0.
		''' </summary>
		<XmlAttribute("ContribuicoesFacultativas")> _
		Public Property ContribuicoesFacultativas() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ContribuicoesFacultativas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ContribuicoesFacultativas, value)
			End Set
		End Property

		''' <summary>
		''' True fills a null with 0, and False writes Nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property ContribuicoesFacultativasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ContribuicoesFacultativas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ContribuicoesFacultativas)
				If Not value Then
					SetColumnValue(Columns.ContribuicoesFacultativas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ContribuicoesFacultativas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The key is read as a plain Integer without a null fallback, unlike every other numeric
		''' column in this class. The schema marks it auto-increment.
		''' </summary>
		<XmlAttribute("Pk_FicheiroIRSValore")> _
		Public Property Pk_FicheiroIRSValore() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheiroIRSValore)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheiroIRSValore, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup: Schema.Columns(0) is whichever column was added first in
		''' GetTableSchema, currently FK_FicheiroIRS. Going through Schema triggers the build when
		''' needed.
		''' </summary>
		Public Shared ReadOnly Property Fk_FicheiroIRSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 matches TipoRendimento being the third Add call.
		''' </summary>
		Public Shared ReadOnly Property TipoRendimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NomeBeneficiarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ValorAnosAnterioresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property RendimentosAnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property QuotizacaoSindicatosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ContribuicoesADSEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ContribuicoesCGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ContribuicoesSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property RetencaoAnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoIRSSuplColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12 is tied to Nif being the thirteenth Add call.
		''' </summary>
		Public Shared ReadOnly Property NifColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property TributavelIRSSuplColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property ContribuicoesFacultativasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Index 15 is the primary key because it is added last. Appending a column after it leaves
		''' this index unchanged, but inserting one before it shifts the key to 16.
		''' </summary>
		Public Shared ReadOnly Property Pk_FicheiroIRSValoreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings shared by the property getters and setters. Each must match a
		''' ColumnName in GetTableSchema exactly, for example "PK_FicheiroIRSValore" with an
		''' upper-case PK.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_FicheiroIRS As String = "FK_FicheiroIRS"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared TipoRendimento As String = "TipoRendimento"
			Public Shared NomeBeneficiario As String = "NomeBeneficiario"
			Public Shared ValorAnosAnteriores As String = "ValorAnosAnteriores"
			Public Shared RendimentosAno As String = "RendimentosAno"
			Public Shared QuotizacaoSindicatos As String = "QuotizacaoSindicatos"
			Public Shared ContribuicoesADSE As String = "ContribuicoesADSE"
			Public Shared ContribuicoesCGA As String = "ContribuicoesCGA"
			Public Shared ContribuicoesSS As String = "ContribuicoesSS"
			Public Shared RetencaoAno As String = "RetencaoAno"
			Public Shared DescontoIRSSupl As String = "DescontoIRSSupl"
			Public Shared Nif As String = "Nif"
			Public Shared TributavelIRSSupl As String = "TributavelIRSSupl"
			Public Shared ContribuicoesFacultativas As String = "ContribuicoesFacultativas"
			Public Shared Pk_FicheiroIRSValore As String = "PK_FicheiroIRSValore"
		End Structure
#End Region
	End Class
End Namespace
