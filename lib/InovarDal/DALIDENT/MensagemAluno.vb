Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_MensagemAluno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MensagemAluno
		Inherits ActiveRecord(Of MensagemAluno)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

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

		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_MensagemAluno", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_MensagemAluno As New TableSchema.TableColumn(schema)
				colvarPk_MensagemAluno.ColumnName = "PK_MensagemAluno"
				colvarPk_MensagemAluno.DataType = DbType.Int32
				colvarPk_MensagemAluno.MaxLength = 0
				colvarPk_MensagemAluno.AutoIncrement = True
				colvarPk_MensagemAluno.IsNullable = False
				colvarPk_MensagemAluno.IsPrimaryKey = True
				colvarPk_MensagemAluno.IsForeignKey = False
				colvarPk_MensagemAluno.IsReadOnly = False
				schema.Columns.Add(colvarPk_MensagemAluno)

				Dim colvarAnoLetivo As New TableSchema.TableColumn(schema)
				colvarAnoLetivo.ColumnName = "AnoLetivo"
				colvarAnoLetivo.DataType = DbType.Int32
				colvarAnoLetivo.MaxLength = 0
				colvarAnoLetivo.AutoIncrement = False
				colvarAnoLetivo.IsNullable = True
				colvarAnoLetivo.IsPrimaryKey = False
				colvarAnoLetivo.IsForeignKey = False
				colvarAnoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLetivo)

				Dim colvarAnotacao As New TableSchema.TableColumn(schema)
				colvarAnotacao.ColumnName = "Anotacao"
				colvarAnotacao.DataType = DbType.String
				colvarAnotacao.MaxLength = 0
				colvarAnotacao.AutoIncrement = False
				colvarAnotacao.IsNullable = True
				colvarAnotacao.IsPrimaryKey = False
				colvarAnotacao.IsForeignKey = False
				colvarAnotacao.IsReadOnly = False
				schema.Columns.Add(colvarAnotacao)

				Dim colvarAplicacaoOrigem As New TableSchema.TableColumn(schema)
				colvarAplicacaoOrigem.ColumnName = "AplicacaoOrigem"
				colvarAplicacaoOrigem.DataType = DbType.Int32
				colvarAplicacaoOrigem.MaxLength = 0
				colvarAplicacaoOrigem.AutoIncrement = False
				colvarAplicacaoOrigem.IsNullable = True
				colvarAplicacaoOrigem.IsPrimaryKey = False
				colvarAplicacaoOrigem.IsForeignKey = False
				colvarAplicacaoOrigem.IsReadOnly = False
				schema.Columns.Add(colvarAplicacaoOrigem)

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

				Dim colvarDestinatario_Fk_EncEdu As New TableSchema.TableColumn(schema)
				colvarDestinatario_Fk_EncEdu.ColumnName = "Destinatario_Fk_EncEdu"
				colvarDestinatario_Fk_EncEdu.DataType = DbType.String
				colvarDestinatario_Fk_EncEdu.MaxLength = 0
				colvarDestinatario_Fk_EncEdu.AutoIncrement = False
				colvarDestinatario_Fk_EncEdu.IsNullable = True
				colvarDestinatario_Fk_EncEdu.IsPrimaryKey = False
				colvarDestinatario_Fk_EncEdu.IsForeignKey = False
				colvarDestinatario_Fk_EncEdu.IsReadOnly = False
				schema.Columns.Add(colvarDestinatario_Fk_EncEdu)

				Dim colvarDestinatario_Fk_Parentesco As New TableSchema.TableColumn(schema)
				colvarDestinatario_Fk_Parentesco.ColumnName = "Destinatario_Fk_Parentesco"
				colvarDestinatario_Fk_Parentesco.DataType = DbType.String
				colvarDestinatario_Fk_Parentesco.MaxLength = 0
				colvarDestinatario_Fk_Parentesco.AutoIncrement = False
				colvarDestinatario_Fk_Parentesco.IsNullable = True
				colvarDestinatario_Fk_Parentesco.IsPrimaryKey = False
				colvarDestinatario_Fk_Parentesco.IsForeignKey = False
				colvarDestinatario_Fk_Parentesco.IsReadOnly = False
				schema.Columns.Add(colvarDestinatario_Fk_Parentesco)

				Dim colvarDestinatarioEmail As New TableSchema.TableColumn(schema)
				colvarDestinatarioEmail.ColumnName = "DestinatarioEmail"
				colvarDestinatarioEmail.DataType = DbType.String
				colvarDestinatarioEmail.MaxLength = 0
				colvarDestinatarioEmail.AutoIncrement = False
				colvarDestinatarioEmail.IsNullable = True
				colvarDestinatarioEmail.IsPrimaryKey = False
				colvarDestinatarioEmail.IsForeignKey = False
				colvarDestinatarioEmail.IsReadOnly = False
				schema.Columns.Add(colvarDestinatarioEmail)

				Dim colvarEmissorTipo As New TableSchema.TableColumn(schema)
				colvarEmissorTipo.ColumnName = "EmissorTipo"
				colvarEmissorTipo.DataType = DbType.String
				colvarEmissorTipo.MaxLength = 0
				colvarEmissorTipo.AutoIncrement = False
				colvarEmissorTipo.IsNullable = True
				colvarEmissorTipo.IsPrimaryKey = False
				colvarEmissorTipo.IsForeignKey = False
				colvarEmissorTipo.IsReadOnly = False
				schema.Columns.Add(colvarEmissorTipo)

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

				Dim colvarFk_ProfessorEnviou As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorEnviou.ColumnName = "FK_ProfessorEnviou"
				colvarFk_ProfessorEnviou.DataType = DbType.Int32
				colvarFk_ProfessorEnviou.MaxLength = 0
				colvarFk_ProfessorEnviou.AutoIncrement = False
				colvarFk_ProfessorEnviou.IsNullable = True
				colvarFk_ProfessorEnviou.IsPrimaryKey = False
				colvarFk_ProfessorEnviou.IsForeignKey = True
				colvarFk_ProfessorEnviou.IsReadOnly = False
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

				Dim colvarIdInterno As New TableSchema.TableColumn(schema)
				colvarIdInterno.ColumnName = "IdInterno"
				colvarIdInterno.DataType = DbType.Int32
				colvarIdInterno.MaxLength = 0
				colvarIdInterno.AutoIncrement = False
				colvarIdInterno.IsNullable = True
				colvarIdInterno.IsPrimaryKey = False
				colvarIdInterno.IsForeignKey = False
				colvarIdInterno.IsReadOnly = False
				schema.Columns.Add(colvarIdInterno)

				Dim colvarIdMensagemAgrupada As New TableSchema.TableColumn(schema)
				colvarIdMensagemAgrupada.ColumnName = "IdMensagemAgrupada"
				colvarIdMensagemAgrupada.DataType = DbType.Int32
				colvarIdMensagemAgrupada.MaxLength = 0
				colvarIdMensagemAgrupada.AutoIncrement = False
				colvarIdMensagemAgrupada.IsNullable = True
				colvarIdMensagemAgrupada.IsPrimaryKey = False
				colvarIdMensagemAgrupada.IsForeignKey = False
				colvarIdMensagemAgrupada.IsReadOnly = False
				schema.Columns.Add(colvarIdMensagemAgrupada)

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

				Dim colvarRecebida As New TableSchema.TableColumn(schema)
				colvarRecebida.ColumnName = "Recebida"
				colvarRecebida.DataType = DbType.String
				colvarRecebida.MaxLength = 0
				colvarRecebida.AutoIncrement = False
				colvarRecebida.IsNullable = True
				colvarRecebida.IsPrimaryKey = False
				colvarRecebida.IsForeignKey = False
				colvarRecebida.IsReadOnly = False
				schema.Columns.Add(colvarRecebida)

				Dim colvarRecebidaEm As New TableSchema.TableColumn(schema)
				colvarRecebidaEm.ColumnName = "RecebidaEm"
				colvarRecebidaEm.DataType = DbType.DateTime
				colvarRecebidaEm.MaxLength = 0
				colvarRecebidaEm.AutoIncrement = False
				colvarRecebidaEm.IsNullable = True
				colvarRecebidaEm.IsPrimaryKey = False
				colvarRecebidaEm.IsForeignKey = False
				colvarRecebidaEm.IsReadOnly = False
				schema.Columns.Add(colvarRecebidaEm)

				Dim colvarSubTitulo As New TableSchema.TableColumn(schema)
				colvarSubTitulo.ColumnName = "SubTitulo"
				colvarSubTitulo.DataType = DbType.String
				colvarSubTitulo.MaxLength = 0
				colvarSubTitulo.AutoIncrement = False
				colvarSubTitulo.IsNullable = True
				colvarSubTitulo.IsPrimaryKey = False
				colvarSubTitulo.IsForeignKey = False
				colvarSubTitulo.IsReadOnly = False
				schema.Columns.Add(colvarSubTitulo)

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

				Dim colvarTitulo As New TableSchema.TableColumn(schema)
				colvarTitulo.ColumnName = "Titulo"
				colvarTitulo.DataType = DbType.String
				colvarTitulo.MaxLength = 0
				colvarTitulo.AutoIncrement = False
				colvarTitulo.IsNullable = True
				colvarTitulo.IsPrimaryKey = False
				colvarTitulo.IsForeignKey = False
				colvarTitulo.IsReadOnly = False
				schema.Columns.Add(colvarTitulo)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_MensagemAluno", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MensagemAluno")> _
		Public Property Pk_MensagemAluno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MensagemAluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MensagemAluno, value)
			End Set
		End Property

		<XmlAttribute("AnoLetivo")> _
		Public Property AnoLetivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLetivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoLetivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If Not value Then
					SetColumnValue(Columns.AnoLetivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLetivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Anotacao")> _
		Public Property Anotacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Anotacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Anotacao, value)
			End Set
		End Property

		<XmlAttribute("AplicacaoOrigem")> _
		Public Property AplicacaoOrigem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AplicacaoOrigem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AplicacaoOrigemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If Not value Then
					SetColumnValue(Columns.AplicacaoOrigem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AplicacaoOrigem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataEnvio")> _
		Public Property DataEnvio() As DateTime
			Get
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

		<XmlIgnore()> _
		Public Property DataEnvioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEnvio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEnvio)
				If Not value Then
					SetColumnValue(Columns.DataEnvio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEnvio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Destinatario_Fk_EncEdu")> _
		Public Property Destinatario_Fk_EncEdu() As String
			Get
				Return GetColumnValue(Of String)(Columns.Destinatario_Fk_EncEdu)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Destinatario_Fk_EncEdu, value)
			End Set
		End Property

		<XmlAttribute("Destinatario_Fk_Parentesco")> _
		Public Property Destinatario_Fk_Parentesco() As String
			Get
				Return GetColumnValue(Of String)(Columns.Destinatario_Fk_Parentesco)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Destinatario_Fk_Parentesco, value)
			End Set
		End Property

		<XmlAttribute("DestinatarioEmail")> _
		Public Property DestinatarioEmail() As String
			Get
				Return GetColumnValue(Of String)(Columns.DestinatarioEmail)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DestinatarioEmail, value)
			End Set
		End Property

		<XmlAttribute("EmissorTipo")> _
		Public Property EmissorTipo() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmissorTipo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmissorTipo, value)
			End Set
		End Property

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

		<XmlAttribute("IdInterno")> _
		Public Property IdInterno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdInterno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdInterno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IdInternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdInterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdInterno)
				If Not value Then
					SetColumnValue(Columns.IdInterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdInterno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("IdMensagemAgrupada")> _
		Public Property IdMensagemAgrupada() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdMensagemAgrupada)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdMensagemAgrupada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IdMensagemAgrupadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdMensagemAgrupada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdMensagemAgrupada)
				If Not value Then
					SetColumnValue(Columns.IdMensagemAgrupada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdMensagemAgrupada, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Mensagem")> _
		Public Property Mensagem() As String
			Get
				Return GetColumnValue(Of String)(Columns.Mensagem)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Mensagem, value)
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

		<XmlAttribute("NIFProfessorEnviou")> _
		Public Property NIFProfessorEnviou() As String
			Get
				Return GetColumnValue(Of String)(Columns.NIFProfessorEnviou)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NIFProfessorEnviou, value)
			End Set
		End Property

		<XmlAttribute("Recebida")> _
		Public Property Recebida() As String
			Get
				Return GetColumnValue(Of String)(Columns.Recebida)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Recebida, value)
			End Set
		End Property

		<XmlAttribute("RecebidaEm")> _
		Public Property RecebidaEm() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.RecebidaEm)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.RecebidaEm, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RecebidaEmHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.RecebidaEm) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.RecebidaEm)
				If Not value Then
					SetColumnValue(Columns.RecebidaEm, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RecebidaEm, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("SubTitulo")> _
		Public Property SubTitulo() As String
			Get
				Return GetColumnValue(Of String)(Columns.SubTitulo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SubTitulo, value)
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

		<XmlAttribute("Titulo")> _
		Public Property Titulo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Titulo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Titulo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_MensagemAlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnotacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AplicacaoOrigemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataEnvioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Destinatario_Fk_EncEduColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Destinatario_Fk_ParentescoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DestinatarioEmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property EmissorTipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorEnviouColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_UtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property IdInternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property IdMensagemAgrupadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property MensagemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property NIFProfessorEnviouColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property RecebidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property RecebidaEmColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property SubTituloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property TipoUtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property TituloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MensagemAluno As String = "PK_MensagemAluno"
			Public Shared AnoLetivo As String = "AnoLetivo"
			Public Shared Anotacao As String = "Anotacao"
			Public Shared AplicacaoOrigem As String = "AplicacaoOrigem"
			Public Shared DataEnvio As String = "DataEnvio"
			Public Shared Destinatario_Fk_EncEdu As String = "Destinatario_Fk_EncEdu"
			Public Shared Destinatario_Fk_Parentesco As String = "Destinatario_Fk_Parentesco"
			Public Shared DestinatarioEmail As String = "DestinatarioEmail"
			Public Shared EmissorTipo As String = "EmissorTipo"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_ProfessorEnviou As String = "FK_ProfessorEnviou"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Fk_Utilizador As String = "FK_Utilizador"
			Public Shared IdInterno As String = "IdInterno"
			Public Shared IdMensagemAgrupada As String = "IdMensagemAgrupada"
			Public Shared Mensagem As String = "Mensagem"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared NIFProfessorEnviou As String = "NIFProfessorEnviou"
			Public Shared Recebida As String = "Recebida"
			Public Shared RecebidaEm As String = "RecebidaEm"
			Public Shared SubTitulo As String = "SubTitulo"
			Public Shared TipoUtilizador As String = "TipoUtilizador"
			Public Shared Titulo As String = "Titulo"
		End Structure
#End Region
	End Class
End Namespace
