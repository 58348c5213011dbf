Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Configuracao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Configuracao
		Inherits ActiveRecord(Of Configuracao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Constructor for a brand-new row. It builds the schema, applies the code-side defaults,
		''' then flags the record as new so a later save inserts it. SetSQLProps comes first so the
		''' shared table definition exists before anything on the instance touches its columns.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Alternative new-row constructor. With True, ForceDefaults runs in place of SetDefaults.
		''' With False, this constructor runs no defaults step at all. Either way the record ends
		''' flagged new through MarkNew, exactly like the parameterless form.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Thin wrapper so the parameterless, key and column/value constructors share one call to
		''' SetDefaults. Changing how defaults are applied on those three paths means changing only
		''' this method. The Boolean constructor never goes through it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key, PK_Configuracao. Defaults are applied first
		''' and then replaced by whatever LoadByKey reads. MarkNew is not called here, so whether
		''' the record counts as new or loaded is left to the base class load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. columnName should be a database name as held in the
		''' Columns structure, for example Columns.Fk_Escola, which holds "FK_Escola", because those
		''' are the names registered in the schema. The steps run in the same order as the key
		''' constructor: schema, defaults, then load.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point that every constructor and the Schema property go through. It only
		''' delegates to GetTableSchema, whose guard turns every call after the first into a cheap
		''' check.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor for the shared table definition. When BaseSchema is still unset, it builds
		''' it, so static callers such as CreateQuery and the typed column properties work before
		''' any Configuracao instance has been constructed.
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
		''' Builds the D_Configuracao definition only while IsSchemaInitialized is false, so later
		''' calls do no work. The order of the Columns.Add calls below is a contract, because the
		''' typed column properties read Schema.Columns by position, 0 to 23. Inserting or
		''' reordering a column would silently shift those positions. Only the primary key is
		''' auto-increment and non-nullable; the other 23 columns are nullable, which is why every
		''' value-type property below has a HasValue companion.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Binds the table to the provider named "SubSonicProviderEnsinoBasico". The same
				' name is used again when the schema is registered at the end, and both uses must
				' name the same configured SubSonic provider.
				Dim schema As New TableSchema.Table("D_Configuracao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0, added first. It is the only column marked AutoIncrement, IsPrimaryKey
				' and non-nullable, so the schema describes its value as generated by the database
				' rather than supplied by the caller.
				Dim colvarPk_Configuracao As New TableSchema.TableColumn(schema)
				colvarPk_Configuracao.ColumnName = "PK_Configuracao"
				colvarPk_Configuracao.DataType = DbType.Int32
				colvarPk_Configuracao.MaxLength = 0
				colvarPk_Configuracao.AutoIncrement = True
				colvarPk_Configuracao.IsNullable = False
				colvarPk_Configuracao.IsPrimaryKey = True
				colvarPk_Configuracao.IsForeignKey = False
				colvarPk_Configuracao.IsReadOnly = False
				schema.Columns.Add(colvarPk_Configuracao)

				' Index 1. FK_Escola is declared as a plain nullable Int32 with IsForeignKey
				' False, so the schema carries no relationship metadata for it, whatever the name
				' suggests.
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

				' Index 2. This and every other String column here use MaxLength 0, so the schema
				' records no length figure for any of them.
				Dim colvarSige3WebServiceURL As New TableSchema.TableColumn(schema)
				colvarSige3WebServiceURL.ColumnName = "Sige3WebServiceURL"
				colvarSige3WebServiceURL.DataType = DbType.String
				colvarSige3WebServiceURL.MaxLength = 0
				colvarSige3WebServiceURL.AutoIncrement = False
				colvarSige3WebServiceURL.IsNullable = True
				colvarSige3WebServiceURL.IsPrimaryKey = False
				colvarSige3WebServiceURL.IsForeignKey = False
				colvarSige3WebServiceURL.IsReadOnly = False
				schema.Columns.Add(colvarSige3WebServiceURL)

				' Index 3. This is a nullable Boolean, so at the schema level a database NULL
				' stays distinct from False; only the matching HasValue property below can tell
				' the two apart.
				Dim colvarUsaSumarios As New TableSchema.TableColumn(schema)
				colvarUsaSumarios.ColumnName = "UsaSumarios"
				colvarUsaSumarios.DataType = DbType.Boolean
				colvarUsaSumarios.MaxLength = 0
				colvarUsaSumarios.AutoIncrement = False
				colvarUsaSumarios.IsNullable = True
				colvarUsaSumarios.IsPrimaryKey = False
				colvarUsaSumarios.IsForeignKey = False
				colvarUsaSumarios.IsReadOnly = False
				schema.Columns.Add(colvarUsaSumarios)

				Dim colvarURLSige As New TableSchema.TableColumn(schema)
				colvarURLSige.ColumnName = "URLSige"
				colvarURLSige.DataType = DbType.String
				colvarURLSige.MaxLength = 0
				colvarURLSige.AutoIncrement = False
				colvarURLSige.IsNullable = True
				colvarURLSige.IsPrimaryKey = False
				colvarURLSige.IsForeignKey = False
				colvarURLSige.IsReadOnly = False
				schema.Columns.Add(colvarURLSige)

				' Indices 5 and 6 hold the day and minute limits as nullable Int32 values. A NULL
				' in either one reads back as 0 through its typed property.
				Dim colvarNumeroMaximoDiasParaFazerSumarioNaoLetivo As New TableSchema.TableColumn(schema)
				colvarNumeroMaximoDiasParaFazerSumarioNaoLetivo.ColumnName = "NumeroMaximoDiasParaFazerSumarioNaoLetivo"
				colvarNumeroMaximoDiasParaFazerSumarioNaoLetivo.DataType = DbType.Int32
				colvarNumeroMaximoDiasParaFazerSumarioNaoLetivo.MaxLength = 0
				colvarNumeroMaximoDiasParaFazerSumarioNaoLetivo.AutoIncrement = False
				colvarNumeroMaximoDiasParaFazerSumarioNaoLetivo.IsNullable = True
				colvarNumeroMaximoDiasParaFazerSumarioNaoLetivo.IsPrimaryKey = False
				colvarNumeroMaximoDiasParaFazerSumarioNaoLetivo.IsForeignKey = False
				colvarNumeroMaximoDiasParaFazerSumarioNaoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarNumeroMaximoDiasParaFazerSumarioNaoLetivo)

				Dim colvarNumeroMaximoMinutosParaFazerSumarioNaoLetivo As New TableSchema.TableColumn(schema)
				colvarNumeroMaximoMinutosParaFazerSumarioNaoLetivo.ColumnName = "NumeroMaximoMinutosParaFazerSumarioNaoLetivo"
				colvarNumeroMaximoMinutosParaFazerSumarioNaoLetivo.DataType = DbType.Int32
				colvarNumeroMaximoMinutosParaFazerSumarioNaoLetivo.MaxLength = 0
				colvarNumeroMaximoMinutosParaFazerSumarioNaoLetivo.AutoIncrement = False
				colvarNumeroMaximoMinutosParaFazerSumarioNaoLetivo.IsNullable = True
				colvarNumeroMaximoMinutosParaFazerSumarioNaoLetivo.IsPrimaryKey = False
				colvarNumeroMaximoMinutosParaFazerSumarioNaoLetivo.IsForeignKey = False
				colvarNumeroMaximoMinutosParaFazerSumarioNaoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarNumeroMaximoMinutosParaFazerSumarioNaoLetivo)

				' Index 7 is stored as Int32, not Boolean, so callers handle it as a number even
				' though it sits among flag-like settings.
				Dim colvarVeSeAlunoJaTemSumario As New TableSchema.TableColumn(schema)
				colvarVeSeAlunoJaTemSumario.ColumnName = "VeSeAlunoJaTemSumario"
				colvarVeSeAlunoJaTemSumario.DataType = DbType.Int32
				colvarVeSeAlunoJaTemSumario.MaxLength = 0
				colvarVeSeAlunoJaTemSumario.AutoIncrement = False
				colvarVeSeAlunoJaTemSumario.IsNullable = True
				colvarVeSeAlunoJaTemSumario.IsPrimaryKey = False
				colvarVeSeAlunoJaTemSumario.IsForeignKey = False
				colvarVeSeAlunoJaTemSumario.IsReadOnly = False
				schema.Columns.Add(colvarVeSeAlunoJaTemSumario)

				' Index 8. The database name is upper-case "SMTP", while the property and the
				' Columns field are spelled Smtp. Queries and LoadByParam must use the Columns
				' value.
				Dim colvarSmtp As New TableSchema.TableColumn(schema)
				colvarSmtp.ColumnName = "SMTP"
				colvarSmtp.DataType = DbType.String
				colvarSmtp.MaxLength = 0
				colvarSmtp.AutoIncrement = False
				colvarSmtp.IsNullable = True
				colvarSmtp.IsPrimaryKey = False
				colvarSmtp.IsForeignKey = False
				colvarSmtp.IsReadOnly = False
				schema.Columns.Add(colvarSmtp)

				Dim colvarLoginSMTP As New TableSchema.TableColumn(schema)
				colvarLoginSMTP.ColumnName = "LoginSMTP"
				colvarLoginSMTP.DataType = DbType.String
				colvarLoginSMTP.MaxLength = 0
				colvarLoginSMTP.AutoIncrement = False
				colvarLoginSMTP.IsNullable = True
				colvarLoginSMTP.IsPrimaryKey = False
				colvarLoginSMTP.IsForeignKey = False
				colvarLoginSMTP.IsReadOnly = False
				schema.Columns.Add(colvarLoginSMTP)

				Dim colvarPasswSMTP As New TableSchema.TableColumn(schema)
				colvarPasswSMTP.ColumnName = "PasswSMTP"
				colvarPasswSMTP.DataType = DbType.String
				colvarPasswSMTP.MaxLength = 0
				colvarPasswSMTP.AutoIncrement = False
				colvarPasswSMTP.IsNullable = True
				colvarPasswSMTP.IsPrimaryKey = False
				colvarPasswSMTP.IsForeignKey = False
				colvarPasswSMTP.IsReadOnly = False
				schema.Columns.Add(colvarPasswSMTP)

				Dim colvarEmailRemetente As New TableSchema.TableColumn(schema)
				colvarEmailRemetente.ColumnName = "EmailRemetente"
				colvarEmailRemetente.DataType = DbType.String
				colvarEmailRemetente.MaxLength = 0
				colvarEmailRemetente.AutoIncrement = False
				colvarEmailRemetente.IsNullable = True
				colvarEmailRemetente.IsPrimaryKey = False
				colvarEmailRemetente.IsForeignKey = False
				colvarEmailRemetente.IsReadOnly = False
				schema.Columns.Add(colvarEmailRemetente)

				' Index 12. The port is held as a String column, so any conversion to a number
				' happens outside this class.
				Dim colvarPortaSMTP As New TableSchema.TableColumn(schema)
				colvarPortaSMTP.ColumnName = "PortaSMTP"
				colvarPortaSMTP.DataType = DbType.String
				colvarPortaSMTP.MaxLength = 0
				colvarPortaSMTP.AutoIncrement = False
				colvarPortaSMTP.IsNullable = True
				colvarPortaSMTP.IsPrimaryKey = False
				colvarPortaSMTP.IsForeignKey = False
				colvarPortaSMTP.IsReadOnly = False
				schema.Columns.Add(colvarPortaSMTP)

				' Index 13 is a nullable Boolean, following the same NULL-versus-False rule as the
				' other Boolean columns.
				Dim colvarSMTPEnableSSL As New TableSchema.TableColumn(schema)
				colvarSMTPEnableSSL.ColumnName = "SMTPEnableSSL"
				colvarSMTPEnableSSL.DataType = DbType.Boolean
				colvarSMTPEnableSSL.MaxLength = 0
				colvarSMTPEnableSSL.AutoIncrement = False
				colvarSMTPEnableSSL.IsNullable = True
				colvarSMTPEnableSSL.IsPrimaryKey = False
				colvarSMTPEnableSSL.IsForeignKey = False
				colvarSMTPEnableSSL.IsReadOnly = False
				schema.Columns.Add(colvarSMTPEnableSSL)

				Dim colvarTotalAulasFaltasPorPeriodo As New TableSchema.TableColumn(schema)
				colvarTotalAulasFaltasPorPeriodo.ColumnName = "TotalAulasFaltasPorPeriodo"
				colvarTotalAulasFaltasPorPeriodo.DataType = DbType.Int32
				colvarTotalAulasFaltasPorPeriodo.MaxLength = 0
				colvarTotalAulasFaltasPorPeriodo.AutoIncrement = False
				colvarTotalAulasFaltasPorPeriodo.IsNullable = True
				colvarTotalAulasFaltasPorPeriodo.IsPrimaryKey = False
				colvarTotalAulasFaltasPorPeriodo.IsForeignKey = False
				colvarTotalAulasFaltasPorPeriodo.IsReadOnly = False
				schema.Columns.Add(colvarTotalAulasFaltasPorPeriodo)

				' Index 15 is a Boolean despite its name, so it is read through the False-on-NULL
				' getter rather than as a number.
				Dim colvarNumeroNaPautaProcesso As New TableSchema.TableColumn(schema)
				colvarNumeroNaPautaProcesso.ColumnName = "NumeroNaPautaProcesso"
				colvarNumeroNaPautaProcesso.DataType = DbType.Boolean
				colvarNumeroNaPautaProcesso.MaxLength = 0
				colvarNumeroNaPautaProcesso.AutoIncrement = False
				colvarNumeroNaPautaProcesso.IsNullable = True
				colvarNumeroNaPautaProcesso.IsPrimaryKey = False
				colvarNumeroNaPautaProcesso.IsForeignKey = False
				colvarNumeroNaPautaProcesso.IsReadOnly = False
				schema.Columns.Add(colvarNumeroNaPautaProcesso)

				Dim colvarOrdenarPautasAlfabeticamente As New TableSchema.TableColumn(schema)
				colvarOrdenarPautasAlfabeticamente.ColumnName = "OrdenarPautasAlfabeticamente"
				colvarOrdenarPautasAlfabeticamente.DataType = DbType.Boolean
				colvarOrdenarPautasAlfabeticamente.MaxLength = 0
				colvarOrdenarPautasAlfabeticamente.AutoIncrement = False
				colvarOrdenarPautasAlfabeticamente.IsNullable = True
				colvarOrdenarPautasAlfabeticamente.IsPrimaryKey = False
				colvarOrdenarPautasAlfabeticamente.IsForeignKey = False
				colvarOrdenarPautasAlfabeticamente.IsReadOnly = False
				schema.Columns.Add(colvarOrdenarPautasAlfabeticamente)

				' Index 17 is a String column rather than a Boolean. The same holds for
				' CalcularCIFRM at 19 and PDAsPriCicloPorDisciplina at 20, so their contents are
				' interpreted by callers.
				Dim colvarVerificaRF As New TableSchema.TableColumn(schema)
				colvarVerificaRF.ColumnName = "VerificaRF"
				colvarVerificaRF.DataType = DbType.String
				colvarVerificaRF.MaxLength = 0
				colvarVerificaRF.AutoIncrement = False
				colvarVerificaRF.IsNullable = True
				colvarVerificaRF.IsPrimaryKey = False
				colvarVerificaRF.IsForeignKey = False
				colvarVerificaRF.IsReadOnly = False
				schema.Columns.Add(colvarVerificaRF)

				Dim colvarUsaCriteriosV2 As New TableSchema.TableColumn(schema)
				colvarUsaCriteriosV2.ColumnName = "UsaCriteriosV2"
				colvarUsaCriteriosV2.DataType = DbType.Boolean
				colvarUsaCriteriosV2.MaxLength = 0
				colvarUsaCriteriosV2.AutoIncrement = False
				colvarUsaCriteriosV2.IsNullable = True
				colvarUsaCriteriosV2.IsPrimaryKey = False
				colvarUsaCriteriosV2.IsForeignKey = False
				colvarUsaCriteriosV2.IsReadOnly = False
				schema.Columns.Add(colvarUsaCriteriosV2)

				Dim colvarCalcularCIFRM As New TableSchema.TableColumn(schema)
				colvarCalcularCIFRM.ColumnName = "CalcularCIFRM"
				colvarCalcularCIFRM.DataType = DbType.String
				colvarCalcularCIFRM.MaxLength = 0
				colvarCalcularCIFRM.AutoIncrement = False
				colvarCalcularCIFRM.IsNullable = True
				colvarCalcularCIFRM.IsPrimaryKey = False
				colvarCalcularCIFRM.IsForeignKey = False
				colvarCalcularCIFRM.IsReadOnly = False
				schema.Columns.Add(colvarCalcularCIFRM)

				Dim colvarPDAsPriCicloPorDisciplina As New TableSchema.TableColumn(schema)
				colvarPDAsPriCicloPorDisciplina.ColumnName = "PDAsPriCicloPorDisciplina"
				colvarPDAsPriCicloPorDisciplina.DataType = DbType.String
				colvarPDAsPriCicloPorDisciplina.MaxLength = 0
				colvarPDAsPriCicloPorDisciplina.AutoIncrement = False
				colvarPDAsPriCicloPorDisciplina.IsNullable = True
				colvarPDAsPriCicloPorDisciplina.IsPrimaryKey = False
				colvarPDAsPriCicloPorDisciplina.IsForeignKey = False
				colvarPDAsPriCicloPorDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarPDAsPriCicloPorDisciplina)

				Dim colvarUsaSige3 As New TableSchema.TableColumn(schema)
				colvarUsaSige3.ColumnName = "UsaSige3"
				colvarUsaSige3.DataType = DbType.Boolean
				colvarUsaSige3.MaxLength = 0
				colvarUsaSige3.AutoIncrement = False
				colvarUsaSige3.IsNullable = True
				colvarUsaSige3.IsPrimaryKey = False
				colvarUsaSige3.IsForeignKey = False
				colvarUsaSige3.IsReadOnly = False
				schema.Columns.Add(colvarUsaSige3)

				Dim colvarEmailResponderPara As New TableSchema.TableColumn(schema)
				colvarEmailResponderPara.ColumnName = "EmailResponderPara"
				colvarEmailResponderPara.DataType = DbType.String
				colvarEmailResponderPara.MaxLength = 0
				colvarEmailResponderPara.AutoIncrement = False
				colvarEmailResponderPara.IsNullable = True
				colvarEmailResponderPara.IsPrimaryKey = False
				colvarEmailResponderPara.IsForeignKey = False
				colvarEmailResponderPara.IsReadOnly = False
				schema.Columns.Add(colvarEmailResponderPara)

				' Index 23 is the last column added. New columns appended after it keep every
				' existing typed-column index valid.
				Dim colvarAverbamentoFinalNovoAno As New TableSchema.TableColumn(schema)
				colvarAverbamentoFinalNovoAno.ColumnName = "AverbamentoFinalNovoAno"
				colvarAverbamentoFinalNovoAno.DataType = DbType.String
				colvarAverbamentoFinalNovoAno.MaxLength = 0
				colvarAverbamentoFinalNovoAno.AutoIncrement = False
				colvarAverbamentoFinalNovoAno.IsNullable = True
				colvarAverbamentoFinalNovoAno.IsPrimaryKey = False
				colvarAverbamentoFinalNovoAno.IsForeignKey = False
				colvarAverbamentoFinalNovoAno.IsReadOnly = False
				schema.Columns.Add(colvarAverbamentoFinalNovoAno)

				' Assigning BaseSchema is what lets the Schema accessor return without rebuilding.
				' Registering the schema with the provider under "D_Configuracao" makes it
				' available by table name to provider-level code.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_Configuracao", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a SubSonic Query over this table. Going through Schema rather than BaseSchema
		''' ensures the definition is built even when no instance exists yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read directly as Integer, with no null mapping, because the column is
		''' declared non-nullable. Its XML attribute uses the property spelling "Pk_Configuracao",
		''' not the database spelling.
		''' </summary>
		<XmlAttribute("Pk_Configuracao")> _
		Public Property Pk_Configuracao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Configuracao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Configuracao, value)
			End Set
		End Property

		''' <summary>
		''' The getter maps a NULL FK_Escola to 0. A row holding NULL and a row holding 0 both
		''' return 0, and only Fk_EscolaHasValue separates them. The setter always stores a concrete
		''' Integer, so this property alone can never set the column back to NULL.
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
		''' The setter has three cases. False stores NULL whatever was there. True on a NULL column
		''' stores 0. True on an existing value such as 7 leaves 7 untouched. Because of XmlIgnore,
		''' a NULL is serialized through Fk_Escola as 0 and deserializes as a real 0.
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
		''' String columns have no HasValue companion and no null-to-default mapping. Whatever
		''' GetColumnValue returns for a NULL is passed straight to the caller.
		''' </summary>
		<XmlAttribute("Sige3WebServiceURL")> _
		Public Property Sige3WebServiceURL() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sige3WebServiceURL)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sige3WebServiceURL, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, so code that tests UsaSumarios alone treats an unset option the
		''' same as one explicitly turned off.
		''' </summary>
		<XmlAttribute("UsaSumarios")> _
		Public Property UsaSumarios() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSumarios)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsaSumarios, value)
			End Set
		End Property

		''' <summary>
		''' Works like Fk_EscolaHasValue but for a Boolean. Setting True on a NULL column stores
		''' False, which makes the column non-NULL without switching the option on.
		''' </summary>
		<XmlIgnore()> _
		Public Property UsaSumariosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSumarios) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSumarios)
				If Not value Then
					SetColumnValue(Columns.UsaSumarios, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsaSumarios, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Plain string pass-through, independent of Sige3WebServiceURL. The two URLs are separate
		''' columns, at indices 4 and 2.
		''' </summary>
		<XmlAttribute("URLSige")> _
		Public Property URLSige() As String
			Get
				Return GetColumnValue(Of String)(Columns.URLSige)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.URLSige, value)
			End Set
		End Property

		''' <summary>
		''' Day limit. NULL reads as 0, so a caller that treats 0 as a real limit applies it to
		''' unset rows as well, unless it checks the HasValue companion first.
		''' </summary>
		<XmlAttribute("NumeroMaximoDiasParaFazerSumarioNaoLetivo")> _
		Public Property NumeroMaximoDiasParaFazerSumarioNaoLetivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoDiasParaFazerSumarioNaoLetivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroMaximoDiasParaFazerSumarioNaoLetivo, value)
			End Set
		End Property

		''' <summary>
		''' To clear the day limit, set this to False, which writes NULL. Assigning 0 to the main
		''' property instead stores an actual 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroMaximoDiasParaFazerSumarioNaoLetivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoDiasParaFazerSumarioNaoLetivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoDiasParaFazerSumarioNaoLetivo)
				If Not value Then
					SetColumnValue(Columns.NumeroMaximoDiasParaFazerSumarioNaoLetivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroMaximoDiasParaFazerSumarioNaoLetivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Minute limit, with the same rules as the day limit: NULL maps to 0 on read, and every
		''' write stores a concrete number.
		''' </summary>
		<XmlAttribute("NumeroMaximoMinutosParaFazerSumarioNaoLetivo")> _
		Public Property NumeroMaximoMinutosParaFazerSumarioNaoLetivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoMinutosParaFazerSumarioNaoLetivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroMaximoMinutosParaFazerSumarioNaoLetivo, value)
			End Set
		End Property

		''' <summary>
		''' Same three-way setter. False writes NULL, True fills only a NULL with 0, and True on an
		''' existing value changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroMaximoMinutosParaFazerSumarioNaoLetivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoMinutosParaFazerSumarioNaoLetivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoMinutosParaFazerSumarioNaoLetivo)
				If Not value Then
					SetColumnValue(Columns.NumeroMaximoMinutosParaFazerSumarioNaoLetivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroMaximoMinutosParaFazerSumarioNaoLetivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer setting. NULL reads as 0, which is also the value the HasValue setter writes
		''' when forced to True on an empty column.
		''' </summary>
		<XmlAttribute("VeSeAlunoJaTemSumario")> _
		Public Property VeSeAlunoJaTemSumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.VeSeAlunoJaTemSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.VeSeAlunoJaTemSumario, value)
			End Set
		End Property

		''' <summary>
		''' Reports NULL-ness of the Int32 column at index 7. After HasValue is set to True, the
		''' main getter returns the stored number or 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property VeSeAlunoJaTemSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.VeSeAlunoJaTemSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.VeSeAlunoJaTemSumario)
				If Not value Then
					SetColumnValue(Columns.VeSeAlunoJaTemSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.VeSeAlunoJaTemSumario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads and writes the upper-case SMTP column through Columns.Smtp. The XML attribute
		''' keeps the property spelling "Smtp".
		''' </summary>
		<XmlAttribute("Smtp")> _
		Public Property Smtp() As String
			Get
				Return GetColumnValue(Of String)(Columns.Smtp)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Smtp, value)
			End Set
		End Property

		''' <summary>
		''' String pass-through for the SMTP login, with no trimming or validation here.
		''' </summary>
		<XmlAttribute("LoginSMTP")> _
		Public Property LoginSMTP() As String
			Get
				Return GetColumnValue(Of String)(Columns.LoginSMTP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.LoginSMTP, value)
			End Set
		End Property

		''' <summary>
		''' Stored and returned as-is through GetColumnValue and SetColumnValue, with no
		''' transformation in this class.
		''' </summary>
		<XmlAttribute("PasswSMTP")> _
		Public Property PasswSMTP() As String
			Get
				Return GetColumnValue(Of String)(Columns.PasswSMTP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PasswSMTP, value)
			End Set
		End Property

		''' <summary>
		''' Sender address as a plain string, with no format check at this layer.
		''' </summary>
		<XmlAttribute("EmailRemetente")> _
		Public Property EmailRemetente() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailRemetente)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailRemetente, value)
			End Set
		End Property

		''' <summary>
		''' The port comes back as the stored string, so an empty or non-numeric value reaches the
		''' caller unchanged.
		''' </summary>
		<XmlAttribute("PortaSMTP")> _
		Public Property PortaSMTP() As String
			Get
				Return GetColumnValue(Of String)(Columns.PortaSMTP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PortaSMTP, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, so an unset SSL flag behaves as SSL off for any code that reads
		''' only this property.
		''' </summary>
		<XmlAttribute("SMTPEnableSSL")> _
		Public Property SMTPEnableSSL() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SMTPEnableSSL)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SMTPEnableSSL, value)
			End Set
		End Property

		''' <summary>
		''' Distinguishes an unset SSL flag from an explicit False. Setting it True on a NULL column
		''' stores False, so SSL stays off.
		''' </summary>
		<XmlIgnore()> _
		Public Property SMTPEnableSSLHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SMTPEnableSSL) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SMTPEnableSSL)
				If Not value Then
					SetColumnValue(Columns.SMTPEnableSSL, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SMTPEnableSSL, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, the same value a caller would see for an explicit zero.
		''' </summary>
		<XmlAttribute("TotalAulasFaltasPorPeriodo")> _
		Public Property TotalAulasFaltasPorPeriodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TotalAulasFaltasPorPeriodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TotalAulasFaltasPorPeriodo, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL. True writes 0 only when the column is NULL, so an existing total such
		''' as 30 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalAulasFaltasPorPeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TotalAulasFaltasPorPeriodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TotalAulasFaltasPorPeriodo)
				If Not value Then
					SetColumnValue(Columns.TotalAulasFaltasPorPeriodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalAulasFaltasPorPeriodo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A Boolean property, matching its Boolean column. NULL reads as False.
		''' </summary>
		<XmlAttribute("NumeroNaPautaProcesso")> _
		Public Property NumeroNaPautaProcesso() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeroNaPautaProcesso)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NumeroNaPautaProcesso, value)
			End Set
		End Property

		''' <summary>
		''' Standard companion: it reports NULL, and can set NULL or fill a NULL with False.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroNaPautaProcessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeroNaPautaProcesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeroNaPautaProcesso)
				If Not value Then
					SetColumnValue(Columns.NumeroNaPautaProcesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroNaPautaProcesso, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, so unset rows behave as if alphabetical ordering were off.
		''' </summary>
		<XmlAttribute("OrdenarPautasAlfabeticamente")> _
		Public Property OrdenarPautasAlfabeticamente() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.OrdenarPautasAlfabeticamente)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.OrdenarPautasAlfabeticamente, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column writes False, not True, so setting HasValue never enables the
		''' ordering by itself.
		''' </summary>
		<XmlIgnore()> _
		Public Property OrdenarPautasAlfabeticamenteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.OrdenarPautasAlfabeticamente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.OrdenarPautasAlfabeticamente)
				If Not value Then
					SetColumnValue(Columns.OrdenarPautasAlfabeticamente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.OrdenarPautasAlfabeticamente, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Returned as the stored string. Any meaning given to its contents is decided by callers.
		''' </summary>
		<XmlAttribute("VerificaRF")> _
		Public Property VerificaRF() As String
			Get
				Return GetColumnValue(Of String)(Columns.VerificaRF)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.VerificaRF, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, so an unset row behaves as if the option were off.
		''' </summary>
		<XmlAttribute("UsaCriteriosV2")> _
		Public Property UsaCriteriosV2() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaCriteriosV2)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsaCriteriosV2, value)
			End Set
		End Property

		''' <summary>
		''' Same NULL-handling companion as the other Boolean flags, with False as the fill value.
		''' </summary>
		<XmlIgnore()> _
		Public Property UsaCriteriosV2HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaCriteriosV2) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaCriteriosV2)
				If Not value Then
					SetColumnValue(Columns.UsaCriteriosV2, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsaCriteriosV2, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A String column, handled as an unmodified pass-through.
		''' </summary>
		<XmlAttribute("CalcularCIFRM")> _
		Public Property CalcularCIFRM() As String
			Get
				Return GetColumnValue(Of String)(Columns.CalcularCIFRM)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CalcularCIFRM, value)
			End Set
		End Property

		''' <summary>
		''' Also a String, despite reading like a per-subject switch. The stored text is returned
		''' unchanged.
		''' </summary>
		<XmlAttribute("PDAsPriCicloPorDisciplina")> _
		Public Property PDAsPriCicloPorDisciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.PDAsPriCicloPorDisciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PDAsPriCicloPorDisciplina, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, independently of whether Sige3WebServiceURL holds a value.
		''' </summary>
		<XmlAttribute("UsaSige3")> _
		Public Property UsaSige3() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSige3)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsaSige3, value)
			End Set
		End Property

		''' <summary>
		''' Clearing through False writes NULL. Forcing True on a NULL column writes False.
		''' </summary>
		<XmlIgnore()> _
		Public Property UsaSige3HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSige3) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSige3)
				If Not value Then
					SetColumnValue(Columns.UsaSige3, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsaSige3, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Reply-to address as a plain string, stored separately from EmailRemetente.
		''' </summary>
		<XmlAttribute("EmailResponderPara")> _
		Public Property EmailResponderPara() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailResponderPara)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailResponderPara, value)
			End Set
		End Property

		''' <summary>
		''' Last mapped column. Like the other strings, it is returned exactly as GetColumnValue
		''' yields it.
		''' </summary>
		<XmlAttribute("AverbamentoFinalNovoAno")> _
		Public Property AverbamentoFinalNovoAno() As String
			Get
				Return GetColumnValue(Of String)(Columns.AverbamentoFinalNovoAno)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AverbamentoFinalNovoAno, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed column accessors pick Schema.Columns by position, so each index must match the
		''' order of the Columns.Add calls in GetTableSchema. Index 0 is PK_Configuracao because it
		''' is added first. Reading any of these builds the schema if needed, since they go through
		''' Schema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfiguracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is the second column added, FK_Escola.
		''' </summary>
		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Sige3WebServiceURLColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property UsaSumariosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property URLSigeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Counting Add calls from zero gives PK_Configuracao 0, FK_Escola 1, Sige3WebServiceURL 2,
		''' UsaSumarios 3, URLSige 4, and then this day limit at 5.
		''' </summary>
		Public Shared ReadOnly Property NumeroMaximoDiasParaFazerSumarioNaoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroMaximoMinutosParaFazerSumarioNaoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property VeSeAlunoJaTemSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is the column whose database name is "SMTP".
		''' </summary>
		Public Shared ReadOnly Property SmtpColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property LoginSMTPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property PasswSMTPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property EmailRemetenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property PortaSMTPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13, the SSL flag, follows PortaSMTP at 12 in the Add sequence.
		''' </summary>
		Public Shared ReadOnly Property SMTPEnableSSLColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property TotalAulasFaltasPorPeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroNaPautaProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property OrdenarPautasAlfabeticamenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property VerificaRFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property UsaCriteriosV2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		''' <summary>
		''' Index 19 sits between UsaCriteriosV2 at 18 and PDAsPriCicloPorDisciplina at 20.
		''' </summary>
		Public Shared ReadOnly Property CalcularCIFRMColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property PDAsPriCicloPorDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property UsaSige3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property EmailResponderParaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		''' <summary>
		''' The last index, 23, matches the 24th and final column added. Appending a new column
		''' keeps all these indices valid, while inserting one earlier shifts every later position.
		''' </summary>
		Public Shared ReadOnly Property AverbamentoFinalNovoAnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used as keys by every GetColumnValue and SetColumnValue
		''' call above, and usable with LoadByParam. Each value must equal the ColumnName given in
		''' GetTableSchema; for example, Pk_Configuracao holds "PK_Configuracao". The fields are
		''' Public Shared and not ReadOnly, so assigning one changes the key used by every instance.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Configuracao As String = "PK_Configuracao"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Sige3WebServiceURL As String = "Sige3WebServiceURL"
			Public Shared UsaSumarios As String = "UsaSumarios"
			Public Shared URLSige As String = "URLSige"
			Public Shared NumeroMaximoDiasParaFazerSumarioNaoLetivo As String = "NumeroMaximoDiasParaFazerSumarioNaoLetivo"
			Public Shared NumeroMaximoMinutosParaFazerSumarioNaoLetivo As String = "NumeroMaximoMinutosParaFazerSumarioNaoLetivo"
			Public Shared VeSeAlunoJaTemSumario As String = "VeSeAlunoJaTemSumario"
			''' <summary>
			''' Smtp is one of only three fields whose value differs from the field name. The
			''' others, Pk_Configuracao and Fk_Escola, differ only in the case of their prefixes.
			''' </summary>
			Public Shared Smtp As String = "SMTP"
			Public Shared LoginSMTP As String = "LoginSMTP"
			Public Shared PasswSMTP As String = "PasswSMTP"
			Public Shared EmailRemetente As String = "EmailRemetente"
			Public Shared PortaSMTP As String = "PortaSMTP"
			Public Shared SMTPEnableSSL As String = "SMTPEnableSSL"
			Public Shared TotalAulasFaltasPorPeriodo As String = "TotalAulasFaltasPorPeriodo"
			Public Shared NumeroNaPautaProcesso As String = "NumeroNaPautaProcesso"
			Public Shared OrdenarPautasAlfabeticamente As String = "OrdenarPautasAlfabeticamente"
			Public Shared VerificaRF As String = "VerificaRF"
			Public Shared UsaCriteriosV2 As String = "UsaCriteriosV2"
			Public Shared CalcularCIFRM As String = "CalcularCIFRM"
			Public Shared PDAsPriCicloPorDisciplina As String = "PDAsPriCicloPorDisciplina"
			Public Shared UsaSige3 As String = "UsaSige3"
			Public Shared EmailResponderPara As String = "EmailResponderPara"
			Public Shared AverbamentoFinalNovoAno As String = "AverbamentoFinalNovoAno"
		End Structure
#End Region
	End Class
End Namespace
