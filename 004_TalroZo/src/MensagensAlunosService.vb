' Stores and reads messages sent to pupils' guardians in the MensagemAluno table, and works out
' who may receive them. The read methods query that table, turn each record or data row into a
' MensagemAlunoApp, and then fill in the relationship text from the GetParentescos dictionary,
' since the converters leave it empty. To send, CreateMensagemMultiplosDestinatarios builds one
' unsaved message per distinct recipient email. SaveMensagem then saves each message first and
' sends the push notification only after that. The recipient builders join pupils, external-user
' relations, relationship types and guardian emails into AlunoEDestinatarios lists, for the
' basic-education and professional subsystems separately or for both together.
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Shared
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports InovarDal
Imports MatriculaEBTable = InovarDal.DALENSINOBASICO.Matricula
Imports TurmaEBTable = InovarDal.DALENSINOBASICO.Turma
Imports Prof = BriteRix.DAL

''' <summary>
''' Most members are Shared; SetMensagemRecebida, UnSetMensagemRecebida, MensagemJaEnviada and
''' SendMensagemFalta are instance members and need an object of this class.
''' </summary>
Public Class MensagensAlunosService

    ''' <summary>
    ''' Returns one entry per stored row of the grouped message, duplicates included. Pupil names
    ''' come from one batched lookup and relationship texts from GetParentescos. A pupil missing
    ''' from the name dictionary gives Nothing, and an unknown relationship id gives an empty
    ''' string.
    ''' </summary>
    Public Shared Function GetDestinatarios(idMensagemAgrupada As String) As List(Of DestinatarioParaMenu)
        Dim q As SqlQuery = CType(DB.Select(), SqlQuery).From(MensagemAluno.Schema).Where(MensagemAluno.Columns.IdMensagemAgrupada).IsEqualTo(idMensagemAgrupada)

        ' Null columns fall back to an empty email and to id 0, so the dictionary lookups below
        ' always get a key.
        Dim l = (From r As DataRow In q.ExecuteDataSet.Tables(0).Rows
                 Select New With {.DestinatarioEmail = r.Try(Of String)(MensagemAluno.Columns.DestinatarioEmail, ""), .Fk_Aluno = r.Try(MensagemAluno.Columns.Fk_Aluno, 0), .Destinatario_Fk_Parentesco = r.Try(MensagemAluno.Columns.Destinatario_Fk_Parentesco, 0)}).ToList

        ' Distinct makes the name lookup receive each pupil once; three rows for pupil 7 send a
        ' single 7.
        Dim idsAlunos = (From x In l
                         Select x.Fk_Aluno).Distinct

        Dim dictAlunos = TalroZo.EnsinoBasico.AlunoService.DaNomesPelosIDsAlunos(idsAlunos)
        Dim dictParentescos = GetParentescos()

        Dim aRet As New List(Of DestinatarioParaMenu)


        For Each x In l
            Dim d As New DestinatarioParaMenu
            d.Email = x.DestinatarioEmail
            d.Aluno = dictAlunos.Try(x.Fk_Aluno, Nothing)
            d.Parentesco = dictParentescos.Try(x.Destinatario_Fk_Parentesco, "")
            aRet.Add(d)
        Next

        Return aRet
    End Function

    ''' <summary>
    ''' Lists grouped messages sent between two days, one entry per group id, text, title, note and
    ''' send day, with the number of stored rows as the recipient count. A group whose rows were
    ''' saved on two different days therefore shows up twice.
    ''' </summary>
    Public Shared Function GetMensagensSupervisor(inicio As Date, termo As Date) As List(Of MensagemAlunoAgrupadaParaMenu)
        Dim aRet As New List(Of MensagemAlunoAgrupadaParaMenu)

        Dim dtInicio = inicio
        ' BETWEEN is inclusive and DataEnvio holds a time, so the end is moved to midnight after
        ' termo; a message sent in the afternoon of the termo day is still counted.
        Dim dtTermo = termo.AddDays(1)

        ' The dates go in as parameters. CAST to DATE drops the time, so rows of one group sent at
        ' different hours of the same day fall into one group.
        Dim dt = MilaLia.Core.SQL.Q(BdItem.Idents,
                                       "SELECT IdMensagemAgrupada, Mensagem, Titulo, Anotacao, CAST(DataEnvio AS DATE) DataEnvio, count(pk_mensagemaluno) NumDestinatarios FROM M_MensagemAluno WHERE DataEnvio between @inicio and @fim group by IdMensagemAgrupada, Mensagem, Titulo, Anotacao, CAST(DataEnvio AS DATE)" _
                                       , MilaLia.Core.SQL.Parameter("inicio", dtInicio), {MilaLia.Core.SQL.Parameter("fim", dtTermo)})
        For Each r As DataRow In dt.Rows
            Dim m As New MensagemAlunoAgrupadaParaMenu
            m.IDMensagemAgrupado = r.Try("IdMensagemAgrupada")
            m.Mensagem = r.Try("Mensagem")
            m.Titulo = r.Try("Titulo")
            m.Anotacao = r.Try("Anotacao")
            m.DataEnvio = r.Try(Of Date)("DataEnvio", New Date(1900, 1, 1))
            m.NumeroDestinatarios = r.Try("NumDestinatarios", 0)
            aRet.Add(m)
        Next
        Return aRet
    End Function

    ''' <summary>
    ''' Filters only on school year and sending teacher, with no pupil or received filter.
    ''' </summary>
    Public Shared Function GetMensagens(anoLetivo As Integer, idProfessor As Integer) As List(Of MensagemAlunoApp)
        Return GetMensagens(anoLetivo, idProfessor, Nothing, Nothing)
    End Function


    ''' <summary>
    ''' Every filter is joined with AND. The school year is always required, a Nothing or empty
    ''' pupil list adds no pupil filter, and Nothing for the teacher or received flag leaves that
    ''' column unfiltered.
    ''' </summary>
    Public Shared Function GetMensagens(anoLetivo As Integer, idProfessor As Integer?, idsAlunos As List(Of Integer), recebidas As Boolean?) As List(Of MensagemAlunoApp)
        Dim aRet As New List(Of MensagemAlunoApp)

        Dim q = CType(DB.Select(), SqlQuery).From(MensagemAluno.Schema).Where(MensagemAluno.Columns.AnoLetivo).IsEqualTo(anoLetivo)
        ' An empty list counts as "no filter", so it returns every pupil instead of none.
        If idsAlunos IsNot Nothing AndAlso idsAlunos.Any Then
            q.And(MensagemAluno.Columns.Fk_Aluno).In(idsAlunos)
        End If
        If idProfessor IsNot Nothing Then
            q.And(MensagemAluno.Columns.Fk_ProfessorEnviou).IsEqualTo(idProfessor.Value)
        End If
        If recebidas IsNot Nothing Then
            q.And(MensagemAluno.Columns.Recebida).IsEqualTo(recebidas.Value)
        End If

        ' Newest first; the returned list keeps this order.
        q.OrderDesc(MensagemAluno.Columns.DataEnvio)

        Dim c As MensagemAlunoCollection = q.ExecuteAsCollection(Of MensagemAlunoCollection)()

        ' Loaded once per call and reused for every row, instead of one lookup per message.
        Dim dictParentescos = GetParentescos()

        For Each msgDB In c
            Dim m = DBClassTOMensagemAluno(msgDB)
            ' An id not in the table gives an empty description, not an error.
            m.Destinatario.Parentesco = dictParentescos.Try(m.Destinatario.IdParentesco, String.Empty)
            aRet.Add(m)
        Next
        Return aRet
    End Function

    ''' <summary>
    ''' Same as the longer overload with no pupil, received or message-id filter.
    ''' </summary>
    Public Shared Function GetMensagensCompleto(anoLetivo As Integer, idProfessor As Integer) As List(Of MensagemAlunoApp)
        Return GetMensagensCompleto(anoLetivo, idProfessor, Nothing, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Like GetMensagens, but it also returns the pupil's name and process number. The inner join
    ''' drops any message whose Fk_Aluno has no IdentAluno row. A message-id list limits the result
    ''' to those primary keys.
    ''' </summary>
    Public Shared Function GetMensagensCompleto(anoLetivo As Integer, idProfessor As Integer?, idsAlunos As List(Of Integer), recebidas As Boolean?, idsMensagens As List(Of Integer)) As List(Of MensagemAlunoApp)
        Dim aRet As New List(Of MensagemAlunoApp)

        ' NomeAluno is the alias that DataRowToMensagemAluno reads; NumeroProcesso keeps its
        ' column name.
        Dim q = CType(DB.Select(Tables.MensagemAluno + ".*", IdentAluno.Columns.Nome + " NomeAluno", IdentAluno.Columns.NumeroProcesso), SqlQuery).From(MensagemAluno.Schema).InnerJoin(IdentAluno.Pk_IdentAlunoColumn, MensagemAluno.Fk_AlunoColumn).Where(MensagemAluno.Columns.AnoLetivo).IsEqualTo(anoLetivo)


        If idsAlunos.HasItems Then
            q.And(MensagemAluno.Columns.Fk_Aluno).In(idsAlunos)
        End If
        If idProfessor IsNot Nothing Then
            q.And(MensagemAluno.Columns.Fk_ProfessorEnviou).IsEqualTo(idProfessor.Value)
        End If
        If recebidas IsNot Nothing Then
            q.And(MensagemAluno.Columns.Recebida).IsEqualTo(recebidas.Value)
        End If
        If idsMensagens.HasItems Then
            q.And(MensagemAluno.Columns.Pk_MensagemAluno).In(idsMensagens)
        End If

        q.OrderDesc(MensagemAluno.Columns.DataEnvio)

        Dim dt As DataTable = q.ExecuteDataSet().Tables(0)

        ' Returning early skips the relationship query when nothing matched.
        If (dt.Rows.Count = 0) Then
            Return aRet
        End If

        Dim dictParentescos = GetParentescos()

        For Each r As DataRow In dt.Rows
            Dim m As MensagemAlunoApp = DataRowToMensagemAluno(r)
            m.Destinatario.Parentesco = dictParentescos.Try(m.Destinatario.IdParentesco, String.Empty)
            aRet.Add(m)
        Next

        Return aRet
    End Function

    ''' <summary>
    ''' Saves a message without notifying anyone and returns its primary key, read back from the
    ''' record after Save.
    ''' </summary>
    Public Shared Function SaveMensagemWithoutPushNotification(mensagem As MensagemAlunoApp, user As String, ip As String) As Integer

        Dim mDB = MensagemAlunoToDBClass(mensagem)
        ' The server clock replaces whatever DataEnvio the caller set, including the time from
        ' CreateMensagemMultiplosDestinatarios.
        mDB.DataEnvio = Date.Now

        ' The audit text is built from user and ip, with the column's MaxLength passed in.
        mDB.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, MensagemAluno.ModifiedByColumn.MaxLength))

        Return mDB.Pk_MensagemAluno

    End Function

    ' Save and send PushNotification
    Public Shared Function SaveMensagem(mensagem As MensagemAlunoApp, nifEscola As String, user As String, ip As String) As Integer

        ' Saving comes first, so the row exists even if sending the push then throws. The push
        ' uses the message's IDInterno and not the returned key.
        Dim id = SaveMensagemWithoutPushNotification(mensagem, user, ip)
        TrySendPushNotification(mensagem, nifEscola)

        Return id
    End Function

    ' Save and send PushNotification
    Public Shared Function SaveMensagens(mensagens As List(Of MensagemAlunoApp), nifEscola As String, user As String, ip As String) As List(Of MensagemAlunoApp)

        ' Messages are saved and pushed one at a time, and each object gets its new key. If one
        ' fails, the earlier ones stay saved. The same list instance is returned.
        For Each mensagem In mensagens
            mensagem.IDMensagem = SaveMensagem(mensagem, nifEscola, user, ip)
        Next

        Return mensagens
    End Function

    ''' <summary>
    ''' Marks the message with this IdInterno as received at the given time.
    ''' </summary>
    Public Sub SetMensagemRecebida(idInterno As Integer, dataRecepcao As DateTime, user As String, ip As String)
        UpdateMensagemRecebida(idInterno, True, dataRecepcao, user, ip)
    End Sub

    ''' <summary>
    ''' Clears the received flag and the received date.
    ''' </summary>
    Public Sub UnSetMensagemRecebida(idInterno As Integer, user As String, ip As String)
        UpdateMensagemRecebida(idInterno, False, Nothing, user, ip)
    End Sub

    ''' <summary>
    ''' Looks the record up by the IdInterno column. An unknown id leaves the object new, and the
    ''' method returns without saving so no blank row is inserted.
    ''' </summary>
    Private Sub UpdateMensagemRecebida(idInterno As Integer, recebida As Boolean, dataRecepcao As DateTime?, user As String, ip As String)
        Dim x = New MensagemAluno("IdInterno", idInterno)
        If x.IsNew Then
            Return
        End If

        x.Recebida = recebida
        ' The date is kept only when marking as received and a date is given. Unset, or received
        ' without a date, both clear RecebidaEm.
        If recebida AndAlso dataRecepcao.HasValue Then
            x.RecebidaEm = dataRecepcao.Value
        Else
            x.RecebidaEmHasValue = False
        End If


        x.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, MensagemAluno.ModifiedByColumn.MaxLength))

    End Sub

    ''' <summary>
    ''' Builds unsaved messages, one per distinct recipient email, all sharing the same content,
    ''' group id, note and enrolment. Each gets a fresh GUID string as its first constructor
    ''' argument, is marked not received with no received date, and takes the current time.
    ''' </summary>
    Public Shared Function CreateMensagemMultiplosDestinatarios(anoLetivo As Integer, idAluno As Integer, titulo As String, subTitulo As String, msg As String, aplicacaoOrig As AppItem, fkTurma As Integer, emissor As MensagemAlunoAppEmissor, destinatarios As List(Of MensagemAlunoAppDestinatario), idMensagemAgrupado As String, anotacao As String, fkMatricula As Integer) As List(Of MensagemAlunoApp)
        Dim lRet As New List(Of MensagemAlunoApp)

        ' Emails already used. List.Contains compares strings by ordinal equality, so two emails
        ' that differ only in case both get a message; for a repeated email the first recipient
        ' wins.
        Dim stach As New List(Of String)

        For Each d In destinatarios
            If stach.Contains(d.Email) Then
                Continue For
            End If
            stach.Add(d.Email)

            Dim mensagem As New MensagemAlunoApp(Guid.NewGuid.ToString, anoLetivo, idAluno, titulo, subTitulo, msg, DateTime.Now, aplicacaoOrig, fkTurma, emissor, d, False, Nothing, idMensagemAgrupado, anotacao)
            mensagem.FK_Matricula = fkMatricula

            lRet.Add(mensagem)

        Next

        Return lRet
    End Function

    ''' <summary>
    ''' Copies an app message onto a MensagemAluno record. The constructor gets IDMensagem, and the
    ''' primary key is then set explicitly too. NomeAluno and NumeroProcesso are not stored.
    ''' </summary>
    Private Shared Function MensagemAlunoToDBClass(mensagem As MensagemAlunoApp) As MensagemAluno
        Dim mDB = New MensagemAluno(mensagem.IDMensagem)

        mDB.Pk_MensagemAluno = mensagem.IDMensagem
        mDB.IdInterno = mensagem.IDInterno
        mDB.AnoLetivo = mensagem.AnoLetivo
        mDB.AplicacaoOrigem = mensagem.AplicacaoOrigem
        mDB.Fk_Turma = mensagem.FK_Turma
        mDB.Fk_Aluno = mensagem.IdAluno
        mDB.Mensagem = mensagem.Mensagem
        mDB.Titulo = mensagem.Titulo
        mDB.SubTitulo = mensagem.SubTitulo
        mDB.DataEnvio = mensagem.DataEnvio
        mDB.Recebida = mensagem.Recebida
        ' With no received date, the null flag is cleared so the column is written as null instead
        ' of keeping an old value.
        If mensagem.RecebidaEm.HasValue Then
            mDB.RecebidaEm = mensagem.RecebidaEm.Value
        Else
            mDB.RecebidaEmHasValue = False
        End If

        mDB.DestinatarioEmail = mensagem.Destinatario.Email
        mDB.Destinatario_Fk_Parentesco = mensagem.Destinatario.IdParentesco
        mDB.Destinatario_Fk_EncEdu = mensagem.Destinatario.PK_EE

        mDB.Fk_Utilizador = mensagem.Emissor.IdUtilizador
        mDB.TipoUtilizador = mensagem.Emissor.TipoUtilizador
        mDB.Fk_ProfessorEnviou = mensagem.Emissor.IdProfessor
        mDB.NIFProfessorEnviou = mensagem.Emissor.NifProfessor
        ' EmissorTipo is always written as an empty string, whatever the emissor holds.
        mDB.EmissorTipo = ""
        mDB.IdMensagemAgrupada = mensagem.IDMensagemAgrupado
        mDB.Anotacao = mensagem.Anotacao

        Return mDB
    End Function

    ''' <summary>
    ''' Maps a record back to the app type. The relationship description is passed as String.Empty,
    ''' and the callers fill it from GetParentescos.
    ''' </summary>
    Private Shared Function DBClassTOMensagemAluno(msgDB As MensagemAluno) As MensagemAlunoApp

        ' RecebidaEm is read only when its null flag is set, so a null column stays Nothing
        ' instead of turning into a default date.
        Dim rec As DateTime? = Nothing
        If msgDB.RecebidaEmHasValue Then
            rec = msgDB.RecebidaEm
        End If

        Return New MensagemAlunoApp(msgDB.Pk_MensagemAluno, msgDB.IdInterno, msgDB.AnoLetivo, msgDB.Fk_Aluno, msgDB.Titulo, msgDB.SubTitulo, msgDB.Mensagem, msgDB.DataEnvio, msgDB.AplicacaoOrigem, msgDB.Fk_Turma, msgDB.Fk_Utilizador, msgDB.TipoUtilizador, msgDB.Fk_ProfessorEnviou, msgDB.NIFProfessorEnviou, msgDB.DestinatarioEmail, msgDB.Destinatario_Fk_Parentesco, String.Empty, msgDB.Destinatario_Fk_EncEdu, msgDB.Recebida, rec, msgDB.IdMensagemAgrupada, msgDB.Anotacao)
    End Function

    ''' <summary>
    ''' Maps a row from the join in GetMensagensCompleto. Missing or null numeric columns become 0,
    ''' IdInterno and NIFProfessorEnviou become empty, Recebida becomes False and DataEnvio a fixed
    ''' fallback date.
    ''' </summary>
    Private Shared Function DataRowToMensagemAluno(r As DataRow) As MensagemAlunoApp

        Dim rec As DateTime? = Nothing
        Dim try_rec = r.Try(Of DateTime?)("RecebidaEm", Nothing)
        If try_rec.HasValue Then
            rec = try_rec
        End If


        Dim msg As New MensagemAlunoApp(r.Try("Pk_MensagemAluno", 0), r.Try(Of String)("IdInterno", ""), r.Try("AnoLetivo", 0), r.Try("Fk_Aluno", 0), r.Try("Titulo"), r.Try("SubTitulo"), r.Try("Mensagem"), r.Try(Of Date)("DataEnvio", New Date(1900, 1, 1)), r.Try("AplicacaoOrigem", 0), r.Try("Fk_Turma", 0), r.Try("Fk_Utilizador", 0), r.Try("TipoUtilizador"), r.Try("Fk_ProfessorEnviou", 0), r.Try(Of String)("NIFProfessorEnviou", ""), r.Try("DestinatarioEmail"), r.Try("Destinatario_Fk_Parentesco", 0), String.Empty, r.Try("Destinatario_FK_EncEdu", 0), r.Try(Of Boolean)("Recebida", False), rec, r.Try(MensagemAluno.Columns.IdMensagemAgrupada), r.Try(MensagemAluno.Columns.Anotacao))

        ' These two columns exist only in the joined select, so rows from other queries fall back
        ' to an empty name and 0.
        msg.NomeAluno = r.Try(Of String)("NomeAluno", "")
        msg.NumeroProcesso = r.Try("NumeroProcesso", 0)

        Return msg
    End Function

    ''' <summary>
    ''' Takes the internal id, title, text, recipient email and process number from the message and
    ''' sends them through the overload below.
    ''' </summary>
    Public Shared Sub TrySendPushNotification(mensagem As MensagemAlunoApp, nifEscola As String)
        TrySendPushNotification(mensagem.IDInterno, mensagem.Titulo, mensagem.Mensagem, mensagem.Destinatario.Email, mensagem.NumeroProcesso, nifEscola)
    End Sub

    ''' <summary>
    ''' A new service is built for each call. Nothing is caught here, so a failure in Send reaches
    ''' the caller.
    ''' </summary>
    Public Shared Sub TrySendPushNotification(idMensagem As String, titulo As String, mensagem As String, destinatario As String, numeroProcesso As Integer, nifEscola As String)
        Dim ser = New PushNotificationService()
        Dim push = New PushNotificationService.Push(idMensagem, titulo, mensagem, nifEscola, destinatario, numeroProcesso)

        ser.Send(push)
    End Sub


    ''' <summary>
    ''' Reads every relationship key and description. Indexer assignment means a repeated key
    ''' overwrites the earlier one instead of throwing, and a null key is stored under 0.
    ''' </summary>
    Public Shared Function GetParentescos() As Dictionary(Of Integer, String)
        Dim dt = CType(DB.Select(Parentesco.Columns.Pk_Parentesco, Parentesco.Columns.Descricao), SqlQuery).From(Parentesco.Schema).ExecuteDataSet().Tables(0)
        Dim r As New Dictionary(Of Integer, String)
        For Each dr As DataRow In dt.Rows
            r(dr.Try(Parentesco.Columns.Pk_Parentesco, 0)) = dr.Try(Of String)(Parentesco.Columns.Descricao, "")
        Next

        Return r
    End Function

    Public Shared Function GetAlunosEDestinatarios(idTurma As Integer, aplicacaoOrigem As AppItem) As List(Of AlunoEDestinatarios)
        Return GetAlunosEDestinatarios(idTurma, aplicacaoOrigem, False)
    End Function

    ''' <summary>
    ''' Chooses the subsystem by the origin app; any other app value gives an empty list.
    ''' </summary>
    Public Shared Function GetAlunosEDestinatarios(idTurma As Integer, aplicacaoOrigem As AppItem, apenasAlunosComDestinatarios As Boolean) As List(Of AlunoEDestinatarios)

        Select Case aplicacaoOrigem
            Case AppItem.InovarAlunos
                Return GetAlunosEDestinatarios_InovarAlunos(idTurma, apenasAlunosComDestinatarios)
            Case AppItem.InovarProfissional
                Return GetAlunosEDestinatarios_InovarProfissional(idTurma, apenasAlunosComDestinatarios)
            Case Else
                Return New List(Of AlunoEDestinatarios)
        End Select

    End Function

    ''' <summary>
    ''' For an Integer, Nothing means 0, so turma 0 gives an empty list. Recipients are queried once
    ''' per pupil in the class.
    ''' </summary>
    Private Shared Function GetAlunosEDestinatarios_InovarAlunos(idTurma As Integer, apenasAlunosComDestinatarios As Boolean) As List(Of AlunoEDestinatarios)

        If idTurma = Nothing Then
            Return New List(Of AlunoEDestinatarios)
        End If

        Dim s As New EnsinoBasico.TurmaService()
        Dim alunosTurma = s.DaListaAlunosTurma(idTurma)

        Dim lRet As New List(Of AlunoEDestinatarios)
        Dim uSer As New EnsinoBasico.UtilizadoresService
        For Each a In alunosTurma
            Dim destinatarios = GetDestinatariosQuePodem(a.NumeroProcesso, AppItem.InovarAlunos, a.FK_Matricula)
            Dim podeSerEnviada = destinatarios.Any

            ' With the flag off, pupils with no recipients are still listed but have IsEnabled
            ' False.
            If apenasAlunosComDestinatarios AndAlso Not podeSerEnviada Then
                Continue For
            End If

            Dim al As New AlunoEDestinatarios
            al.IdAluno = a.FK_Aluno
            al.NomeAluno = a.NomeAluno
            al.Processo = a.NumeroProcesso
            al.IdMatricula = a.FK_Matricula
            al.NumeroOrdem = a.NumeroOrdemTurma
            al.IsEnabled = podeSerEnviada
            al.Destinatarios = destinatarios

            lRet.Add(al)

        Next
        Return lRet

    End Function

    Private Shared Function GetAlunosEDestinatarios_InovarProfissional(idTurma As Integer, apenasAlunosComDestinatarios As Boolean) As List(Of AlunoEDestinatarios)

        ' The professional subsystem must be present and the class id non-zero; otherwise the
        ' result is empty.
        If Not SubSistema.TemProfissional OrElse idTurma = Nothing Then
            Return New List(Of AlunoEDestinatarios)
        End If

        Dim s As New BriteRix.DAL.TurmaWebService()
        Dim alunosTurma = s.GetListaAlunosTurma_InovarAlunos(idTurma)

        Dim lRet As New List(Of AlunoEDestinatarios)
        Dim uSer As New EnsinoBasico.UtilizadoresService()
        For Each a In alunosTurma
            ' This list's items use the underscore-named fields for process, enrolment, pupil,
            ' name and order.
            Dim destinatarios = GetDestinatariosQuePodem(a._Processo, AppItem.InovarProfissional, a._IDMatricula)
            Dim podeSerEnviada = destinatarios.Any

            If apenasAlunosComDestinatarios AndAlso Not podeSerEnviada Then
                Continue For
            End If

            Dim al As New AlunoEDestinatarios
            al.IdAluno = a._FKAluno
            al.NomeAluno = a._NomeAluno
            al.Processo = a._Processo
            al.IdMatricula = a._IDMatricula
            al.NumeroOrdem = a._NumOrdem
            al.IsEnabled = podeSerEnviada
            al.Destinatarios = destinatarios

            lRet.Add(al)

        Next
        Return lRet

    End Function

    ''' <summary>
    ''' Keeps external users who take messages through the app or through the consultation channel.
    ''' The last constructor argument is RecebeInfoEE.
    ''' </summary>
    Public Shared Function GetDestinatariosQuePodem(processo As Integer, app As AppItem, idMatricula As Integer) As List(Of MensagemAlunoAppDestinatario)
        Dim utilizadores As List(Of UtilizadorExterno) = UtilzadoresService.DaUtilizadorsAlunos(processo, app, idMatricula)

        Return (From d In utilizadores
                Where d.RecebeMenssagensApp OrElse d.RecebeMenssagensConsulta
                Select New MensagemAlunoAppDestinatario(d.Login, d.IDParentesco, d.Parentesco, d.IsEE, d.PK_EE, d.RecebeInfoEE)).ToList
    End Function

    ''' <summary>
    ''' Same filter as GetDestinatariosQuePodem; only the last constructor argument differs, taking
    ''' MesmaInfoEEConsulta instead of RecebeInfoEE.
    ''' </summary>
    Public Shared Function GetDestinatariosQuePodemConsulta(processo As Integer, app As AppItem, idMatricula As Integer) As List(Of MensagemAlunoAppDestinatario)
        Dim utilizadores As List(Of UtilizadorExterno) = UtilzadoresService.DaUtilizadorsAlunos(processo, app, idMatricula)

        Return (From d In utilizadores
                Where d.RecebeMenssagensApp OrElse d.RecebeMenssagensConsulta
                Select New MensagemAlunoAppDestinatario(d.Login, d.IDParentesco, d.Parentesco, d.IsEE, d.PK_EE, d.MesmaInfoEEConsulta)).ToList
    End Function

    ''' <summary>
    ''' Builds recipients for every enrolled pupil of a school year in batches. It runs one
    ''' enrolment query, one relation query and one guardian-email query, then matches the rows in
    ''' memory with DataTable.Select. The professional subsystem's pupils, if that subsystem is
    ''' present, are added at the end.
    ''' </summary>
    Public Shared Function GetAllAlunosEDestinatarios(anoLetivo As Integer) As List(Of AlunoEDestinatarios)

        Dim lRet As New List(Of AlunoEDestinatarios)

        Dim uSer As New EnsinoBasico.UtilizadoresService()
        Dim gSer As New GLOBAL_.UtilService

        ' Joins classes to enrolments for the year, keeping only the situations that
        ' GetSituacoesMatriculado returns.
        Dim dt As DataTable = CType(DALENSINOBASICO.DB.Select(
                                      MatriculaEBTable.Columns.Fk_Aluno,
                                      MatriculaEBTable.Columns.Fk_EncarregadoEducacao,
                                      TurmaEBTable.Columns.Fk_Ano,
                                      TurmaEBTable.Columns.Designacao,
                                      TurmaEBTable.Columns.Fk_Escola,
                                      MatriculaEBTable.Columns.EscalaoAse,
                                      MatriculaEBTable.Columns.Pk_Matricula), SqlQuery).From(DALENSINOBASICO.Turma.Schema).InnerJoin(MatriculaEBTable.Fk_TurmaColumn, TurmaEBTable.Pk_TurmaColumn).Where(TurmaEBTable.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).In(gSer.GetSituacoesMatriculado).ExecuteDataSet().Tables(0)

        Dim idsAlunos = dt.Distinct(MatriculaEBTable.Columns.Fk_Aluno)
        Dim idsEncarregadosEducacao = dt.Distinct(MatriculaEBTable.Columns.Fk_EncarregadoEducacao)

        ' Both id lists must be non-empty because each one becomes an IN list below. Otherwise the
        ' basic-education part is skipped, but the professional part is still appended.
        If idsAlunos IsNot Nothing AndAlso idsAlunos.Any AndAlso idsEncarregadosEducacao IsNot Nothing AndAlso idsEncarregadosEducacao.Any Then

            Dim idsEscolas = dt.Distinct(TurmaEBTable.Columns.Fk_Escola)
            ' School names and short year names are loaded once, as dictionaries keyed by primary
            ' key, for the per-row labels.
            Dim escolas = New EscolasAgrupamentoCollection().Where(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, Comparison.In, idsEscolas).Load
            Dim dictEscolas = escolas.ToDictionary(Function(x) x.Pk_EscolaAgrupamento, Function(f) f.NomeEscola)
            Dim nomesAnos = (New NomeAnoEscolarCollection()).Load
            Dim dictAnos As Dictionary(Of Integer, String) = nomesAnos.ToDictionary(Function(x) x.Pk_NomeAnoEscolar, Function(f) f.NomeAbreviadoParaTurma)

            ' The relation rows join the external user (for the login), the relationship type, and
            ' the pupil by process number. The WHERE clause is added as text after the statement
            ' is built.
            Dim Query = CType(DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.Nome, IdentAluno.Columns.NumeroProcesso, RelacaoUtilizadorExternoAluno.Columns.Pk_RelacaoUtilizadorExternoAluno, RelacaoUtilizadorExternoAluno.Columns.Processo, RelacaoUtilizadorExternoAluno.Columns.PodeConsultar, RelacaoUtilizadorExternoAluno.Columns.PodeJustificarFaltas, RelacaoUtilizadorExternoAluno.Columns.RecebeMenssagens, RelacaoUtilizadorExternoAluno.Columns.RecebeInfoEE, RelacaoUtilizadorExternoAluno.Columns.PodeConsultarConsulta, RelacaoUtilizadorExternoAluno.Columns.RecebeMensagensConsulta, RelacaoUtilizadorExternoAluno.Columns.JustificaFaltasConsulta, RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEConsulta, RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEApp, DALIDENT.UtilizadorExterno.Columns.Pk_UtilizadorExterno, DALIDENT.UtilizadorExterno.Columns.Login, Parentesco.Columns.Pk_Parentesco, Parentesco.Columns.Descricao), SqlQuery).From(RelacaoUtilizadorExternoAluno.Schema).InnerJoin(DALIDENT.UtilizadorExterno.Pk_UtilizadorExternoColumn, RelacaoUtilizadorExternoAluno.Fk_UtilizadorExternoColumn).InnerJoin(Parentesco.Pk_ParentescoColumn, RelacaoUtilizadorExternoAluno.Fk_ParentescoColumn).InnerJoin(IdentAluno.NumeroProcessoColumn, RelacaoUtilizadorExternoAluno.ProcessoColumn).BuildSqlStatement

            Query += " Where " + IdentAluno.Columns.Pk_IdentAluno + " IN (" + idsAlunos.ToCsv + ")"

            ' Runs against the Idents database without parameters, since the ids are already
            ' written into the SQL text.
            Dim dtIdAlunos As DataTable = SQL.Q(BdItem.Idents, Query, SQL.EmptyParam)

            Dim Query2 As String = CType(DB.Select(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao, EncarregadoEducacao.Columns.Email, EncarregadoEducacao.Columns.EmailInstitucional), SqlQuery).From(EncarregadoEducacao.Schema).BuildSqlStatement & " where " + EncarregadoEducacao.Columns.Pk_EncarregadoEducacao + " in (" + idsEncarregadosEducacao.ToCsv + ")"

            Dim dtEE As DataTable = SQL.Q(BdItem.Idents, Query2, SQL.EmptyParam)

            ' This loop runs once per enrolment row, so a pupil with two enrolments in the year
            ' appears twice. As in GetDestinatariosQuePodem, a relation row becomes a recipient
            ' only if at least one of its RecebeMenssagens flags is set.
            For Each aa As DataRow In dt.Rows
                Dim idd = aa.Try(MatriculaEBTable.Columns.Fk_Aluno, 0)
                Dim idEE = aa.Try(MatriculaEBTable.Columns.Fk_EncarregadoEducacao, 0)
                Dim famanoTurma = aa.Try(TurmaEBTable.Columns.Fk_Ano, 0)
                Dim desTurma = aa.Try(TurmaEBTable.Columns.Designacao)
                Dim idEscola = aa.Try(TurmaEBTable.Columns.Fk_Escola, 0)

                ' Picks every relation row of this pupil; each one repeats the pupil's name and
                ' process columns.
                Dim drs = dtIdAlunos.Select(IdentAluno.Columns.Pk_IdentAluno & " = " & idd)

                ' Pupils with no external-user relation are left out completely. IsEnabled is False
                ' when none of the relations accepts messages.
                If drs.Length = 0 Then Continue For

                ' With no guardian row the two emails stay empty.
                Dim drsEE = dtEE.Select(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao & " = " & idEE)

                Dim emailEE As String = ""
                Dim emailEEIns As String = ""
                If drsEE.Length > 0 Then
                    emailEE = drsEE.First().Try(EncarregadoEducacao.Columns.Email)
                    emailEEIns = drsEE.First().Try(EncarregadoEducacao.Columns.EmailInstitucional)
                End If

                Dim destinatarios As New List(Of MensagemAlunoAppDestinatario)
                For Each dr As DataRow In drs
                    Dim rec_MSG As Boolean = dr.Try(Of Boolean)(RelacaoUtilizadorExternoAluno.Columns.RecebeMenssagens, False)
                    Dim rec_MSG_C As Boolean = dr.Try(Of Boolean)(RelacaoUtilizadorExternoAluno.Columns.RecebeMensagensConsulta, False)
                    If Not rec_MSG AndAlso Not rec_MSG_C Then Continue For
                    Dim login As String = dr.Try(DALIDENT.UtilizadorExterno.Columns.Login)
                    Dim idParentesco As Integer = dr.Try(Parentesco.Columns.Pk_Parentesco, 0)
                    Dim descParentesco = dr.Try(Parentesco.Columns.Descricao)

                    ' The recipient gets guardian information if either the app flag or the
                    ' consultation flag is set.
                    Dim recebeinfo As Boolean = dr.Try(Of Boolean)(RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEApp, False) Or dr.Try(Of Boolean)(RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEConsulta, False)

                    ' The institutional email is compared only when it is non-empty, so an empty
                    ' value there never makes a login count as the guardian.
                    Dim isEE As Boolean = login = emailEE OrElse (Not String.IsNullOrEmpty(emailEEIns) AndAlso login = emailEEIns)
                    destinatarios.Add(New MensagemAlunoAppDestinatario(login, idParentesco, descParentesco, isEE, idEE, recebeinfo))
                Next

                Dim al As New AlunoEDestinatarios
                al.IdAluno = idd
                ' Name and process come from the first relation row, since every row for this
                ' pupil repeats them.
                al.NomeAluno = drs.First().Try(IdentAluno.Columns.Nome)
                al.Processo = drs.First().Try(IdentAluno.Columns.NumeroProcesso, 0)
                al.IdMatricula = aa.Try(MatriculaEBTable.Columns.Pk_Matricula, 0)
                ' This path does not read the class order number, so it is set to 0.
                al.NumeroOrdem = 0
                al.IsEnabled = destinatarios.Any
                al.Destinatarios = destinatarios
                ' The class label is the year's short name, a space and the designation; a year
                ' name "7" and designation "A" give "7 A". An unknown year leaves a leading space.
                Dim descAno As String = dictAnos.Try(famanoTurma, "")
                al.Escola = dictEscolas.Try(idEscola, "")
                al.Turma = descAno + " " + desTurma
                al.Escalao = aa.Try(MatriculaEBTable.Columns.EscalaoAse)
                lRet.Add(al)

            Next

        End If

        'Se tem profissional
        If SubSistema.TemProfissional Then
            ' Professional pupils are added after the basic-education ones, with their own
            ' enrolments and guardian ids.
            lRet.AddRange(GetAllAlunosEDestinatariosProfissional(anoLetivo))
        End If

        Return lRet

    End Function


    ''' <summary>
    ''' Professional version of GetAllAlunosEDestinatarios. Enrolments are reached through class,
    ''' curricular offer, shift offer and enrolment line, keeping only lines whose situation id is
    ''' 1. Relations and logins come from the Idents database and guardian emails from the
    ''' Profissional database.
    ''' </summary>
    Public Shared Function GetAllAlunosEDestinatariosProfissional(anoLetivo As Integer) As List(Of AlunoEDestinatarios)
        Dim lRet As New List(Of AlunoEDestinatarios)

        Dim user As New EnsinoBasico.UtilizadoresService()

        ' The joins can repeat an enrolment once per enrolment line. The DISTINCT put before the
        ' first column applies to the whole select and removes those repeats.
        Dim dtMatriculas As DataTable = CType(Prof.DB.Select("DISTINCT " + Prof.Matricula.Columns.Fk_Aluno, Prof.Matricula.Columns.EncarregadoEducacao, Prof.Turma.Columns.Fk_Ano, Prof.Turma.Columns.Designacao, Prof.Turma.Columns.Fk_EscolaAgrupamento, Prof.Matricula.Columns.EscalaoAse, Prof.Matricula.Columns.Pk_Matricula), SqlQuery).From(Prof.Turma.Schema).InnerJoin(Prof.OfertaCurricular.Fk_TurmaColumn, Prof.Turma.Pk_TurmaColumn).InnerJoin(Prof.OfertaTurno.Fk_OfertaCurricularColumn, Prof.OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(Prof.LinhaMatricula.Fk_OfertaTurnoColumn, Prof.OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Prof.Matricula.Pk_MatriculaColumn, Prof.LinhaMatricula.Fk_MatriculaColumn).Where(Prof.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(Prof.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1).ExecuteDataSet().Tables(0)

        Dim listIdsAlunos = dtMatriculas.Distinct(Prof.Matricula.Columns.Fk_Aluno)
        Dim listIdsEE = dtMatriculas.Distinct(Prof.Matricula.Columns.EncarregadoEducacao)

        If listIdsAlunos IsNot Nothing AndAlso listIdsAlunos.Any AndAlso listIdsEE IsNot Nothing AndAlso listIdsEE.Any Then
            Dim listIdsEscolas = dtMatriculas.Distinct(Prof.Turma.Columns.Fk_EscolaAgrupamento)
            Dim escolas = New EscolasAgrupamentoCollection().Where(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, Comparison.In, listIdsEscolas).Load
            Dim dictEscolas = escolas.ToDictionary(Function(x) x.Pk_EscolaAgrupamento, Function(f) f.NomeEscola)

            Dim Query As String = CType(DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.Nome, IdentAluno.Columns.NumeroProcesso, RelacaoUtilizadorExternoAluno.Columns.Pk_RelacaoUtilizadorExternoAluno, RelacaoUtilizadorExternoAluno.Columns.Processo, RelacaoUtilizadorExternoAluno.Columns.PodeConsultar, RelacaoUtilizadorExternoAluno.Columns.PodeJustificarFaltas, RelacaoUtilizadorExternoAluno.Columns.RecebeMenssagens, RelacaoUtilizadorExternoAluno.Columns.RecebeInfoEE, RelacaoUtilizadorExternoAluno.Columns.PodeConsultarConsulta, RelacaoUtilizadorExternoAluno.Columns.RecebeMensagensConsulta, RelacaoUtilizadorExternoAluno.Columns.JustificaFaltasConsulta, RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEConsulta, RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEApp, DALIDENT.UtilizadorExterno.Columns.Pk_UtilizadorExterno, DALIDENT.UtilizadorExterno.Columns.Login, Parentesco.Columns.Pk_Parentesco, Parentesco.Columns.Descricao), SqlQuery).From(RelacaoUtilizadorExternoAluno.Schema).InnerJoin(DALIDENT.UtilizadorExterno.Pk_UtilizadorExternoColumn, RelacaoUtilizadorExternoAluno.Fk_UtilizadorExternoColumn).InnerJoin(Parentesco.Pk_ParentescoColumn, RelacaoUtilizadorExternoAluno.Fk_ParentescoColumn).InnerJoin(IdentAluno.NumeroProcessoColumn, RelacaoUtilizadorExternoAluno.ProcessoColumn).BuildSqlStatement

            ' Pupil ids from the professional enrolments are looked up in the same Idents relation
            ' tables as in the basic-education path.
            Query += " Where " + IdentAluno.Columns.Pk_IdentAluno + " IN (" + listIdsAlunos.ToCsv + ")"


            Dim dtIdAlunos As DataTable = SQL.Q(BdItem.Idents, Query, SQL.EmptyParam)

            Dim Query2 As String = CType(Prof.DB.Select(Prof.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao, Prof.EncarregadoEducacao.Columns.Email, Prof.EncarregadoEducacao.Columns.EmailInstitucional), SqlQuery).From(Prof.EncarregadoEducacao.Schema).BuildSqlStatement & " where " + Prof.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao + " in (" + listIdsEE.ToCsv + ")"

            Dim dtEE As DataTable = SQL.Q(BdItem.Profissional, Query2, SQL.EmptyParam)


            For Each dr As DataRow In dtMatriculas.Rows
                Dim idAluno = dr.Try(Prof.Matricula.Columns.Fk_Aluno, 0)
                Dim idEE = dr.Try(Prof.Matricula.Columns.EncarregadoEducacao, 0)
                Dim famanoTurma = dr.Try(Prof.Turma.Columns.Fk_Ano, 0)
                Dim desTurma = dr.Try(Prof.Turma.Columns.Designacao)
                Dim idEscola = dr.Try(Prof.Turma.Columns.Fk_EscolaAgrupamento, 0)

                Dim drs = dtIdAlunos.Select(IdentAluno.Columns.Pk_IdentAluno & " = " & idAluno)

                ' Pupils with no external-user relation are skipped, as in the basic-education
                ' loop.
                If drs.Length = 0 Then Continue For

                Dim drsEE = dtEE.Select(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao & " = " & idEE)

                Dim emailEE As String = ""
                Dim emailEEIns As String = ""
                If drsEE.Length > 0 Then
                    emailEE = drsEE.First().Try(EncarregadoEducacao.Columns.Email)
                    emailEEIns = drsEE.First().Try(EncarregadoEducacao.Columns.EmailInstitucional)
                End If

                Dim destinatarios As New List(Of MensagemAlunoAppDestinatario)
                For Each d In drs
                    Dim rec_MSG As Boolean = d.Try(Of Boolean)(RelacaoUtilizadorExternoAluno.Columns.RecebeMenssagens, False)
                    Dim rec_MSG_C As Boolean = d.Try(Of Boolean)(RelacaoUtilizadorExternoAluno.Columns.RecebeMensagensConsulta, False)
                    ' As in the basic-education loop, a relation becomes a recipient only if at
                    ' least one of its message flags is set.
                    If Not rec_MSG AndAlso Not rec_MSG_C Then Continue For
                    Dim login As String = d.Try(DALIDENT.UtilizadorExterno.Columns.Login)
                    Dim idParentesco As Integer = d.Try(Parentesco.Columns.Pk_Parentesco, 0)
                    Dim descParentesco = d.Try(Parentesco.Columns.Descricao)
                    Dim recebeinfo As Boolean = d.Try(Of Boolean)(RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEApp, False) Or d.Try(Of Boolean)(RelacaoUtilizadorExternoAluno.Columns.MesmaInfoEEConsulta, False)

                    ' The guardian check works the same way as in the basic-education loop.
                    Dim isEE As Boolean = login = emailEE OrElse (Not String.IsNullOrEmpty(emailEEIns) AndAlso login = emailEEIns)

                    destinatarios.Add(New MensagemAlunoAppDestinatario(login, idParentesco, descParentesco, isEE, idEE, recebeinfo))
                Next

                Dim al As New AlunoEDestinatarios
                al.IdAluno = idAluno
                al.NomeAluno = drs.First().Try(IdentAluno.Columns.Nome)
                al.Processo = drs.First().Try(IdentAluno.Columns.NumeroProcesso, 0)
                al.IdMatricula = dr.Try(Prof.Matricula.Columns.Pk_Matricula, 0)
                al.NumeroOrdem = 0
                al.IsEnabled = destinatarios.Any
                al.Destinatarios = destinatarios
                Dim desAno As String = ""
                ' The year label comes from a fixed mapping of three Fk_Ano values. Any other
                ' value leaves it empty, so the class label then starts with a space.
                Select Case famanoTurma
                    Case 14
                        desAno = "1(10)"
                    Case 15
                        desAno = "2(11)"
                    Case 16
                        desAno = "3(12)"
                End Select
                al.Escola = dictEscolas.Try(idEscola, "")
                al.Turma = desAno + " " + desTurma
                al.Escalao = dr.Try(Prof.Matricula.Columns.EscalaoAse)

                lRet.Add(al)

            Next

        End If

        Return lRet
    End Function


    ''' <summary>
    ''' Fills the emissor with the teacher's NIF and user id, each found by a separate lookup from
    ''' the teacher id.
    ''' </summary>
    Public Shared Function PreencheDadosEmissor(idProf As Integer, tipoUser As String) As MensagemAlunoAppEmissor
        Dim nifProf = EnsinoBasico.ProfessorServiceNovoLayout.GetNifProfessor(idProf)
        Dim idUtilizador = EnsinoBasico.UtilizadoresService.GetIdUtilizador(idProf)
        Return New MensagemAlunoAppEmissor(idUtilizador, tipoUser, idProf, nifProf)
    End Function

    '=======================================================================================================

    Public Function MensagemJaEnviada(key As String) As Boolean
        '(this applies only to system generated msgs)
        Return True
    End Function

    Public Sub SendMensagemFalta(idAluno As Integer, idFalta As Integer, dataFalta As Date, horaInicio As String, tipoFalta As String, disciplina As String, turma As String)
        ' The key is "FALTA#" followed by the absence id, so absence 42 gives "FALTA#42".
        Dim idMsg As String = "FALTA#" & idFalta.ToString
        If MensagemJaEnviada(idMsg) Then
            Return
        End If
        Dim txtMsg As String = "Foi registada uma falta {0} no dia {1} às {2} na disciplina de "

    End Sub

End Class
