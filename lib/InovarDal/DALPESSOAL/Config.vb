Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the Config table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Config
		Inherits ActiveRecord(Of Config)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved configuration row. The schema is ensured first, defaults are applied
		''' second, and MarkNew is called last, so a save inserts a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. ForceDefaults runs only when the argument is True, so with False
		''' every column starts without defaults applied. The record is still marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The one place the constructors call SetDefaults from.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads one row by the PK_Config key. The schema is built first because LoadByKey looks up
		''' the key column in it.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row where the named column matches the value, e.g. Columns.Smtp with a server
		''' name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Ensures the static schema exists before any instance code reads or writes a column by
		''' name.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use. Static members such as CreateQuery and the typed column
		''' properties therefore work without an instance.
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
		''' Runs only while IsSchemaInitialized is False. It adds 23 columns in a fixed order, and
		''' the typed column properties depend on that order for indexes 0 to 22. Adding a column
		''' anywhere but just before PK_Config shifts the key's index, and Pk_ConfigColumn would
		''' then need a new number.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Config", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Every String column in this table is nullable, and every MaxLength is set to 0.
				Dim colvarPortalUnicardSIGE As New TableSchema.TableColumn(schema)
				colvarPortalUnicardSIGE.ColumnName = "PortalUnicardSIGE"
				colvarPortalUnicardSIGE.DataType = DbType.String
				colvarPortalUnicardSIGE.MaxLength = 0
				colvarPortalUnicardSIGE.AutoIncrement = False
				colvarPortalUnicardSIGE.IsNullable = True
				colvarPortalUnicardSIGE.IsPrimaryKey = False
				colvarPortalUnicardSIGE.IsForeignKey = False
				colvarPortalUnicardSIGE.IsReadOnly = False
				schema.Columns.Add(colvarPortalUnicardSIGE)

				' Index 1. The first of the mail-related text columns, followed by LoginContaMail
				' and PasswContaMail at indexes 2 and 3.
				Dim colvarSmtp As New TableSchema.TableColumn(schema)
				colvarSmtp.ColumnName = "Smtp"
				colvarSmtp.DataType = DbType.String
				colvarSmtp.MaxLength = 0
				colvarSmtp.AutoIncrement = False
				colvarSmtp.IsNullable = True
				colvarSmtp.IsPrimaryKey = False
				colvarSmtp.IsForeignKey = False
				colvarSmtp.IsReadOnly = False
				schema.Columns.Add(colvarSmtp)

				Dim colvarLoginContaMail As New TableSchema.TableColumn(schema)
				colvarLoginContaMail.ColumnName = "LoginContaMail"
				colvarLoginContaMail.DataType = DbType.String
				colvarLoginContaMail.MaxLength = 0
				colvarLoginContaMail.AutoIncrement = False
				colvarLoginContaMail.IsNullable = True
				colvarLoginContaMail.IsPrimaryKey = False
				colvarLoginContaMail.IsForeignKey = False
				colvarLoginContaMail.IsReadOnly = False
				schema.Columns.Add(colvarLoginContaMail)

				' Declared like any other nullable String column; the schema gives it no special
				' handling.
				Dim colvarPasswContaMail As New TableSchema.TableColumn(schema)
				colvarPasswContaMail.ColumnName = "PasswContaMail"
				colvarPasswContaMail.DataType = DbType.String
				colvarPasswContaMail.MaxLength = 0
				colvarPasswContaMail.AutoIncrement = False
				colvarPasswContaMail.IsNullable = True
				colvarPasswContaMail.IsPrimaryKey = False
				colvarPasswContaMail.IsForeignKey = False
				colvarPasswContaMail.IsReadOnly = False
				schema.Columns.Add(colvarPasswContaMail)

				' Ligefe and Pigefe sit at indexes 4 and 5. Both are plain nullable String
				' columns.
				Dim colvarLigefe As New TableSchema.TableColumn(schema)
				colvarLigefe.ColumnName = "Ligefe"
				colvarLigefe.DataType = DbType.String
				colvarLigefe.MaxLength = 0
				colvarLigefe.AutoIncrement = False
				colvarLigefe.IsNullable = True
				colvarLigefe.IsPrimaryKey = False
				colvarLigefe.IsForeignKey = False
				colvarLigefe.IsReadOnly = False
				schema.Columns.Add(colvarLigefe)

				Dim colvarPigefe As New TableSchema.TableColumn(schema)
				colvarPigefe.ColumnName = "Pigefe"
				colvarPigefe.DataType = DbType.String
				colvarPigefe.MaxLength = 0
				colvarPigefe.AutoIncrement = False
				colvarPigefe.IsNullable = True
				colvarPigefe.IsPrimaryKey = False
				colvarPigefe.IsForeignKey = False
				colvarPigefe.IsReadOnly = False
				schema.Columns.Add(colvarPigefe)

				' Indexes 6 to 8 hold the three Aniversario_ text columns, in the order EmailCC,
				' Assunto, Texto.
				Dim colvarAniversario_EmailCC As New TableSchema.TableColumn(schema)
				colvarAniversario_EmailCC.ColumnName = "Aniversario_EmailCC"
				colvarAniversario_EmailCC.DataType = DbType.String
				colvarAniversario_EmailCC.MaxLength = 0
				colvarAniversario_EmailCC.AutoIncrement = False
				colvarAniversario_EmailCC.IsNullable = True
				colvarAniversario_EmailCC.IsPrimaryKey = False
				colvarAniversario_EmailCC.IsForeignKey = False
				colvarAniversario_EmailCC.IsReadOnly = False
				schema.Columns.Add(colvarAniversario_EmailCC)

				Dim colvarAniversario_Assunto As New TableSchema.TableColumn(schema)
				colvarAniversario_Assunto.ColumnName = "Aniversario_Assunto"
				colvarAniversario_Assunto.DataType = DbType.String
				colvarAniversario_Assunto.MaxLength = 0
				colvarAniversario_Assunto.AutoIncrement = False
				colvarAniversario_Assunto.IsNullable = True
				colvarAniversario_Assunto.IsPrimaryKey = False
				colvarAniversario_Assunto.IsForeignKey = False
				colvarAniversario_Assunto.IsReadOnly = False
				schema.Columns.Add(colvarAniversario_Assunto)

				Dim colvarAniversario_Texto As New TableSchema.TableColumn(schema)
				colvarAniversario_Texto.ColumnName = "Aniversario_Texto"
				colvarAniversario_Texto.DataType = DbType.String
				colvarAniversario_Texto.MaxLength = 0
				colvarAniversario_Texto.AutoIncrement = False
				colvarAniversario_Texto.IsNullable = True
				colvarAniversario_Texto.IsPrimaryKey = False
				colvarAniversario_Texto.IsForeignKey = False
				colvarAniversario_Texto.IsReadOnly = False
				schema.Columns.Add(colvarAniversario_Texto)

				' A String column, not a Boolean, even though it sits among the mail settings.
				Dim colvarAutenticacaoMail As New TableSchema.TableColumn(schema)
				colvarAutenticacaoMail.ColumnName = "AutenticacaoMail"
				colvarAutenticacaoMail.DataType = DbType.String
				colvarAutenticacaoMail.MaxLength = 0
				colvarAutenticacaoMail.AutoIncrement = False
				colvarAutenticacaoMail.IsNullable = True
				colvarAutenticacaoMail.IsPrimaryKey = False
				colvarAutenticacaoMail.IsForeignKey = False
				colvarAutenticacaoMail.IsReadOnly = False
				schema.Columns.Add(colvarAutenticacaoMail)

				' Stored as a String, not an integer. Callers receive the raw text through the
				' PortaSMTP property and must convert it themselves.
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

				' Index 11, the last of the mail text columns before the first Boolean.
				Dim colvarRemetenteAlternativoEmail As New TableSchema.TableColumn(schema)
				colvarRemetenteAlternativoEmail.ColumnName = "RemetenteAlternativoEmail"
				colvarRemetenteAlternativoEmail.DataType = DbType.String
				colvarRemetenteAlternativoEmail.MaxLength = 0
				colvarRemetenteAlternativoEmail.AutoIncrement = False
				colvarRemetenteAlternativoEmail.IsNullable = True
				colvarRemetenteAlternativoEmail.IsPrimaryKey = False
				colvarRemetenteAlternativoEmail.IsForeignKey = False
				colvarRemetenteAlternativoEmail.IsReadOnly = False
				schema.Columns.Add(colvarRemetenteAlternativoEmail)

				' The first Boolean column, at index 12. Its property turns null into False and
				' has a HasValue companion.
				Dim colvarExportaDadosParaSIGA As New TableSchema.TableColumn(schema)
				colvarExportaDadosParaSIGA.ColumnName = "ExportaDadosParaSIGA"
				colvarExportaDadosParaSIGA.DataType = DbType.Boolean
				colvarExportaDadosParaSIGA.MaxLength = 0
				colvarExportaDadosParaSIGA.AutoIncrement = False
				colvarExportaDadosParaSIGA.IsNullable = True
				colvarExportaDadosParaSIGA.IsPrimaryKey = False
				colvarExportaDadosParaSIGA.IsForeignKey = False
				colvarExportaDadosParaSIGA.IsReadOnly = False
				schema.Columns.Add(colvarExportaDadosParaSIGA)

				' Index 13. EndPointSigaFaltas, LoginSigaFaltas and PasswSigaFaltas are all
				' nullable Strings, but they are not adjacent: EmailAniversarioHoraEnvio sits
				' between them at index 14.
				Dim colvarEndPointSigaFaltas As New TableSchema.TableColumn(schema)
				colvarEndPointSigaFaltas.ColumnName = "EndPointSigaFaltas"
				colvarEndPointSigaFaltas.DataType = DbType.String
				colvarEndPointSigaFaltas.MaxLength = 0
				colvarEndPointSigaFaltas.AutoIncrement = False
				colvarEndPointSigaFaltas.IsNullable = True
				colvarEndPointSigaFaltas.IsPrimaryKey = False
				colvarEndPointSigaFaltas.IsForeignKey = False
				colvarEndPointSigaFaltas.IsReadOnly = False
				schema.Columns.Add(colvarEndPointSigaFaltas)

				' An hour kept as text. Nothing in the schema constrains its format.
				Dim colvarEmailAniversarioHoraEnvio As New TableSchema.TableColumn(schema)
				colvarEmailAniversarioHoraEnvio.ColumnName = "EmailAniversarioHoraEnvio"
				colvarEmailAniversarioHoraEnvio.DataType = DbType.String
				colvarEmailAniversarioHoraEnvio.MaxLength = 0
				colvarEmailAniversarioHoraEnvio.AutoIncrement = False
				colvarEmailAniversarioHoraEnvio.IsNullable = True
				colvarEmailAniversarioHoraEnvio.IsPrimaryKey = False
				colvarEmailAniversarioHoraEnvio.IsForeignKey = False
				colvarEmailAniversarioHoraEnvio.IsReadOnly = False
				schema.Columns.Add(colvarEmailAniversarioHoraEnvio)

				' Index 15, followed by PasswSigaFaltas at 16.
				Dim colvarLoginSigaFaltas As New TableSchema.TableColumn(schema)
				colvarLoginSigaFaltas.ColumnName = "LoginSigaFaltas"
				colvarLoginSigaFaltas.DataType = DbType.String
				colvarLoginSigaFaltas.MaxLength = 0
				colvarLoginSigaFaltas.AutoIncrement = False
				colvarLoginSigaFaltas.IsNullable = True
				colvarLoginSigaFaltas.IsPrimaryKey = False
				colvarLoginSigaFaltas.IsForeignKey = False
				colvarLoginSigaFaltas.IsReadOnly = False
				schema.Columns.Add(colvarLoginSigaFaltas)

				Dim colvarPasswSigaFaltas As New TableSchema.TableColumn(schema)
				colvarPasswSigaFaltas.ColumnName = "PasswSigaFaltas"
				colvarPasswSigaFaltas.DataType = DbType.String
				colvarPasswSigaFaltas.MaxLength = 0
				colvarPasswSigaFaltas.AutoIncrement = False
				colvarPasswSigaFaltas.IsNullable = True
				colvarPasswSigaFaltas.IsPrimaryKey = False
				colvarPasswSigaFaltas.IsForeignKey = False
				colvarPasswSigaFaltas.IsReadOnly = False
				schema.Columns.Add(colvarPasswSigaFaltas)

				' Index 17, the last String column before the numeric and Boolean group.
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

				' The only Int32 column apart from the key, at index 18. Null reads as 0 through
				' its property.
				Dim colvarTemposDoHorarioCompl22Horas As New TableSchema.TableColumn(schema)
				colvarTemposDoHorarioCompl22Horas.ColumnName = "TemposDoHorarioCompl22Horas"
				colvarTemposDoHorarioCompl22Horas.DataType = DbType.Int32
				colvarTemposDoHorarioCompl22Horas.MaxLength = 0
				colvarTemposDoHorarioCompl22Horas.AutoIncrement = False
				colvarTemposDoHorarioCompl22Horas.IsNullable = True
				colvarTemposDoHorarioCompl22Horas.IsPrimaryKey = False
				colvarTemposDoHorarioCompl22Horas.IsForeignKey = False
				colvarTemposDoHorarioCompl22Horas.IsReadOnly = False
				schema.Columns.Add(colvarTemposDoHorarioCompl22Horas)

				' Boolean at index 19, next to the String column EmailAniversarioHoraEnvio in
				' meaning but not in position.
				Dim colvarEmailAniversarioConfigHora As New TableSchema.TableColumn(schema)
				colvarEmailAniversarioConfigHora.ColumnName = "EmailAniversarioConfigHora"
				colvarEmailAniversarioConfigHora.DataType = DbType.Boolean
				colvarEmailAniversarioConfigHora.MaxLength = 0
				colvarEmailAniversarioConfigHora.AutoIncrement = False
				colvarEmailAniversarioConfigHora.IsNullable = True
				colvarEmailAniversarioConfigHora.IsPrimaryKey = False
				colvarEmailAniversarioConfigHora.IsForeignKey = False
				colvarEmailAniversarioConfigHora.IsReadOnly = False
				schema.Columns.Add(colvarEmailAniversarioConfigHora)

				' Boolean at index 20. Null and False look the same unless
				' TrataNumDiasSSHorIncompletosHasValue is checked.
				Dim colvarTrataNumDiasSSHorIncompletos As New TableSchema.TableColumn(schema)
				colvarTrataNumDiasSSHorIncompletos.ColumnName = "TrataNumDiasSSHorIncompletos"
				colvarTrataNumDiasSSHorIncompletos.DataType = DbType.Boolean
				colvarTrataNumDiasSSHorIncompletos.MaxLength = 0
				colvarTrataNumDiasSSHorIncompletos.AutoIncrement = False
				colvarTrataNumDiasSSHorIncompletos.IsNullable = True
				colvarTrataNumDiasSSHorIncompletos.IsPrimaryKey = False
				colvarTrataNumDiasSSHorIncompletos.IsForeignKey = False
				colvarTrataNumDiasSSHorIncompletos.IsReadOnly = False
				schema.Columns.Add(colvarTrataNumDiasSSHorIncompletos)

				' The last data column, a nullable String at index 21.
				Dim colvarPostosAcessoSIGE As New TableSchema.TableColumn(schema)
				colvarPostosAcessoSIGE.ColumnName = "PostosAcessoSIGE"
				colvarPostosAcessoSIGE.DataType = DbType.String
				colvarPostosAcessoSIGE.MaxLength = 0
				colvarPostosAcessoSIGE.AutoIncrement = False
				colvarPostosAcessoSIGE.IsNullable = True
				colvarPostosAcessoSIGE.IsPrimaryKey = False
				colvarPostosAcessoSIGE.IsForeignKey = False
				colvarPostosAcessoSIGE.IsReadOnly = False
				schema.Columns.Add(colvarPostosAcessoSIGE)

				' The only key and the only auto-increment column. It is added last, so it is at
				' index 22. The schema marks it as not nullable, so its property reads a plain
				' Integer.
				Dim colvarPk_Config As New TableSchema.TableColumn(schema)
				colvarPk_Config.ColumnName = "PK_Config"
				colvarPk_Config.DataType = DbType.Int32
				colvarPk_Config.MaxLength = 0
				colvarPk_Config.AutoIncrement = True
				colvarPk_Config.IsNullable = False
				colvarPk_Config.IsPrimaryKey = True
				colvarPk_Config.IsForeignKey = False
				colvarPk_Config.IsReadOnly = False
				schema.Columns.Add(colvarPk_Config)

				' BaseSchema backs the Schema property. AddSchema registers the definition with
				' the SubSonicProviderPessoal provider under the table name Config. Both must
				' happen for instance and provider lookups to agree.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("Config", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query; Schema builds the table definition first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' String getters pass through whatever GetColumnValue returns for the column. Unlike the
		''' Boolean and Integer properties, they have no fallback value and no HasValue companion.
		''' </summary>
		<XmlAttribute("PortalUnicardSIGE")> _
		Public Property PortalUnicardSIGE() As String
			Get
				Return GetColumnValue(Of String)(Columns.PortalUnicardSIGE)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PortalUnicardSIGE, value)
			End Set
		End Property

		<XmlAttribute("Smtp")> _
		Public Property Smtp() As String
			Get
				Return GetColumnValue(Of String)(Columns.Smtp)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Smtp, value)
			End Set
		End Property

		<XmlAttribute("LoginContaMail")> _
		Public Property LoginContaMail() As String
			Get
				Return GetColumnValue(Of String)(Columns.LoginContaMail)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.LoginContaMail, value)
			End Set
		End Property

		''' <summary>
		''' Read and written as plain text through the same pass-through accessors as the other
		''' String columns.
		''' </summary>
		<XmlAttribute("PasswContaMail")> _
		Public Property PasswContaMail() As String
			Get
				Return GetColumnValue(Of String)(Columns.PasswContaMail)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PasswContaMail, value)
			End Set
		End Property

		<XmlAttribute("Ligefe")> _
		Public Property Ligefe() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ligefe)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ligefe, value)
			End Set
		End Property

		<XmlAttribute("Pigefe")> _
		Public Property Pigefe() As String
			Get
				Return GetColumnValue(Of String)(Columns.Pigefe)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Pigefe, value)
			End Set
		End Property

		<XmlAttribute("Aniversario_EmailCC")> _
		Public Property Aniversario_EmailCC() As String
			Get
				Return GetColumnValue(Of String)(Columns.Aniversario_EmailCC)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Aniversario_EmailCC, value)
			End Set
		End Property

		<XmlAttribute("Aniversario_Assunto")> _
		Public Property Aniversario_Assunto() As String
			Get
				Return GetColumnValue(Of String)(Columns.Aniversario_Assunto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Aniversario_Assunto, value)
			End Set
		End Property

		<XmlAttribute("Aniversario_Texto")> _
		Public Property Aniversario_Texto() As String
			Get
				Return GetColumnValue(Of String)(Columns.Aniversario_Texto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Aniversario_Texto, value)
			End Set
		End Property

		<XmlAttribute("AutenticacaoMail")> _
		Public Property AutenticacaoMail() As String
			Get
				Return GetColumnValue(Of String)(Columns.AutenticacaoMail)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AutenticacaoMail, value)
			End Set
		End Property

		''' <summary>
		''' Returns the port as text. A value such as "587" must be parsed by the caller before it
		''' is used as a number.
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

		<XmlAttribute("RemetenteAlternativoEmail")> _
		Public Property RemetenteAlternativoEmail() As String
			Get
				Return GetColumnValue(Of String)(Columns.RemetenteAlternativoEmail)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.RemetenteAlternativoEmail, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as False, so a row that never set this flag looks the same as one
		''' that set it to False. ExportaDadosParaSIGAHasValue separates the two.
		''' </summary>
		<XmlAttribute("ExportaDadosParaSIGA")> _
		Public Property ExportaDadosParaSIGA() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportaDadosParaSIGA)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExportaDadosParaSIGA, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore leaves this out of XML output, so serialized data shows a null flag as False.
		''' Setting False writes null. Setting True writes False only when the column is null and
		''' leaves a stored True alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property ExportaDadosParaSIGAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportaDadosParaSIGA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportaDadosParaSIGA)
				If Not value Then
					SetColumnValue(Columns.ExportaDadosParaSIGA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExportaDadosParaSIGA, False)
				End If
			End Set
		End Property

		<XmlAttribute("EndPointSigaFaltas")> _
		Public Property EndPointSigaFaltas() As String
			Get
				Return GetColumnValue(Of String)(Columns.EndPointSigaFaltas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EndPointSigaFaltas, value)
			End Set
		End Property

		''' <summary>
		''' Kept as text, so any time comparison must parse it first.
		''' </summary>
		<XmlAttribute("EmailAniversarioHoraEnvio")> _
		Public Property EmailAniversarioHoraEnvio() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailAniversarioHoraEnvio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailAniversarioHoraEnvio, value)
			End Set
		End Property

		<XmlAttribute("LoginSigaFaltas")> _
		Public Property LoginSigaFaltas() As String
			Get
				Return GetColumnValue(Of String)(Columns.LoginSigaFaltas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.LoginSigaFaltas, value)
			End Set
		End Property

		<XmlAttribute("PasswSigaFaltas")> _
		Public Property PasswSigaFaltas() As String
			Get
				Return GetColumnValue(Of String)(Columns.PasswSigaFaltas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PasswSigaFaltas, value)
			End Set
		End Property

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
		''' A null column reads as 0. For example, a row with no value and a row storing 0 both
		''' return 0 here, but TemposDoHorarioCompl22HorasHasValue is False only for the first.
		''' </summary>
		<XmlAttribute("TemposDoHorarioCompl22Horas")> _
		Public Property TemposDoHorarioCompl22Horas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TemposDoHorarioCompl22Horas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TemposDoHorarioCompl22Horas, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the column to null. Setting True writes 0 only if it was null, so
		''' an existing count such as 5 stays 5.
		''' </summary>
		<XmlIgnore()> _
		Public Property TemposDoHorarioCompl22HorasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TemposDoHorarioCompl22Horas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TemposDoHorarioCompl22Horas)
				If Not value Then
					SetColumnValue(Columns.TemposDoHorarioCompl22Horas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemposDoHorarioCompl22Horas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False, like the other Boolean settings here.
		''' </summary>
		<XmlAttribute("EmailAniversarioConfigHora")> _
		Public Property EmailAniversarioConfigHora() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EmailAniversarioConfigHora)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EmailAniversarioConfigHora, value)
			End Set
		End Property

		''' <summary>
		''' Same rules as the other HasValue setters: False clears the column, and True fills in
		''' False only when the column is empty.
		''' </summary>
		<XmlIgnore()> _
		Public Property EmailAniversarioConfigHoraHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EmailAniversarioConfigHora) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EmailAniversarioConfigHora)
				If Not value Then
					SetColumnValue(Columns.EmailAniversarioConfigHora, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EmailAniversarioConfigHora, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False. Check TrataNumDiasSSHorIncompletosHasValue to know whether the row
		''' actually stores a choice.
		''' </summary>
		<XmlAttribute("TrataNumDiasSSHorIncompletos")> _
		Public Property TrataNumDiasSSHorIncompletos() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TrataNumDiasSSHorIncompletos)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TrataNumDiasSSHorIncompletos, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps the null-or-set distinction out of serialized output.
		''' </summary>
		<XmlIgnore()> _
		Public Property TrataNumDiasSSHorIncompletosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TrataNumDiasSSHorIncompletos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TrataNumDiasSSHorIncompletos)
				If Not value Then
					SetColumnValue(Columns.TrataNumDiasSSHorIncompletos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TrataNumDiasSSHorIncompletos, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A plain text pass-through with no default.
		''' </summary>
		<XmlAttribute("PostosAcessoSIGE")> _
		Public Property PostosAcessoSIGE() As String
			Get
				Return GetColumnValue(Of String)(Columns.PostosAcessoSIGE)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PostosAcessoSIGE, value)
			End Set
		End Property

		''' <summary>
		''' Read as a non-nullable Integer, since the schema marks PK_Config as not nullable and
		''' auto-increment.
		''' </summary>
		<XmlAttribute("Pk_Config")> _
		Public Property Pk_Config() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Config)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Config, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property returns the column at a fixed position. The numbers 0 to 22
		''' must follow the Add order in GetTableSchema, starting with PortalUnicardSIGE at 0.
		''' </summary>
		Public Shared ReadOnly Property PortalUnicardSIGEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property SmtpColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property LoginContaMailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property PasswContaMailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property LigefeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property PigefeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Aniversario_EmailCCColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Aniversario_AssuntoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Aniversario_TextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property AutenticacaoMailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10 matches PortaSMTP, the eleventh column added.
		''' </summary>
		Public Shared ReadOnly Property PortaSMTPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property RemetenteAlternativoEmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12 is the first Boolean column. Shifting the String columns before it would make
		''' this return a text column instead.
		''' </summary>
		Public Shared ReadOnly Property ExportaDadosParaSIGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property EndPointSigaFaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property EmailAniversarioHoraEnvioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property LoginSigaFaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property PasswSigaFaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property EmailResponderParaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		''' <summary>
		''' Index 18 is the Int32 column TemposDoHorarioCompl22Horas.
		''' </summary>
		Public Shared ReadOnly Property TemposDoHorarioCompl22HorasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property EmailAniversarioConfigHoraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property TrataNumDiasSSHorIncompletosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		''' <summary>
		''' Index 21 is the last data column before the key.
		''' </summary>
		Public Shared ReadOnly Property PostosAcessoSIGEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		''' <summary>
		''' Index 22 is correct only while PK_Config stays the last of the 23 columns added.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfigColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names as strings, used by every property accessor and usable with LoadByParam.
		''' Each value must equal the ColumnName set in GetTableSchema; Pk_Config, for example,
		''' holds "PK_Config".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure needs at least one instance member. This field provides it,
			''' since the shared fields do not count.
			''' </summary>
			Dim x As Integer
			Public Shared PortalUnicardSIGE As String = "PortalUnicardSIGE"
			Public Shared Smtp As String = "Smtp"
			Public Shared LoginContaMail As String = "LoginContaMail"
			Public Shared PasswContaMail As String = "PasswContaMail"
			Public Shared Ligefe As String = "Ligefe"
			Public Shared Pigefe As String = "Pigefe"
			Public Shared Aniversario_EmailCC As String = "Aniversario_EmailCC"
			Public Shared Aniversario_Assunto As String = "Aniversario_Assunto"
			Public Shared Aniversario_Texto As String = "Aniversario_Texto"
			Public Shared AutenticacaoMail As String = "AutenticacaoMail"
			Public Shared PortaSMTP As String = "PortaSMTP"
			Public Shared RemetenteAlternativoEmail As String = "RemetenteAlternativoEmail"
			Public Shared ExportaDadosParaSIGA As String = "ExportaDadosParaSIGA"
			Public Shared EndPointSigaFaltas As String = "EndPointSigaFaltas"
			Public Shared EmailAniversarioHoraEnvio As String = "EmailAniversarioHoraEnvio"
			Public Shared LoginSigaFaltas As String = "LoginSigaFaltas"
			Public Shared PasswSigaFaltas As String = "PasswSigaFaltas"
			Public Shared EmailResponderPara As String = "EmailResponderPara"
			Public Shared TemposDoHorarioCompl22Horas As String = "TemposDoHorarioCompl22Horas"
			Public Shared EmailAniversarioConfigHora As String = "EmailAniversarioConfigHora"
			Public Shared TrataNumDiasSSHorIncompletos As String = "TrataNumDiasSSHorIncompletos"
			Public Shared PostosAcessoSIGE As String = "PostosAcessoSIGE"
			''' <summary>
			''' The value is spelled "PK_Config", unlike the field name Pk_Config, matching the
			''' ColumnName in the schema.
			''' </summary>
			Public Shared Pk_Config As String = "PK_Config"
		End Structure
#End Region
	End Class
End Namespace
