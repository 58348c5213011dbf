Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the U_UtilizadorExterno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class UtilizadorExterno
		Inherits ActiveRecord(Of UtilizadorExterno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a record that does not yet exist in U_UtilizadorExterno. The shared schema is
		''' created or reused first, then column defaults are applied through SetDefaults. Finally
		''' MarkNew flags the object so a later save inserts a row instead of updating one. The
		''' order matters, because defaults are applied against the columns the schema has just
		''' registered.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. With True, ForceDefaults supplies the defaults instead; with
		''' False the record starts with no defaults applied. Both branches end in MarkNew, so the
		''' object is still treated as a new, unsaved row.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared default step for the parameterless, key and column-value constructors. The
		''' Boolean constructor bypasses it so that it can choose between ForceDefaults and no
		''' defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_UtilizadorExterno equals keyID, the only column the schema flags
		''' as primary key; columns such as ID or PK_EE are not consulted. Defaults are set before
		''' the load, which then overwrites them with stored values, and the record is not marked
		''' new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column named in columnName, compared with columnValue. For example,
		''' Columns.Login with a login string selects through the Login column. Taking the name from
		''' the Columns structure keeps it in step with the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' All four constructors call this first, so the schema and its provider registration are
		''' in place before any value is read, defaulted or loaded.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lets shared members such as CreateQuery and the column accessors work without an
		''' instance. If BaseSchema is still Nothing, the schema is built on first access.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Runs the build only while the schema is not initialized. Once BaseSchema is set,
			' later constructors return immediately and the provider is not asked to register the
			' table again.
			If Not IsSchemaInitialized Then
				' Binds the table definition to the SubSonicProviderIdentificacao provider under
				' the dbo schema. That provider name is used again for AddSchema below, and both
				' uses must stay identical.
				Dim schema As New TableSchema.Table("U_UtilizadorExterno", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' This is the only primary-key column and the only one marked AutoIncrement and
				' non-nullable; every other column below is nullable and not a key.
				Dim colvarPk_UtilizadorExterno As New TableSchema.TableColumn(schema)
				colvarPk_UtilizadorExterno.ColumnName = "PK_UtilizadorExterno"
				colvarPk_UtilizadorExterno.DataType = DbType.Int32
				colvarPk_UtilizadorExterno.MaxLength = 0
				colvarPk_UtilizadorExterno.AutoIncrement = True
				colvarPk_UtilizadorExterno.IsNullable = False
				colvarPk_UtilizadorExterno.IsPrimaryKey = True
				colvarPk_UtilizadorExterno.IsForeignKey = False
				colvarPk_UtilizadorExterno.IsReadOnly = False
				schema.Columns.Add(colvarPk_UtilizadorExterno)

				' After the key, columns are added in alphabetical order of name. That order
				' defines the indexes used by the typed column accessors further down.
				Dim colvarAtivo As New TableSchema.TableColumn(schema)
				colvarAtivo.ColumnName = "Ativo"
				colvarAtivo.DataType = DbType.Boolean
				colvarAtivo.MaxLength = 0
				colvarAtivo.AutoIncrement = False
				colvarAtivo.IsNullable = True
				colvarAtivo.IsPrimaryKey = False
				colvarAtivo.IsForeignKey = False
				colvarAtivo.IsReadOnly = False
				schema.Columns.Add(colvarAtivo)

				' Several settings come in App and Consulta pairs: Faturacao, MesmaInfoEE,
				' PodeConsultar, PodeJustificarFaltas and RecebeMenssagens. Each half is a
				' separate column with its own type and is set independently.
				Dim colvarFaturacaoApp As New TableSchema.TableColumn(schema)
				colvarFaturacaoApp.ColumnName = "FaturacaoApp"
				colvarFaturacaoApp.DataType = DbType.String
				colvarFaturacaoApp.MaxLength = 0
				colvarFaturacaoApp.AutoIncrement = False
				colvarFaturacaoApp.IsNullable = True
				colvarFaturacaoApp.IsPrimaryKey = False
				colvarFaturacaoApp.IsForeignKey = False
				colvarFaturacaoApp.IsReadOnly = False
				schema.Columns.Add(colvarFaturacaoApp)

				Dim colvarFaturacaoConsulta As New TableSchema.TableColumn(schema)
				colvarFaturacaoConsulta.ColumnName = "FaturacaoConsulta"
				colvarFaturacaoConsulta.DataType = DbType.String
				colvarFaturacaoConsulta.MaxLength = 0
				colvarFaturacaoConsulta.AutoIncrement = False
				colvarFaturacaoConsulta.IsNullable = True
				colvarFaturacaoConsulta.IsPrimaryKey = False
				colvarFaturacaoConsulta.IsForeignKey = False
				colvarFaturacaoConsulta.IsReadOnly = False
				schema.Columns.Add(colvarFaturacaoConsulta)

				' GalmelioSigeApp and InovarSigeApp are plain nullable String columns with no key
				' flags. Like every column in this table, they keep a MaxLength of 0.
				Dim colvarGalmelioSigeApp As New TableSchema.TableColumn(schema)
				colvarGalmelioSigeApp.ColumnName = "GalmelioSigeApp"
				colvarGalmelioSigeApp.DataType = DbType.String
				colvarGalmelioSigeApp.MaxLength = 0
				colvarGalmelioSigeApp.AutoIncrement = False
				colvarGalmelioSigeApp.IsNullable = True
				colvarGalmelioSigeApp.IsPrimaryKey = False
				colvarGalmelioSigeApp.IsForeignKey = False
				colvarGalmelioSigeApp.IsReadOnly = False
				schema.Columns.Add(colvarGalmelioSigeApp)

				' ID is an ordinary nullable Int32, neither key nor auto-incremented, so it gets a
				' value only through its property. LoadByKey never uses it.
				Dim colvarID As New TableSchema.TableColumn(schema)
				colvarID.ColumnName = "ID"
				colvarID.DataType = DbType.Int32
				colvarID.MaxLength = 0
				colvarID.AutoIncrement = False
				colvarID.IsNullable = True
				colvarID.IsPrimaryKey = False
				colvarID.IsForeignKey = False
				colvarID.IsReadOnly = False
				schema.Columns.Add(colvarID)

				' IDParentesco and IDRelacao carry no foreign-key metadata, unlike
				' FK_Area_Seriacao in the other table, so the schema records no related table for
				' them.
				Dim colvarIDParentesco As New TableSchema.TableColumn(schema)
				colvarIDParentesco.ColumnName = "IDParentesco"
				colvarIDParentesco.DataType = DbType.Int32
				colvarIDParentesco.MaxLength = 0
				colvarIDParentesco.AutoIncrement = False
				colvarIDParentesco.IsNullable = True
				colvarIDParentesco.IsPrimaryKey = False
				colvarIDParentesco.IsForeignKey = False
				colvarIDParentesco.IsReadOnly = False
				schema.Columns.Add(colvarIDParentesco)

				Dim colvarIDRelacao As New TableSchema.TableColumn(schema)
				colvarIDRelacao.ColumnName = "IDRelacao"
				colvarIDRelacao.DataType = DbType.Int32
				colvarIDRelacao.MaxLength = 0
				colvarIDRelacao.AutoIncrement = False
				colvarIDRelacao.IsNullable = True
				colvarIDRelacao.IsPrimaryKey = False
				colvarIDRelacao.IsForeignKey = False
				colvarIDRelacao.IsReadOnly = False
				schema.Columns.Add(colvarIDRelacao)

				Dim colvarInovarSigeApp As New TableSchema.TableColumn(schema)
				colvarInovarSigeApp.ColumnName = "InovarSigeApp"
				colvarInovarSigeApp.DataType = DbType.String
				colvarInovarSigeApp.MaxLength = 0
				colvarInovarSigeApp.AutoIncrement = False
				colvarInovarSigeApp.IsNullable = True
				colvarInovarSigeApp.IsPrimaryKey = False
				colvarInovarSigeApp.IsForeignKey = False
				colvarInovarSigeApp.IsReadOnly = False
				schema.Columns.Add(colvarInovarSigeApp)

				Dim colvarIsEE As New TableSchema.TableColumn(schema)
				colvarIsEE.ColumnName = "IsEE"
				colvarIsEE.DataType = DbType.Boolean
				colvarIsEE.MaxLength = 0
				colvarIsEE.AutoIncrement = False
				colvarIsEE.IsNullable = True
				colvarIsEE.IsPrimaryKey = False
				colvarIsEE.IsForeignKey = False
				colvarIsEE.IsReadOnly = False
				schema.Columns.Add(colvarIsEE)

				Dim colvarLogin As New TableSchema.TableColumn(schema)
				colvarLogin.ColumnName = "Login"
				colvarLogin.DataType = DbType.String
				colvarLogin.MaxLength = 0
				colvarLogin.AutoIncrement = False
				colvarLogin.IsNullable = True
				colvarLogin.IsPrimaryKey = False
				colvarLogin.IsForeignKey = False
				colvarLogin.IsReadOnly = False
				schema.Columns.Add(colvarLogin)

				Dim colvarMesmaInfoEEApp As New TableSchema.TableColumn(schema)
				colvarMesmaInfoEEApp.ColumnName = "MesmaInfoEEApp"
				colvarMesmaInfoEEApp.DataType = DbType.Boolean
				colvarMesmaInfoEEApp.MaxLength = 0
				colvarMesmaInfoEEApp.AutoIncrement = False
				colvarMesmaInfoEEApp.IsNullable = True
				colvarMesmaInfoEEApp.IsPrimaryKey = False
				colvarMesmaInfoEEApp.IsForeignKey = False
				colvarMesmaInfoEEApp.IsReadOnly = False
				schema.Columns.Add(colvarMesmaInfoEEApp)

				Dim colvarMesmaInfoEEConsulta As New TableSchema.TableColumn(schema)
				colvarMesmaInfoEEConsulta.ColumnName = "MesmaInfoEEConsulta"
				colvarMesmaInfoEEConsulta.DataType = DbType.Boolean
				colvarMesmaInfoEEConsulta.MaxLength = 0
				colvarMesmaInfoEEConsulta.AutoIncrement = False
				colvarMesmaInfoEEConsulta.IsNullable = True
				colvarMesmaInfoEEConsulta.IsPrimaryKey = False
				colvarMesmaInfoEEConsulta.IsForeignKey = False
				colvarMesmaInfoEEConsulta.IsReadOnly = False
				schema.Columns.Add(colvarMesmaInfoEEConsulta)

				' Parentesco is a String column kept separately from the integer IDParentesco. The
				' schema holds no link between them, so updating one leaves the other as it was.
				Dim colvarParentesco As New TableSchema.TableColumn(schema)
				colvarParentesco.ColumnName = "Parentesco"
				colvarParentesco.DataType = DbType.String
				colvarParentesco.MaxLength = 0
				colvarParentesco.AutoIncrement = False
				colvarParentesco.IsNullable = True
				colvarParentesco.IsPrimaryKey = False
				colvarParentesco.IsForeignKey = False
				colvarParentesco.IsReadOnly = False
				schema.Columns.Add(colvarParentesco)

				Dim colvarPassword As New TableSchema.TableColumn(schema)
				colvarPassword.ColumnName = "Password"
				colvarPassword.DataType = DbType.String
				colvarPassword.MaxLength = 0
				colvarPassword.AutoIncrement = False
				colvarPassword.IsNullable = True
				colvarPassword.IsPrimaryKey = False
				colvarPassword.IsForeignKey = False
				colvarPassword.IsReadOnly = False
				schema.Columns.Add(colvarPassword)

				' Despite its prefix, PK_EE is flagged neither primary nor foreign key; to the
				' schema it is a plain nullable Int32.
				Dim colvarPK_EE As New TableSchema.TableColumn(schema)
				colvarPK_EE.ColumnName = "PK_EE"
				colvarPK_EE.DataType = DbType.Int32
				colvarPK_EE.MaxLength = 0
				colvarPK_EE.AutoIncrement = False
				colvarPK_EE.IsNullable = True
				colvarPK_EE.IsPrimaryKey = False
				colvarPK_EE.IsForeignKey = False
				colvarPK_EE.IsReadOnly = False
				schema.Columns.Add(colvarPK_EE)

				Dim colvarPodeConsultarApp As New TableSchema.TableColumn(schema)
				colvarPodeConsultarApp.ColumnName = "PodeConsultarApp"
				colvarPodeConsultarApp.DataType = DbType.Boolean
				colvarPodeConsultarApp.MaxLength = 0
				colvarPodeConsultarApp.AutoIncrement = False
				colvarPodeConsultarApp.IsNullable = True
				colvarPodeConsultarApp.IsPrimaryKey = False
				colvarPodeConsultarApp.IsForeignKey = False
				colvarPodeConsultarApp.IsReadOnly = False
				schema.Columns.Add(colvarPodeConsultarApp)

				Dim colvarPodeConsultarConsulta As New TableSchema.TableColumn(schema)
				colvarPodeConsultarConsulta.ColumnName = "PodeConsultarConsulta"
				colvarPodeConsultarConsulta.DataType = DbType.Boolean
				colvarPodeConsultarConsulta.MaxLength = 0
				colvarPodeConsultarConsulta.AutoIncrement = False
				colvarPodeConsultarConsulta.IsNullable = True
				colvarPodeConsultarConsulta.IsPrimaryKey = False
				colvarPodeConsultarConsulta.IsForeignKey = False
				colvarPodeConsultarConsulta.IsReadOnly = False
				schema.Columns.Add(colvarPodeConsultarConsulta)

				' PodeJustificarFaltasApp is typed String, although the similarly named
				' PodeConsultarApp is Boolean. Its property therefore has no HasValue companion
				' and takes text rather than a flag.
				Dim colvarPodeJustificarFaltasApp As New TableSchema.TableColumn(schema)
				colvarPodeJustificarFaltasApp.ColumnName = "PodeJustificarFaltasApp"
				colvarPodeJustificarFaltasApp.DataType = DbType.String
				colvarPodeJustificarFaltasApp.MaxLength = 0
				colvarPodeJustificarFaltasApp.AutoIncrement = False
				colvarPodeJustificarFaltasApp.IsNullable = True
				colvarPodeJustificarFaltasApp.IsPrimaryKey = False
				colvarPodeJustificarFaltasApp.IsForeignKey = False
				colvarPodeJustificarFaltasApp.IsReadOnly = False
				schema.Columns.Add(colvarPodeJustificarFaltasApp)

				Dim colvarPodeJustificarFaltasConsulta As New TableSchema.TableColumn(schema)
				colvarPodeJustificarFaltasConsulta.ColumnName = "PodeJustificarFaltasConsulta"
				colvarPodeJustificarFaltasConsulta.DataType = DbType.String
				colvarPodeJustificarFaltasConsulta.MaxLength = 0
				colvarPodeJustificarFaltasConsulta.AutoIncrement = False
				colvarPodeJustificarFaltasConsulta.IsNullable = True
				colvarPodeJustificarFaltasConsulta.IsPrimaryKey = False
				colvarPodeJustificarFaltasConsulta.IsForeignKey = False
				colvarPodeJustificarFaltasConsulta.IsReadOnly = False
				schema.Columns.Add(colvarPodeJustificarFaltasConsulta)

				' Processo is stored as text, not a number, so values keep whatever leading zeros
				' or letters they are given.
				Dim colvarProcesso As New TableSchema.TableColumn(schema)
				colvarProcesso.ColumnName = "Processo"
				colvarProcesso.DataType = DbType.String
				colvarProcesso.MaxLength = 0
				colvarProcesso.AutoIncrement = False
				colvarProcesso.IsNullable = True
				colvarProcesso.IsPrimaryKey = False
				colvarProcesso.IsForeignKey = False
				colvarProcesso.IsReadOnly = False
				schema.Columns.Add(colvarProcesso)

				Dim colvarRecebeInfoEE As New TableSchema.TableColumn(schema)
				colvarRecebeInfoEE.ColumnName = "RecebeInfoEE"
				colvarRecebeInfoEE.DataType = DbType.Boolean
				colvarRecebeInfoEE.MaxLength = 0
				colvarRecebeInfoEE.AutoIncrement = False
				colvarRecebeInfoEE.IsNullable = True
				colvarRecebeInfoEE.IsPrimaryKey = False
				colvarRecebeInfoEE.IsForeignKey = False
				colvarRecebeInfoEE.IsReadOnly = False
				schema.Columns.Add(colvarRecebeInfoEE)

				' RecebeMenssagensApp and RecebeMenssagensConsulta are String columns, while
				' RecebeInfoEE is Boolean. The property types below follow these DataType
				' settings.
				Dim colvarRecebeMenssagensApp As New TableSchema.TableColumn(schema)
				colvarRecebeMenssagensApp.ColumnName = "RecebeMenssagensApp"
				colvarRecebeMenssagensApp.DataType = DbType.String
				colvarRecebeMenssagensApp.MaxLength = 0
				colvarRecebeMenssagensApp.AutoIncrement = False
				colvarRecebeMenssagensApp.IsNullable = True
				colvarRecebeMenssagensApp.IsPrimaryKey = False
				colvarRecebeMenssagensApp.IsForeignKey = False
				colvarRecebeMenssagensApp.IsReadOnly = False
				schema.Columns.Add(colvarRecebeMenssagensApp)

				Dim colvarRecebeMenssagensConsulta As New TableSchema.TableColumn(schema)
				colvarRecebeMenssagensConsulta.ColumnName = "RecebeMenssagensConsulta"
				colvarRecebeMenssagensConsulta.DataType = DbType.String
				colvarRecebeMenssagensConsulta.MaxLength = 0
				colvarRecebeMenssagensConsulta.AutoIncrement = False
				colvarRecebeMenssagensConsulta.IsNullable = True
				colvarRecebeMenssagensConsulta.IsPrimaryKey = False
				colvarRecebeMenssagensConsulta.IsForeignKey = False
				colvarRecebeMenssagensConsulta.IsReadOnly = False
				schema.Columns.Add(colvarRecebeMenssagensConsulta)

				' SaltedHash is added last, so its typed accessor uses index 24, and the table has
				' 25 columns in all.
				Dim colvarSaltedHash As New TableSchema.TableColumn(schema)
				colvarSaltedHash.ColumnName = "SaltedHash"
				colvarSaltedHash.DataType = DbType.String
				colvarSaltedHash.MaxLength = 0
				colvarSaltedHash.AutoIncrement = False
				colvarSaltedHash.IsNullable = True
				colvarSaltedHash.IsPrimaryKey = False
				colvarSaltedHash.IsForeignKey = False
				colvarSaltedHash.IsReadOnly = False
				schema.Columns.Add(colvarSaltedHash)

				' BaseSchema is set before AddSchema, so the Schema property and the
				' initialization guard already see the finished table. AddSchema then makes
				' U_UtilizadorExterno resolvable by name through the provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("U_UtilizadorExterno", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Goes through the Schema property, not BaseSchema, so a query can be created before
			' any UtilizadorExterno has been constructed.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_UtilizadorExterno")> _
		Public Property Pk_UtilizadorExterno() As Integer
			Get
				' Read as a plain Integer with no NULL check, matching the schema's non-nullable,
				' AutoIncrement key column.
				Return GetColumnValue(Of Integer)(Columns.Pk_UtilizadorExterno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_UtilizadorExterno, value)
			End Set
		End Property

		<XmlAttribute("Ativo")> _
		Public Property Ativo() As Boolean
			Get
				' A NULL Ativo reads as False, the same as a stored False; AtivoHasValue is the
				' only way to tell the two apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Ativo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AtivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes False only when the column is currently NULL and
				' otherwise keeps the stored value: NULL then True gives False, while a stored
				' True then True stays True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo)
				If Not value Then
					SetColumnValue(Columns.Ativo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ativo, False)
				End If
			End Set
		End Property

		<XmlAttribute("FaturacaoApp")> _
		Public Property FaturacaoApp() As String
			Get
				' String columns get no HasValue companion and no substitute value. The getter
				' hands back GetColumnValue's result unchanged, and the setter stores the given
				' string as is.
				Return GetColumnValue(Of String)(Columns.FaturacaoApp)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FaturacaoApp, value)
			End Set
		End Property

		<XmlAttribute("FaturacaoConsulta")> _
		Public Property FaturacaoConsulta() As String
			Get
				Return GetColumnValue(Of String)(Columns.FaturacaoConsulta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FaturacaoConsulta, value)
			End Set
		End Property

		<XmlAttribute("GalmelioSigeApp")> _
		Public Property GalmelioSigeApp() As String
			Get
				Return GetColumnValue(Of String)(Columns.GalmelioSigeApp)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.GalmelioSigeApp, value)
			End Set
		End Property

		<XmlAttribute("ID")> _
		Public Property ID() As Integer
			Get
				' NULL maps to 0, so a record with no ID and one with ID 0 read the same here;
				' IDHasValue distinguishes them.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ID)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ID, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ID) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Turning HasValue on never overwrites data: with ID = 12, setting IDHasValue =
				' True keeps 12, and with ID NULL it stores 0. Turning it off stores NULL whatever
				' the current value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ID)
				If Not value Then
					SetColumnValue(Columns.ID, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ID, 0)
				End If
			End Set
		End Property

		<XmlAttribute("IDParentesco")> _
		Public Property IDParentesco() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDParentesco)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' The Integer setter cannot store NULL; clearing IDParentesco goes through
				' IDParentescoHasValue = False.
				SetColumnValue(Columns.IDParentesco, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDParentescoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDParentesco) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDParentesco)
				If Not value Then
					SetColumnValue(Columns.IDParentesco, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDParentesco, 0)
				End If
			End Set
		End Property

		<XmlAttribute("IDRelacao")> _
		Public Property IDRelacao() As Integer
			Get
				' IDRelacao uses the same NULL-to-0 mapping as ID and IDParentesco; check
				' IDRelacaoHasValue before treating 0 as a real value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDRelacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDRelacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDRelacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDRelacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDRelacao)
				If Not value Then
					SetColumnValue(Columns.IDRelacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDRelacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("InovarSigeApp")> _
		Public Property InovarSigeApp() As String
			Get
				Return GetColumnValue(Of String)(Columns.InovarSigeApp)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.InovarSigeApp, value)
			End Set
		End Property

		<XmlAttribute("IsEE")> _
		Public Property IsEE() As Boolean
			Get
				' NULL reads as False here, so IsEE alone cannot show whether the flag was ever
				' stored; IsEEHasValue can.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.IsEE)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.IsEE, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IsEEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.IsEE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.IsEE)
				If Not value Then
					SetColumnValue(Columns.IsEE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IsEE, False)
				End If
			End Set
		End Property

		<XmlAttribute("Login")> _
		Public Property Login() As String
			Get
				Return GetColumnValue(Of String)(Columns.Login)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Login, value)
			End Set
		End Property

		<XmlAttribute("MesmaInfoEEApp")> _
		Public Property MesmaInfoEEApp() As Boolean
			Get
				' MesmaInfoEEApp and MesmaInfoEEConsulta are independent nullable flags. Reading
				' one says nothing about the other, and each reads as False when NULL.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MesmaInfoEEApp)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MesmaInfoEEApp, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MesmaInfoEEAppHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MesmaInfoEEApp) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MesmaInfoEEApp)
				If Not value Then
					SetColumnValue(Columns.MesmaInfoEEApp, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MesmaInfoEEApp, False)
				End If
			End Set
		End Property

		<XmlAttribute("MesmaInfoEEConsulta")> _
		Public Property MesmaInfoEEConsulta() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MesmaInfoEEConsulta)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MesmaInfoEEConsulta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MesmaInfoEEConsultaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MesmaInfoEEConsulta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same rule as the other HasValue setters: False clears to NULL, and
				' True fills only a NULL with False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MesmaInfoEEConsulta)
				If Not value Then
					SetColumnValue(Columns.MesmaInfoEEConsulta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MesmaInfoEEConsulta, False)
				End If
			End Set
		End Property

		<XmlAttribute("Parentesco")> _
		Public Property Parentesco() As String
			Get
				Return GetColumnValue(Of String)(Columns.Parentesco)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Parentesco, value)
			End Set
		End Property

		<XmlAttribute("Password")> _
		Public Property Password() As String
			Get
				' Password and SaltedHash are separate String columns; nothing in this class
				' derives one from the other or keeps them in step.
				Return GetColumnValue(Of String)(Columns.Password)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Password, value)
			End Set
		End Property

		<XmlAttribute("PK_EE")> _
		Public Property PK_EE() As Integer
			Get
				' PK_EE maps NULL to 0 like the other nullable integers. Its prefix does not make
				' it a key for loading.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PK_EE)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.PK_EE, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PK_EEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.PK_EE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PK_EE)
				If Not value Then
					SetColumnValue(Columns.PK_EE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PK_EE, 0)
				End If
			End Set
		End Property

		<XmlAttribute("PodeConsultarApp")> _
		Public Property PodeConsultarApp() As Boolean
			Get
				' PodeConsultarApp reads NULL as False, so an unset flag and an explicit False
				' look the same to callers.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeConsultarApp)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeConsultarApp, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PodeConsultarAppHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeConsultarApp) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True only replaces a NULL with False, so switching HasValue
				' on never sets PodeConsultarApp to True by itself.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeConsultarApp)
				If Not value Then
					SetColumnValue(Columns.PodeConsultarApp, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeConsultarApp, False)
				End If
			End Set
		End Property

		<XmlAttribute("PodeConsultarConsulta")> _
		Public Property PodeConsultarConsulta() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeConsultarConsulta)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeConsultarConsulta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PodeConsultarConsultaHasValue() As Boolean
			Get
				' Tests the stored value for NULL directly, so it is True even when
				' PodeConsultarConsulta holds False.
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeConsultarConsulta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeConsultarConsulta)
				If Not value Then
					SetColumnValue(Columns.PodeConsultarConsulta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeConsultarConsulta, False)
				End If
			End Set
		End Property

		<XmlAttribute("PodeJustificarFaltasApp")> _
		Public Property PodeJustificarFaltasApp() As String
			Get
				' Returned as text, not a Boolean, because the schema types this column as String.
				Return GetColumnValue(Of String)(Columns.PodeJustificarFaltasApp)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PodeJustificarFaltasApp, value)
			End Set
		End Property

		<XmlAttribute("PodeJustificarFaltasConsulta")> _
		Public Property PodeJustificarFaltasConsulta() As String
			Get
				Return GetColumnValue(Of String)(Columns.PodeJustificarFaltasConsulta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PodeJustificarFaltasConsulta, value)
			End Set
		End Property

		<XmlAttribute("Processo")> _
		Public Property Processo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Processo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Processo, value)
			End Set
		End Property

		<XmlAttribute("RecebeInfoEE")> _
		Public Property RecebeInfoEE() As Boolean
			Get
				' RecebeInfoEE is the Boolean one among the Recebe columns; NULL reads as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RecebeInfoEE)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RecebeInfoEE, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RecebeInfoEEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RecebeInfoEE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RecebeInfoEE)
				If Not value Then
					SetColumnValue(Columns.RecebeInfoEE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RecebeInfoEE, False)
				End If
			End Set
		End Property

		<XmlAttribute("RecebeMenssagensApp")> _
		Public Property RecebeMenssagensApp() As String
			Get
				' Unlike RecebeInfoEE this is text, so callers compare strings rather than test a
				' flag.
				Return GetColumnValue(Of String)(Columns.RecebeMenssagensApp)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.RecebeMenssagensApp, value)
			End Set
		End Property

		<XmlAttribute("RecebeMenssagensConsulta")> _
		Public Property RecebeMenssagensConsulta() As String
			Get
				Return GetColumnValue(Of String)(Columns.RecebeMenssagensConsulta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.RecebeMenssagensConsulta, value)
			End Set
		End Property

		<XmlAttribute("SaltedHash")> _
		Public Property SaltedHash() As String
			Get
				' XML serialization writes this value under the SaltedHash attribute name given by
				' the XmlAttribute above.
				Return GetColumnValue(Of String)(Columns.SaltedHash)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SaltedHash, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed accessors index Schema.Columns by position: 0 is the key, followed by the
		''' alphabetical order of the Add calls. Adding or reordering columns in GetTableSchema
		''' shifts every later index, so these numbers must change with it.
		''' </summary>
		Public Shared ReadOnly Property Pk_UtilizadorExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AtivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FaturacaoAppColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property FaturacaoConsultaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property GalmelioSigeAppColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property IDColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property IDParentescoColumn() As TableSchema.TableColumn
			Get
				' Accessors like this one go through Schema, so they build the table definition on
				' first use if no instance has done so yet.
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property IDRelacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property InovarSigeAppColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property IsEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property LoginColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property MesmaInfoEEAppColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property MesmaInfoEEConsultaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property ParentescoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property PasswordColumn() As TableSchema.TableColumn
			Get
				' Index 14 is Password only because it is the fifteenth column added; the accessor
				' does not look the name up.
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property PK_EEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property PodeConsultarAppColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property PodeConsultarConsultaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property PodeJustificarFaltasAppColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property PodeJustificarFaltasConsultaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property ProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property RecebeInfoEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property RecebeMenssagensAppColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property RecebeMenssagensConsultaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property SaltedHashColumn() As TableSchema.TableColumn
			Get
				' Index 24 is the last of the 25 columns added in GetTableSchema.
				Return Schema.Columns(24)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Visual Basic demands at least one instance member in a structure. This field
			''' satisfies that rule, and the shared fields carry the actual names.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Each shared string must equal a ColumnName set in GetTableSchema, because every
			''' property passes these strings to GetColumnValue and SetColumnValue.
			''' </summary>
			Public Shared Pk_UtilizadorExterno As String = "PK_UtilizadorExterno"
			Public Shared Ativo As String = "Ativo"
			Public Shared FaturacaoApp As String = "FaturacaoApp"
			Public Shared FaturacaoConsulta As String = "FaturacaoConsulta"
			Public Shared GalmelioSigeApp As String = "GalmelioSigeApp"
			Public Shared ID As String = "ID"
			Public Shared IDParentesco As String = "IDParentesco"
			Public Shared IDRelacao As String = "IDRelacao"
			Public Shared InovarSigeApp As String = "InovarSigeApp"
			Public Shared IsEE As String = "IsEE"
			Public Shared Login As String = "Login"
			Public Shared MesmaInfoEEApp As String = "MesmaInfoEEApp"
			Public Shared MesmaInfoEEConsulta As String = "MesmaInfoEEConsulta"
			Public Shared Parentesco As String = "Parentesco"
			Public Shared Password As String = "Password"
			Public Shared PK_EE As String = "PK_EE"
			Public Shared PodeConsultarApp As String = "PodeConsultarApp"
			Public Shared PodeConsultarConsulta As String = "PodeConsultarConsulta"
			Public Shared PodeJustificarFaltasApp As String = "PodeJustificarFaltasApp"
			Public Shared PodeJustificarFaltasConsulta As String = "PodeJustificarFaltasConsulta"
			Public Shared Processo As String = "Processo"
			Public Shared RecebeInfoEE As String = "RecebeInfoEE"
			Public Shared RecebeMenssagensApp As String = "RecebeMenssagensApp"
			Public Shared RecebeMenssagensConsulta As String = "RecebeMenssagensConsulta"
			''' <summary>
			''' These are writable shared fields rather than constants. Every property reads them on
			''' each call, so they must keep these values.
			''' </summary>
			Public Shared SaltedHash As String = "SaltedHash"
		End Structure
#End Region
	End Class
End Namespace
