Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the E_SMSEnviado table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SMSEnviado
		Inherits ActiveRecord(Of SMSEnviado)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an empty record for inserting. The schema is registered first, defaults are
		''' applied, and then MarkNew makes a later save insert a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, no defaults of either kind are applied. With True,
		''' ForceDefaults replaces SetDefaults. MarkNew runs in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults. It is called only after SetSQLProps, because defaults need the
		''' registered columns.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_SMSEnviado equals keyID, after defaults are applied. The record
		''' is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column and value. columnName must be a database name from Columns. For
		''' example, New(Columns.Fk_Turma, 7) passes "FK_Turma".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property go through here, so the schema exists before
		''' any column is touched.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily. The typed column properties and CreateQuery rely on this
		''' accessor, so they work before any record has been constructed.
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
		''' Describes E_SMSEnviado's sixteen columns once, guarded by IsSchemaInitialized. Nothing
		''' in this class creates the table; the schema only describes it. The order of the Add
		''' calls sets the indexes used by the typed column properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The identification provider is used here and in the AddSchema call at the end,
				' so the schema is built for the same provider it is registered with.
				Dim schema As New TableSchema.Table("E_SMSEnviado", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key. AutoIncrement True means the database supplies the value on
				' insert.
				Dim colvarPk_SMSEnviado As New TableSchema.TableColumn(schema)
				colvarPk_SMSEnviado.ColumnName = "PK_SMSEnviado"
				colvarPk_SMSEnviado.DataType = DbType.Int32
				colvarPk_SMSEnviado.MaxLength = 0
				colvarPk_SMSEnviado.AutoIncrement = True
				colvarPk_SMSEnviado.IsNullable = False
				colvarPk_SMSEnviado.IsPrimaryKey = True
				colvarPk_SMSEnviado.IsForeignKey = False
				colvarPk_SMSEnviado.IsReadOnly = False
				schema.Columns.Add(colvarPk_SMSEnviado)

				Dim colvarContaDeEnvio As New TableSchema.TableColumn(schema)
				colvarContaDeEnvio.ColumnName = "ContaDeEnvio"
				colvarContaDeEnvio.DataType = DbType.String
				colvarContaDeEnvio.MaxLength = 0
				colvarContaDeEnvio.AutoIncrement = False
				colvarContaDeEnvio.IsNullable = True
				colvarContaDeEnvio.IsPrimaryKey = False
				colvarContaDeEnvio.IsForeignKey = False
				colvarContaDeEnvio.IsReadOnly = False
				schema.Columns.Add(colvarContaDeEnvio)

				' A nullable DateTime column. The DataEnvio property maps its null to a fixed
				' date, as explained at that property.
				Dim colvarDataEnvio As New TableSchema.TableColumn(schema)
				colvarDataEnvio.ColumnName = "DataEnvio"
				colvarDataEnvio.DataType = DbType.DateTime
				colvarDataEnvio.MaxLength = 0
				colvarDataEnvio.AutoIncrement = False
				colvarDataEnvio.IsNullable = True
				colvarDataEnvio.IsPrimaryKey = False
				colvarDataEnvio.IsForeignKey = False
				colvarDataEnvio.IsReadOnly = False
				schema.Columns.Add(colvarDataEnvio)

				Dim colvarEnderecoIP As New TableSchema.TableColumn(schema)
				colvarEnderecoIP.ColumnName = "EnderecoIP"
				colvarEnderecoIP.DataType = DbType.String
				colvarEnderecoIP.MaxLength = 0
				colvarEnderecoIP.AutoIncrement = False
				colvarEnderecoIP.IsNullable = True
				colvarEnderecoIP.IsPrimaryKey = False
				colvarEnderecoIP.IsForeignKey = False
				colvarEnderecoIP.IsReadOnly = False
				schema.Columns.Add(colvarEnderecoIP)

				Dim colvarEnvioComSucesso As New TableSchema.TableColumn(schema)
				colvarEnvioComSucesso.ColumnName = "EnvioComSucesso"
				colvarEnvioComSucesso.DataType = DbType.Boolean
				colvarEnvioComSucesso.MaxLength = 0
				colvarEnvioComSucesso.AutoIncrement = False
				colvarEnvioComSucesso.IsNullable = True
				colvarEnvioComSucesso.IsPrimaryKey = False
				colvarEnvioComSucesso.IsForeignKey = False
				colvarEnvioComSucesso.IsReadOnly = False
				schema.Columns.Add(colvarEnvioComSucesso)

				' Unlike the other string and number columns, the five FK_ columns are flagged as
				' foreign keys and name the table they refer to. For example, FK_Aluno points to
				' D_Aluno.
				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				colvarFk_Aluno.ForeignKeyTableName = "D_Aluno"
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_EncarregadoEducacao As New TableSchema.TableColumn(schema)
				colvarFk_EncarregadoEducacao.ColumnName = "FK_EncarregadoEducacao"
				colvarFk_EncarregadoEducacao.DataType = DbType.Int32
				colvarFk_EncarregadoEducacao.MaxLength = 0
				colvarFk_EncarregadoEducacao.AutoIncrement = False
				colvarFk_EncarregadoEducacao.IsNullable = True
				colvarFk_EncarregadoEducacao.IsPrimaryKey = False
				colvarFk_EncarregadoEducacao.IsForeignKey = True
				colvarFk_EncarregadoEducacao.IsReadOnly = False
				colvarFk_EncarregadoEducacao.ForeignKeyTableName = "D_EncarregadoEducacao"
				schema.Columns.Add(colvarFk_EncarregadoEducacao)

				Dim colvarFk_ProfessorEnviou As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorEnviou.ColumnName = "FK_ProfessorEnviou"
				colvarFk_ProfessorEnviou.DataType = DbType.Int32
				colvarFk_ProfessorEnviou.MaxLength = 0
				colvarFk_ProfessorEnviou.AutoIncrement = False
				colvarFk_ProfessorEnviou.IsNullable = True
				colvarFk_ProfessorEnviou.IsPrimaryKey = False
				colvarFk_ProfessorEnviou.IsForeignKey = True
				colvarFk_ProfessorEnviou.IsReadOnly = False
				' The table name is given exactly as written here. It is not derived from the
				' column name by any code in this class.
				colvarFk_ProfessorEnviou.ForeignKeyTableName = "D_ProfessorEnviou"
				schema.Columns.Add(colvarFk_ProfessorEnviou)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "D_Turma"
				schema.Columns.Add(colvarFk_Turma)

				Dim colvarFk_Utilizador As New TableSchema.TableColumn(schema)
				colvarFk_Utilizador.ColumnName = "FK_Utilizador"
				colvarFk_Utilizador.DataType = DbType.Int32
				colvarFk_Utilizador.MaxLength = 0
				colvarFk_Utilizador.AutoIncrement = False
				colvarFk_Utilizador.IsNullable = True
				colvarFk_Utilizador.IsPrimaryKey = False
				colvarFk_Utilizador.IsForeignKey = True
				colvarFk_Utilizador.IsReadOnly = False
				colvarFk_Utilizador.ForeignKeyTableName = "D_Utilizador"
				schema.Columns.Add(colvarFk_Utilizador)

				Dim colvarMensagem As New TableSchema.TableColumn(schema)
				colvarMensagem.ColumnName = "Mensagem"
				colvarMensagem.DataType = DbType.String
				colvarMensagem.MaxLength = 0
				colvarMensagem.AutoIncrement = False
				colvarMensagem.IsNullable = True
				colvarMensagem.IsPrimaryKey = False
				colvarMensagem.IsForeignKey = False
				colvarMensagem.IsReadOnly = False
				schema.Columns.Add(colvarMensagem)

				Dim colvarNIFProfessorEnviou As New TableSchema.TableColumn(schema)
				colvarNIFProfessorEnviou.ColumnName = "NIFProfessorEnviou"
				colvarNIFProfessorEnviou.DataType = DbType.String
				colvarNIFProfessorEnviou.MaxLength = 0
				colvarNIFProfessorEnviou.AutoIncrement = False
				colvarNIFProfessorEnviou.IsNullable = True
				colvarNIFProfessorEnviou.IsPrimaryKey = False
				colvarNIFProfessorEnviou.IsForeignKey = False
				colvarNIFProfessorEnviou.IsReadOnly = False
				schema.Columns.Add(colvarNIFProfessorEnviou)

				Dim colvarNomeDestinatario As New TableSchema.TableColumn(schema)
				colvarNomeDestinatario.ColumnName = "NomeDestinatario"
				colvarNomeDestinatario.DataType = DbType.String
				colvarNomeDestinatario.MaxLength = 0
				colvarNomeDestinatario.AutoIncrement = False
				colvarNomeDestinatario.IsNullable = True
				colvarNomeDestinatario.IsPrimaryKey = False
				colvarNomeDestinatario.IsForeignKey = False
				colvarNomeDestinatario.IsReadOnly = False
				schema.Columns.Add(colvarNomeDestinatario)

				Dim colvarNumeroEnvio As New TableSchema.TableColumn(schema)
				colvarNumeroEnvio.ColumnName = "NumeroEnvio"
				colvarNumeroEnvio.DataType = DbType.Int32
				colvarNumeroEnvio.MaxLength = 0
				colvarNumeroEnvio.AutoIncrement = False
				colvarNumeroEnvio.IsNullable = True
				colvarNumeroEnvio.IsPrimaryKey = False
				colvarNumeroEnvio.IsForeignKey = False
				colvarNumeroEnvio.IsReadOnly = False
				schema.Columns.Add(colvarNumeroEnvio)

				Dim colvarPrograma As New TableSchema.TableColumn(schema)
				colvarPrograma.ColumnName = "Programa"
				colvarPrograma.DataType = DbType.String
				colvarPrograma.MaxLength = 0
				colvarPrograma.AutoIncrement = False
				colvarPrograma.IsNullable = True
				colvarPrograma.IsPrimaryKey = False
				colvarPrograma.IsForeignKey = False
				colvarPrograma.IsReadOnly = False
				schema.Columns.Add(colvarPrograma)

				Dim colvarTipoUtilizador As New TableSchema.TableColumn(schema)
				colvarTipoUtilizador.ColumnName = "TipoUtilizador"
				colvarTipoUtilizador.DataType = DbType.String
				colvarTipoUtilizador.MaxLength = 0
				colvarTipoUtilizador.AutoIncrement = False
				colvarTipoUtilizador.IsNullable = True
				colvarTipoUtilizador.IsPrimaryKey = False
				colvarTipoUtilizador.IsForeignKey = False
				colvarTipoUtilizador.IsReadOnly = False
				schema.Columns.Add(colvarTipoUtilizador)

				' Once BaseSchema is assigned, the Schema property stops calling SetSQLProps, so
				' the column list is built only on the first call.
				BaseSchema = schema
				' Registers the schema with the identification provider under E_SMSEnviado, so
				' provider-level lookups of that table find these columns.
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("E_SMSEnviado", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over E_SMSEnviado on each call. Reading Schema builds the schema
		''' first when needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Identity key, assigned by the database when a new record is inserted.
		''' </summary>
		<XmlAttribute("Pk_SMSEnviado")> _
		Public Property Pk_SMSEnviado() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_SMSEnviado)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SMSEnviado, value)
			End Set
		End Property

		<XmlAttribute("ContaDeEnvio")> _
		Public Property ContaDeEnvio() As String
			Get
				Return GetColumnValue(Of String)(Columns.ContaDeEnvio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ContaDeEnvio, value)
			End Set
		End Property

		''' <summary>
		''' Exposes a nullable column as a plain DateTime. A null reads as 1 January 1900, while the
		''' setter always stores the given date, never null. DataEnvioHasValue is the only way to
		''' tell whether the column is null.
		''' </summary>
		<XmlAttribute("DataEnvio")> _
		Public Property DataEnvio() As DateTime
			Get
				' The value is read as Nullable(Of DateTime) so that a database null arrives as
				' Nothing and can be replaced below, instead of being converted to a DateTime.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEnvio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEnvio, value)
			End Set
		End Property

		''' <summary>
		''' Hidden from XML because it is a view of DataEnvio, not a column of its own. Setting it
		''' to False stores null. Setting it to True on a null column stores 1 January 1900. Setting
		''' it to True when a date is present leaves that date unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataEnvioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEnvio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Worked example: the column holds null, so DataEnvio reads 1900-01-01 and
				' HasValue reads False. Setting HasValue to True stores 1900-01-01, and HasValue
				' now reads True while DataEnvio still reads 1900-01-01. Setting HasValue to False
				' stores null again. The date alone therefore cannot tell null from a stored
				' 1900-01-01.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEnvio)
				If Not value Then
					SetColumnValue(Columns.DataEnvio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEnvio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("EnderecoIP")> _
		Public Property EnderecoIP() As String
			Get
				Return GetColumnValue(Of String)(Columns.EnderecoIP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EnderecoIP, value)
			End Set
		End Property

		''' <summary>
		''' A nullable bit column exposed as Boolean. A null reads as False, the same as a stored
		''' False, so use EnvioComSucessoHasValue when the difference matters. The setter always
		''' stores True or False.
		''' </summary>
		<XmlAttribute("EnvioComSucesso")> _
		Public Property EnvioComSucesso() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnvioComSucesso)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EnvioComSucesso, value)
			End Set
		End Property

		''' <summary>
		''' Setting this to False clears the column to null. Setting it to True on a null column
		''' stores False. A value already present is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property EnvioComSucessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EnvioComSucesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnvioComSucesso)
				If Not value Then
					SetColumnValue(Columns.EnvioComSucesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EnvioComSucesso, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A nullable foreign key exposed as Integer, with null read as 0. Assigning 0 stores the
		''' number 0, not null. After Fk_Aluno = 0, Fk_AlunoHasValue reads True. To store null, set
		''' Fk_AlunoHasValue to False.
		''' </summary>
		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		''' <summary>
		''' Reports whether FK_Aluno holds a value. Set to False, it stores null. Set to True on a
		''' null column, it stores 0. An existing value is left as it is.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same pattern as Fk_Aluno: a null FK_EncarregadoEducacao reads as 0, and only the
		''' HasValue companion can store null.
		''' </summary>
		<XmlAttribute("Fk_EncarregadoEducacao")> _
		Public Property Fk_EncarregadoEducacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncarregadoEducacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EncarregadoEducacao, value)
			End Set
		End Property

		''' <summary>
		''' Set to False, it clears FK_EncarregadoEducacao to null. Set to True on a null column, it
		''' stores 0. Otherwise nothing changes.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EncarregadoEducacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncarregadoEducacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncarregadoEducacao)
				If Not value Then
					SetColumnValue(Columns.Fk_EncarregadoEducacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EncarregadoEducacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. This key is separate from the string NIFProfessorEnviou column, and the
		''' class does not keep the two in step.
		''' </summary>
		<XmlAttribute("Fk_ProfessorEnviou")> _
		Public Property Fk_ProfessorEnviou() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorEnviou)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorEnviou, value)
			End Set
		End Property

		''' <summary>
		''' Clears FK_ProfessorEnviou to null when set to False. Stores 0 when set to True on a null
		''' column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorEnviouHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorEnviou) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorEnviou)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorEnviou, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorEnviou, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_Turma reads as 0. Check Fk_TurmaHasValue to tell a missing class from a stored
		''' 0.
		''' </summary>
		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		''' <summary>
		''' Set to False, it stores null in FK_Turma. Set to True on a null column, it stores 0. A
		''' present value stays.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_Utilizador reads as 0. The setter always writes the given number.
		''' </summary>
		<XmlAttribute("Fk_Utilizador")> _
		Public Property Fk_Utilizador() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Utilizador, value)
			End Set
		End Property

		''' <summary>
		''' Set to False, it stores null in FK_Utilizador. Set to True on a null column, it stores
		''' 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_UtilizadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If Not value Then
					SetColumnValue(Columns.Fk_Utilizador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Utilizador, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A plain nullable string: null passes through unchanged, with no substitute value.
		''' </summary>
		<XmlAttribute("Mensagem")> _
		Public Property Mensagem() As String
			Get
				Return GetColumnValue(Of String)(Columns.Mensagem)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Mensagem, value)
			End Set
		End Property

		<XmlAttribute("NIFProfessorEnviou")> _
		Public Property NIFProfessorEnviou() As String
			Get
				Return GetColumnValue(Of String)(Columns.NIFProfessorEnviou)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NIFProfessorEnviou, value)
			End Set
		End Property

		<XmlAttribute("NomeDestinatario")> _
		Public Property NomeDestinatario() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeDestinatario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeDestinatario, value)
			End Set
		End Property

		''' <summary>
		''' Unlike the keys, this is a plain nullable int with no foreign key. A null still reads as
		''' 0, and the setter always stores a number.
		''' </summary>
		<XmlAttribute("NumeroEnvio")> _
		Public Property NumeroEnvio() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroEnvio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroEnvio, value)
			End Set
		End Property

		''' <summary>
		''' Set to False, it clears NumeroEnvio to null. Set to True on a null column, it stores 0.
		''' An existing count is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroEnvioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroEnvio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroEnvio)
				If Not value Then
					SetColumnValue(Columns.NumeroEnvio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroEnvio, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Programa")> _
		Public Property Programa() As String
			Get
				Return GetColumnValue(Of String)(Columns.Programa)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Programa, value)
			End Set
		End Property

		<XmlAttribute("TipoUtilizador")> _
		Public Property TipoUtilizador() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoUtilizador)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoUtilizador, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column properties index Schema.Columns by the order of the Add calls. Example:
		''' Fk_AlunoColumn returns Columns(5) because FK_Aluno is the sixth column added, after
		''' PK_SMSEnviado, ContaDeEnvio, DataEnvio, EnderecoIP and EnvioComSucesso. Reordering
		''' GetTableSchema would change which column each property returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_SMSEnviadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ContaDeEnvioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataEnvioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property EnderecoIPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EnvioComSucessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EncarregadoEducacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorEnviouColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_UtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property MensagemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property NIFProfessorEnviouColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property NomeDestinatarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroEnvioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property ProgramaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Index 15 is the last of the sixteen columns added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property TipoUtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that every property passes to GetColumnValue and
		''' SetColumnValue. Because the strings follow the database casing, the member Fk_Utilizador
		''' holds "FK_Utilizador", and that is the spelling LoadByParam expects.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic Structure needs at least one instance member. No
			''' code here reads it.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_SMSEnviado As String = "PK_SMSEnviado"
			Public Shared ContaDeEnvio As String = "ContaDeEnvio"
			Public Shared DataEnvio As String = "DataEnvio"
			Public Shared EnderecoIP As String = "EnderecoIP"
			Public Shared EnvioComSucesso As String = "EnvioComSucesso"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_EncarregadoEducacao As String = "FK_EncarregadoEducacao"
			Public Shared Fk_ProfessorEnviou As String = "FK_ProfessorEnviou"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Fk_Utilizador As String = "FK_Utilizador"
			Public Shared Mensagem As String = "Mensagem"
			Public Shared NIFProfessorEnviou As String = "NIFProfessorEnviou"
			Public Shared NomeDestinatario As String = "NomeDestinatario"
			Public Shared NumeroEnvio As String = "NumeroEnvio"
			Public Shared Programa As String = "Programa"
			Public Shared TipoUtilizador As String = "TipoUtilizador"
		End Structure
#End Region
	End Class
End Namespace
