Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the TabelaDadosGeraisVencimentos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TabelaDadosGeraisVencimento
		Inherits ActiveRecord(Of TabelaDadosGeraisVencimento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record. SetSQLProps builds or reuses the shared schema,
		''' SetDefaults then fills defaults over its 19 columns, and MarkNew is called last so a
		''' later save inserts rather than updates.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True applies defaults through ForceDefaults. False applies none, because this overload
		''' does not go through InitSetDefaults the way the parameterless constructor does.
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
		''' Fetches an existing row by its key, PK_TabelaDadosGeraisVencimento, through LoadByKey.
		''' Defaults are set first, and MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches by any single column through LoadByParam, for example Columns.AnoCivil with a
		''' year such as 2016. Names taken from Columns always match the schema spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before reading or writing a column, since the column
		''' definitions only exist after GetTableSchema has run.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand while BaseSchema is still Nothing. Shared callers such as
		''' CreateQuery and the typed column properties can use it without constructing a record.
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
		''' Defines the 19 columns of TabelaDadosGeraisVencimentos in dbo on the
		''' SubSonicProviderPessoal provider, with a guard on IsSchemaInitialized. Positions follow
		''' the Add order: AnoCivil 0, key 1, FK_Escola 2, SubsidioRefeicao 3, and so on up to
		''' ValorAbonoFalhasIsencaoIRS at 18. The typed column properties at the end of the class
		''' rely on those positions.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("TabelaDadosGeraisVencimentos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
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

				' This is the single non-nullable column and is AutoIncrement, so new rows get
				' their key from the database and the value need not be set before insert.
				Dim colvarPk_TabelaDadosGeraisVencimento As New TableSchema.TableColumn(schema)
				colvarPk_TabelaDadosGeraisVencimento.ColumnName = "PK_TabelaDadosGeraisVencimento"
				colvarPk_TabelaDadosGeraisVencimento.DataType = DbType.Int32
				colvarPk_TabelaDadosGeraisVencimento.MaxLength = 0
				colvarPk_TabelaDadosGeraisVencimento.AutoIncrement = True
				colvarPk_TabelaDadosGeraisVencimento.IsNullable = False
				colvarPk_TabelaDadosGeraisVencimento.IsPrimaryKey = True
				colvarPk_TabelaDadosGeraisVencimento.IsForeignKey = False
				colvarPk_TabelaDadosGeraisVencimento.IsReadOnly = False
				schema.Columns.Add(colvarPk_TabelaDadosGeraisVencimento)

				' Declared with IsForeignKey False, so this schema records no relation for
				' FK_Escola; it behaves as a plain nullable integer in saves and queries.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				' From SubsidioRefeicao onward every column is a nullable Double with the same
				' flags. Only the names differ, and each one has a matching property plus a
				' HasValue companion further down.
				Dim colvarSubsidioRefeicao As New TableSchema.TableColumn(schema)
				colvarSubsidioRefeicao.ColumnName = "SubsidioRefeicao"
				colvarSubsidioRefeicao.DataType = DbType.Double
				colvarSubsidioRefeicao.MaxLength = 0
				colvarSubsidioRefeicao.AutoIncrement = False
				colvarSubsidioRefeicao.IsNullable = True
				colvarSubsidioRefeicao.IsPrimaryKey = False
				colvarSubsidioRefeicao.IsForeignKey = False
				colvarSubsidioRefeicao.IsReadOnly = False
				schema.Columns.Add(colvarSubsidioRefeicao)

				' The three Indice100 columns are added consecutively, so their typed column
				' properties read positions 4, 5 and 6.
				Dim colvarIndice100Docentes As New TableSchema.TableColumn(schema)
				colvarIndice100Docentes.ColumnName = "Indice100Docentes"
				colvarIndice100Docentes.DataType = DbType.Double
				colvarIndice100Docentes.MaxLength = 0
				colvarIndice100Docentes.AutoIncrement = False
				colvarIndice100Docentes.IsNullable = True
				colvarIndice100Docentes.IsPrimaryKey = False
				colvarIndice100Docentes.IsForeignKey = False
				colvarIndice100Docentes.IsReadOnly = False
				schema.Columns.Add(colvarIndice100Docentes)

				Dim colvarIndice100NDocentes As New TableSchema.TableColumn(schema)
				colvarIndice100NDocentes.ColumnName = "Indice100NDocentes"
				colvarIndice100NDocentes.DataType = DbType.Double
				colvarIndice100NDocentes.MaxLength = 0
				colvarIndice100NDocentes.AutoIncrement = False
				colvarIndice100NDocentes.IsNullable = True
				colvarIndice100NDocentes.IsPrimaryKey = False
				colvarIndice100NDocentes.IsForeignKey = False
				colvarIndice100NDocentes.IsReadOnly = False
				schema.Columns.Add(colvarIndice100NDocentes)

				Dim colvarIndice100HorasExtras As New TableSchema.TableColumn(schema)
				colvarIndice100HorasExtras.ColumnName = "Indice100HorasExtras"
				colvarIndice100HorasExtras.DataType = DbType.Double
				colvarIndice100HorasExtras.MaxLength = 0
				colvarIndice100HorasExtras.AutoIncrement = False
				colvarIndice100HorasExtras.IsNullable = True
				colvarIndice100HorasExtras.IsPrimaryKey = False
				colvarIndice100HorasExtras.IsForeignKey = False
				colvarIndice100HorasExtras.IsReadOnly = False
				schema.Columns.Add(colvarIndice100HorasExtras)

				' ValorAbonoFalhas sits at position 7. Its companion ValorAbonoFalhasIsencaoIRS is
				' added much later, at position 18, so the two are not adjacent in Schema.Columns.
				Dim colvarValorAbonoFalhas As New TableSchema.TableColumn(schema)
				colvarValorAbonoFalhas.ColumnName = "ValorAbonoFalhas"
				colvarValorAbonoFalhas.DataType = DbType.Double
				colvarValorAbonoFalhas.MaxLength = 0
				colvarValorAbonoFalhas.AutoIncrement = False
				colvarValorAbonoFalhas.IsNullable = True
				colvarValorAbonoFalhas.IsPrimaryKey = False
				colvarValorAbonoFalhas.IsForeignKey = False
				colvarValorAbonoFalhas.IsReadOnly = False
				schema.Columns.Add(colvarValorAbonoFalhas)

				' The eight Coef_ columns are added in the order D then Nd, with 1 and 2 for
				' Diurno before 1 and 2 for Noct within each. That gives positions 8 to 15, ending
				' with Coef_Nd_2Noct at 15.
				Dim colvarCoef_D_1Diurno As New TableSchema.TableColumn(schema)
				colvarCoef_D_1Diurno.ColumnName = "Coef_D_1Diurno"
				colvarCoef_D_1Diurno.DataType = DbType.Double
				colvarCoef_D_1Diurno.MaxLength = 0
				colvarCoef_D_1Diurno.AutoIncrement = False
				colvarCoef_D_1Diurno.IsNullable = True
				colvarCoef_D_1Diurno.IsPrimaryKey = False
				colvarCoef_D_1Diurno.IsForeignKey = False
				colvarCoef_D_1Diurno.IsReadOnly = False
				schema.Columns.Add(colvarCoef_D_1Diurno)

				Dim colvarCoef_D_2Diurno As New TableSchema.TableColumn(schema)
				colvarCoef_D_2Diurno.ColumnName = "Coef_D_2Diurno"
				colvarCoef_D_2Diurno.DataType = DbType.Double
				colvarCoef_D_2Diurno.MaxLength = 0
				colvarCoef_D_2Diurno.AutoIncrement = False
				colvarCoef_D_2Diurno.IsNullable = True
				colvarCoef_D_2Diurno.IsPrimaryKey = False
				colvarCoef_D_2Diurno.IsForeignKey = False
				colvarCoef_D_2Diurno.IsReadOnly = False
				schema.Columns.Add(colvarCoef_D_2Diurno)

				Dim colvarCoef_D_1Noct As New TableSchema.TableColumn(schema)
				colvarCoef_D_1Noct.ColumnName = "Coef_D_1Noct"
				colvarCoef_D_1Noct.DataType = DbType.Double
				colvarCoef_D_1Noct.MaxLength = 0
				colvarCoef_D_1Noct.AutoIncrement = False
				colvarCoef_D_1Noct.IsNullable = True
				colvarCoef_D_1Noct.IsPrimaryKey = False
				colvarCoef_D_1Noct.IsForeignKey = False
				colvarCoef_D_1Noct.IsReadOnly = False
				schema.Columns.Add(colvarCoef_D_1Noct)

				Dim colvarCoef_D_2Noct As New TableSchema.TableColumn(schema)
				colvarCoef_D_2Noct.ColumnName = "Coef_D_2Noct"
				colvarCoef_D_2Noct.DataType = DbType.Double
				colvarCoef_D_2Noct.MaxLength = 0
				colvarCoef_D_2Noct.AutoIncrement = False
				colvarCoef_D_2Noct.IsNullable = True
				colvarCoef_D_2Noct.IsPrimaryKey = False
				colvarCoef_D_2Noct.IsForeignKey = False
				colvarCoef_D_2Noct.IsReadOnly = False
				schema.Columns.Add(colvarCoef_D_2Noct)

				Dim colvarCoef_Nd_1Diurno As New TableSchema.TableColumn(schema)
				colvarCoef_Nd_1Diurno.ColumnName = "Coef_Nd_1Diurno"
				colvarCoef_Nd_1Diurno.DataType = DbType.Double
				colvarCoef_Nd_1Diurno.MaxLength = 0
				colvarCoef_Nd_1Diurno.AutoIncrement = False
				colvarCoef_Nd_1Diurno.IsNullable = True
				colvarCoef_Nd_1Diurno.IsPrimaryKey = False
				colvarCoef_Nd_1Diurno.IsForeignKey = False
				colvarCoef_Nd_1Diurno.IsReadOnly = False
				schema.Columns.Add(colvarCoef_Nd_1Diurno)

				Dim colvarCoef_Nd_2Diurno As New TableSchema.TableColumn(schema)
				colvarCoef_Nd_2Diurno.ColumnName = "Coef_Nd_2Diurno"
				colvarCoef_Nd_2Diurno.DataType = DbType.Double
				colvarCoef_Nd_2Diurno.MaxLength = 0
				colvarCoef_Nd_2Diurno.AutoIncrement = False
				colvarCoef_Nd_2Diurno.IsNullable = True
				colvarCoef_Nd_2Diurno.IsPrimaryKey = False
				colvarCoef_Nd_2Diurno.IsForeignKey = False
				colvarCoef_Nd_2Diurno.IsReadOnly = False
				schema.Columns.Add(colvarCoef_Nd_2Diurno)

				Dim colvarCoef_Nd_1Noct As New TableSchema.TableColumn(schema)
				colvarCoef_Nd_1Noct.ColumnName = "Coef_Nd_1Noct"
				colvarCoef_Nd_1Noct.DataType = DbType.Double
				colvarCoef_Nd_1Noct.MaxLength = 0
				colvarCoef_Nd_1Noct.AutoIncrement = False
				colvarCoef_Nd_1Noct.IsNullable = True
				colvarCoef_Nd_1Noct.IsPrimaryKey = False
				colvarCoef_Nd_1Noct.IsForeignKey = False
				colvarCoef_Nd_1Noct.IsReadOnly = False
				schema.Columns.Add(colvarCoef_Nd_1Noct)

				Dim colvarCoef_Nd_2Noct As New TableSchema.TableColumn(schema)
				colvarCoef_Nd_2Noct.ColumnName = "Coef_Nd_2Noct"
				colvarCoef_Nd_2Noct.DataType = DbType.Double
				colvarCoef_Nd_2Noct.MaxLength = 0
				colvarCoef_Nd_2Noct.AutoIncrement = False
				colvarCoef_Nd_2Noct.IsNullable = True
				colvarCoef_Nd_2Noct.IsPrimaryKey = False
				colvarCoef_Nd_2Noct.IsForeignKey = False
				colvarCoef_Nd_2Noct.IsReadOnly = False
				schema.Columns.Add(colvarCoef_Nd_2Noct)

				' HorarioDocente follows the coefficient block at position 16, and
				' FamiliasMonoparentais comes after it at 17.
				Dim colvarHorarioDocente As New TableSchema.TableColumn(schema)
				colvarHorarioDocente.ColumnName = "HorarioDocente"
				colvarHorarioDocente.DataType = DbType.Double
				colvarHorarioDocente.MaxLength = 0
				colvarHorarioDocente.AutoIncrement = False
				colvarHorarioDocente.IsNullable = True
				colvarHorarioDocente.IsPrimaryKey = False
				colvarHorarioDocente.IsForeignKey = False
				colvarHorarioDocente.IsReadOnly = False
				schema.Columns.Add(colvarHorarioDocente)

				Dim colvarFamiliasMonoparentais As New TableSchema.TableColumn(schema)
				colvarFamiliasMonoparentais.ColumnName = "FamiliasMonoparentais"
				colvarFamiliasMonoparentais.DataType = DbType.Double
				colvarFamiliasMonoparentais.MaxLength = 0
				colvarFamiliasMonoparentais.AutoIncrement = False
				colvarFamiliasMonoparentais.IsNullable = True
				colvarFamiliasMonoparentais.IsPrimaryKey = False
				colvarFamiliasMonoparentais.IsForeignKey = False
				colvarFamiliasMonoparentais.IsReadOnly = False
				schema.Columns.Add(colvarFamiliasMonoparentais)

				' This is the last column added, so it takes index 18 in
				' ValorAbonoFalhasIsencaoIRSColumn; any new column appended here would take 19.
				Dim colvarValorAbonoFalhasIsencaoIRS As New TableSchema.TableColumn(schema)
				colvarValorAbonoFalhasIsencaoIRS.ColumnName = "ValorAbonoFalhasIsencaoIRS"
				colvarValorAbonoFalhasIsencaoIRS.DataType = DbType.Double
				colvarValorAbonoFalhasIsencaoIRS.MaxLength = 0
				colvarValorAbonoFalhasIsencaoIRS.AutoIncrement = False
				colvarValorAbonoFalhasIsencaoIRS.IsNullable = True
				colvarValorAbonoFalhasIsencaoIRS.IsPrimaryKey = False
				colvarValorAbonoFalhasIsencaoIRS.IsForeignKey = False
				colvarValorAbonoFalhasIsencaoIRS.IsReadOnly = False
				schema.Columns.Add(colvarValorAbonoFalhasIsencaoIRS)

				' Stores the finished schema as BaseSchema, which the Schema property then returns
				' without rebuilding. It also registers the schema with the provider under the
				' same table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("TabelaDadosGeraisVencimentos", schema)
			End If
		End Sub

		''' <summary>
		''' Creates a new Query over this table on every call. Callers add their own conditions, and
		''' going through Schema guarantees the definition is built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A NULL AnoCivil reads as 0. Use AnoCivilHasValue to tell a missing year from a stored 0;
		''' assigning any value makes the column non-null.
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
		''' Writing False stores NULL. Writing True fills a NULL with 0 but leaves a stored 2015
		''' unchanged, so it never overwrites a real year.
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
		''' Read as a plain Integer without a NULL check, which fits the key being the only
		''' non-nullable column.
		''' </summary>
		<XmlAttribute("Pk_TabelaDadosGeraisVencimento")> _
		Public Property Pk_TabelaDadosGeraisVencimento() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TabelaDadosGeraisVencimento)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TabelaDadosGeraisVencimento, value)
			End Set
		End Property

		''' <summary>
		''' With no escola stored, Fk_Escola returns 0, just as for an escola id of 0. Only
		''' Fk_EscolaHasValue distinguishes the two.
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		''' <summary>
		''' Switching this on from NULL writes 0 as a placeholder id, and switching it off clears
		''' the column to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL SubsidioRefeicao reads as 0.0, and a stored 4.5 reads as 4.5. Code that adds this
		''' value to a total cannot tell an absent amount from a zero one without
		''' SubsidioRefeicaoHasValue.
		''' </summary>
		<XmlAttribute("SubsidioRefeicao")> _
		Public Property SubsidioRefeicao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.SubsidioRefeicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.SubsidioRefeicao, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of serialized XML. A NULL amount is therefore written as 0
		''' and becomes a stored 0 once the XML is read back through the setter.
		''' </summary>
		<XmlIgnore()> _
		Public Property SubsidioRefeicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.SubsidioRefeicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.SubsidioRefeicao)
				If Not value Then
					SetColumnValue(Columns.SubsidioRefeicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SubsidioRefeicao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Indice100Docentes follows the nullable Double pattern: NULL reads as 0, and any
		''' assignment stores a real value.
		''' </summary>
		<XmlAttribute("Indice100Docentes")> _
		Public Property Indice100Docentes() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Indice100Docentes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Indice100Docentes, value)
			End Set
		End Property

		''' <summary>
		''' False clears Indice100Docentes to NULL. True only fills a NULL with 0, so a stored 1.2
		''' survives being set to True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Indice100DocentesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Indice100Docentes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Indice100Docentes)
				If Not value Then
					SetColumnValue(Columns.Indice100Docentes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Indice100Docentes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Indice100NDocentes is kept in its own column, separate from Indice100Docentes, with the
		''' same rule that NULL reads as 0.
		''' </summary>
		<XmlAttribute("Indice100NDocentes")> _
		Public Property Indice100NDocentes() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Indice100NDocentes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Indice100NDocentes, value)
			End Set
		End Property

		''' <summary>
		''' Check this before relying on Indice100NDocentes, since a getter result of 0 may come
		''' from NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Indice100NDocentesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Indice100NDocentes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Indice100NDocentes)
				If Not value Then
					SetColumnValue(Columns.Indice100NDocentes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Indice100NDocentes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Indice100HorasExtras returns 0.0 for NULL. A calculation multiplying by it therefore
		''' gives 0 rather than failing when the column is empty.
		''' </summary>
		<XmlAttribute("Indice100HorasExtras")> _
		Public Property Indice100HorasExtras() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Indice100HorasExtras)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Indice100HorasExtras, value)
			End Set
		End Property

		''' <summary>
		''' Assigning True when Indice100HorasExtras is NULL stores 0. Assigning True when it
		''' already holds a value does nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Indice100HorasExtrasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Indice100HorasExtras) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Indice100HorasExtras)
				If Not value Then
					SetColumnValue(Columns.Indice100HorasExtras, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Indice100HorasExtras, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' ValorAbonoFalhas reads 0 for NULL. It is a separate column from
		''' ValorAbonoFalhasIsencaoIRS, and each has its own HasValue flag.
		''' </summary>
		<XmlAttribute("ValorAbonoFalhas")> _
		Public Property ValorAbonoFalhas() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAbonoFalhas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorAbonoFalhas, value)
			End Set
		End Property

		''' <summary>
		''' False clears ValorAbonoFalhas to NULL. True only replaces a NULL, with 0, so an existing
		''' amount is preserved.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorAbonoFalhasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorAbonoFalhas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAbonoFalhas)
				If Not value Then
					SetColumnValue(Columns.ValorAbonoFalhas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorAbonoFalhas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The Coef_ properties each map to one column of the coefficient block. Each reads 0 when
		''' its column is NULL, so Coef_D_1Diurno * 10 evaluates to 0 for an empty row.
		''' </summary>
		<XmlAttribute("Coef_D_1Diurno")> _
		Public Property Coef_D_1Diurno() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_D_1Diurno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef_D_1Diurno, value)
			End Set
		End Property

		''' <summary>
		''' Distinguishes a NULL Coef_D_1Diurno from a stored 0. Setting it to True over NULL writes
		''' 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Coef_D_1DiurnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef_D_1Diurno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_D_1Diurno)
				If Not value Then
					SetColumnValue(Columns.Coef_D_1Diurno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef_D_1Diurno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Coef_D_2Diurno behaves like Coef_D_1Diurno: NULL reads as 0, and any value assigned, 0.0
		''' included, marks the column as set.
		''' </summary>
		<XmlAttribute("Coef_D_2Diurno")> _
		Public Property Coef_D_2Diurno() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_D_2Diurno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef_D_2Diurno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Coef_D_2DiurnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef_D_2Diurno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_D_2Diurno)
				If Not value Then
					SetColumnValue(Columns.Coef_D_2Diurno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef_D_2Diurno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Coef_D_1Noct uses the same NULL-to-0 fallback, so comparing it with Coef_D_1Diurno
		''' through the getters alone cannot reveal which one is missing.
		''' </summary>
		<XmlAttribute("Coef_D_1Noct")> _
		Public Property Coef_D_1Noct() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_D_1Noct)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef_D_1Noct, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Coef_D_1NoctHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef_D_1Noct) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_D_1Noct)
				If Not value Then
					SetColumnValue(Columns.Coef_D_1Noct, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef_D_1Noct, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Coef_D_2Noct, the last of the D group, reads 0 for NULL like the rest.
		''' </summary>
		<XmlAttribute("Coef_D_2Noct")> _
		Public Property Coef_D_2Noct() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_D_2Noct)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef_D_2Noct, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Coef_D_2NoctHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef_D_2Noct) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_D_2Noct)
				If Not value Then
					SetColumnValue(Columns.Coef_D_2Noct, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef_D_2Noct, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The Nd group begins here and mirrors the D group column for column, each with the same
		''' NULL-to-0 reading.
		''' </summary>
		<XmlAttribute("Coef_Nd_1Diurno")> _
		Public Property Coef_Nd_1Diurno() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_Nd_1Diurno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef_Nd_1Diurno, value)
			End Set
		End Property

		''' <summary>
		''' False stores NULL in Coef_Nd_1Diurno. True writes 0 only if the column was NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Coef_Nd_1DiurnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef_Nd_1Diurno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_Nd_1Diurno)
				If Not value Then
					SetColumnValue(Columns.Coef_Nd_1Diurno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef_Nd_1Diurno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Coef_Nd_2Diurno returns 0.0 for NULL and otherwise the stored Double unchanged.
		''' </summary>
		<XmlAttribute("Coef_Nd_2Diurno")> _
		Public Property Coef_Nd_2Diurno() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_Nd_2Diurno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef_Nd_2Diurno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Coef_Nd_2DiurnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef_Nd_2Diurno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_Nd_2Diurno)
				If Not value Then
					SetColumnValue(Columns.Coef_Nd_2Diurno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef_Nd_2Diurno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Coef_Nd_1Noct follows the same rule: any assignment, including 0.0, makes
		''' Coef_Nd_1NoctHasValue True.
		''' </summary>
		<XmlAttribute("Coef_Nd_1Noct")> _
		Public Property Coef_Nd_1Noct() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_Nd_1Noct)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef_Nd_1Noct, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Coef_Nd_1NoctHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef_Nd_1Noct) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_Nd_1Noct)
				If Not value Then
					SetColumnValue(Columns.Coef_Nd_1Noct, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef_Nd_1Noct, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Coef_Nd_2Noct is the last coefficient. NULL reads as 0, and its typed column is position
		''' 15.
		''' </summary>
		<XmlAttribute("Coef_Nd_2Noct")> _
		Public Property Coef_Nd_2Noct() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_Nd_2Noct)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef_Nd_2Noct, value)
			End Set
		End Property

		''' <summary>
		''' Clearing with False stores NULL. Setting True keeps an existing Coef_Nd_2Noct such as
		''' 0.75 and only fills a NULL with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Coef_Nd_2NoctHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef_Nd_2Noct) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef_Nd_2Noct)
				If Not value Then
					SetColumnValue(Columns.Coef_Nd_2Noct, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef_Nd_2Noct, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' HorarioDocente reads 0.0 for NULL. A stored 22 reads back as 22.0, since the column is a
		''' Double.
		''' </summary>
		<XmlAttribute("HorarioDocente")> _
		Public Property HorarioDocente() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorarioDocente)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorarioDocente, value)
			End Set
		End Property

		''' <summary>
		''' Only this flag shows whether HorarioDocente was actually stored. After
		''' HorarioDocenteHasValue = False the getter returns 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorarioDocenteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorarioDocente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorarioDocente)
				If Not value Then
					SetColumnValue(Columns.HorarioDocente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorarioDocente, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' FamiliasMonoparentais is a nullable Double with the same fallback, so a NULL reads as 0.
		''' </summary>
		<XmlAttribute("FamiliasMonoparentais")> _
		Public Property FamiliasMonoparentais() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FamiliasMonoparentais)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FamiliasMonoparentais, value)
			End Set
		End Property

		''' <summary>
		''' Setting True over NULL stores 0 in FamiliasMonoparentais. Setting False clears it
		''' regardless of its current value.
		''' </summary>
		<XmlIgnore()> _
		Public Property FamiliasMonoparentaisHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FamiliasMonoparentais) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FamiliasMonoparentais)
				If Not value Then
					SetColumnValue(Columns.FamiliasMonoparentais, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FamiliasMonoparentais, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' ValorAbonoFalhasIsencaoIRS is the last property and maps to position 18. NULL reads as 0
		''' like the other Doubles.
		''' </summary>
		<XmlAttribute("ValorAbonoFalhasIsencaoIRS")> _
		Public Property ValorAbonoFalhasIsencaoIRS() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAbonoFalhasIsencaoIRS)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorAbonoFalhasIsencaoIRS, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore means a NULL here is serialized as the getter's 0. After deserialization the
		''' column holds 0 and this flag reads True.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorAbonoFalhasIsencaoIRSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorAbonoFalhasIsencaoIRS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAbonoFalhasIsencaoIRS)
				If Not value Then
					SetColumnValue(Columns.ValorAbonoFalhasIsencaoIRS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorAbonoFalhasIsencaoIRS, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property returns a schema column by position, so it stays correct only
		''' while GetTableSchema keeps its Add order. AnoCivil is position 0.
		''' </summary>
		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' The key is at position 1 because it is the second column added, not the first.
		''' </summary>
		Public Shared ReadOnly Property Pk_TabelaDadosGeraisVencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' FK_Escola is at position 2. This differs from the bonus table record, where FK_Escola
		''' sits at 1, so positions cannot be reused across these records.
		''' </summary>
		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property SubsidioRefeicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Indice100DocentesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Indice100NDocentesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Indice100HorasExtrasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ValorAbonoFalhasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Positions 8 to 15 cover the coefficient block in its Add order, starting here with
		''' Coef_D_1Diurno.
		''' </summary>
		Public Shared ReadOnly Property Coef_D_1DiurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Coef_D_2DiurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Coef_D_1NoctColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Coef_D_2NoctColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Coef_Nd_1DiurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Coef_Nd_2DiurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property Coef_Nd_1NoctColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Coef_Nd_2Noct closes the coefficient block at position 15.
		''' </summary>
		Public Shared ReadOnly Property Coef_Nd_2NoctColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property HorarioDocenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property FamiliasMonoparentaisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		''' <summary>
		''' The last valid position is 18. Schema.Columns holds 19 entries, from 0 to 18.
		''' </summary>
		Public Shared ReadOnly Property ValorAbonoFalhasIsencaoIRSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings that every property accessor uses. Each must equal its
		''' ColumnName in GetTableSchema, so "PK_TabelaDadosGeraisVencimento" and "FK_Escola" keep
		''' their uppercase prefixes while the property names use Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member, and every name field
			''' here is Shared, so this field is what allows the structure to compile.
			''' </summary>
			Dim x As Integer
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared Pk_TabelaDadosGeraisVencimento As String = "PK_TabelaDadosGeraisVencimento"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared SubsidioRefeicao As String = "SubsidioRefeicao"
			Public Shared Indice100Docentes As String = "Indice100Docentes"
			Public Shared Indice100NDocentes As String = "Indice100NDocentes"
			Public Shared Indice100HorasExtras As String = "Indice100HorasExtras"
			Public Shared ValorAbonoFalhas As String = "ValorAbonoFalhas"
			Public Shared Coef_D_1Diurno As String = "Coef_D_1Diurno"
			Public Shared Coef_D_2Diurno As String = "Coef_D_2Diurno"
			Public Shared Coef_D_1Noct As String = "Coef_D_1Noct"
			Public Shared Coef_D_2Noct As String = "Coef_D_2Noct"
			Public Shared Coef_Nd_1Diurno As String = "Coef_Nd_1Diurno"
			Public Shared Coef_Nd_2Diurno As String = "Coef_Nd_2Diurno"
			Public Shared Coef_Nd_1Noct As String = "Coef_Nd_1Noct"
			Public Shared Coef_Nd_2Noct As String = "Coef_Nd_2Noct"
			Public Shared HorarioDocente As String = "HorarioDocente"
			Public Shared FamiliasMonoparentais As String = "FamiliasMonoparentais"
			Public Shared ValorAbonoFalhasIsencaoIRS As String = "ValorAbonoFalhasIsencaoIRS"
		End Structure
#End Region
	End Class
End Namespace
