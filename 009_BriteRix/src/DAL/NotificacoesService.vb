' Builds a professor's received and sent notification lists, saves new notifications, soft-deletes
' them, and assembles a merged list of professors from two sources. DaListaNotificacoesDoProfessor
' loads the professor's notification rows into memory. It then runs distinct queries that skip
' deleted rows, and each distinct row picks its day's notifications from the in-memory lists.
' GravaNotificacoes writes one row per recipient, and ApagaNotificacao logs a copy before setting
' one of two deletion flags that the listing queries filter on.
' DaListaProfessoresAlunosEProfissional calls VerificaSeUsaInovarAlunos to decide whether
' D_Professor on the "SubSonicProviderIdentificacao" connection is read as a second source.
Imports BriteRix.DALIDENT
Imports BriteRix.DALIMAGENS
Imports System.Web
Imports BriteRix.DALDTOs

Namespace DAL
Public Class NotificacoesService

    ''' <summary>
    ''' The result holds every received group first and then every sent group, each in descending
    ''' date order from its query; a group is one counterpart on one calendar day.
    ''' </summary>
    Public Function DaListaNotificacoesDoProfessor(ByVal idProfessorProf As Integer) As List(Of DTONotificacaoProfessor)
        Dim listaNotificacoes = New List(Of DTONotificacaoProfessor)

        ' Both in-memory lists include deleted rows; the deletion flags are tested again inside
        ' the FindAll filters below.
        Dim lista = New NotificacaoProfessorCollection().Where(NotificacaoProfessor.Columns.Fk_ProfessorDestinatarioProfissional, idProfessorProf).Load().GetList()
        Dim listaEnviadas = New NotificacaoProfessorCollection().Where(NotificacaoProfessor.Columns.Fk_ProfessorProfissional, idProfessorProf).Load().GetList()

        ' Distinct over date plus sender ids gives one row per sender and day; ApagadoDestinatario
        ' = 0 hides what this professor deleted as recipient.
        Dim tRececidos As DataTable = DB.Select("Distinct " & NotificacaoProfessor.Columns.Data, NotificacaoProfessor.Columns.Fk_ProfessorAlunos, NotificacaoProfessor.Columns.Fk_ProfessorProfissional).From(NotificacaoProfessor.Schema).Where(NotificacaoProfessor.Columns.Fk_ProfessorDestinatarioProfissional).IsEqualTo(idProfessorProf).And(NotificacaoProfessor.Columns.ApagadoDestinatario).IsEqualTo(0).OrderDesc(NotificacaoProfessor.Columns.Data).ExecuteDataSet().Tables(0)
        ' Mirror of the received query, keyed by recipient ids and excluding rows whose sender set
        ' Apagado.
        Dim tEnviados As DataTable = DB.Select("Distinct " & NotificacaoProfessor.Columns.Data, NotificacaoProfessor.Columns.Fk_ProfessorDestinatarioAlunos, NotificacaoProfessor.Columns.Fk_ProfessorDestinatarioProfissional).From(NotificacaoProfessor.Schema).Where(NotificacaoProfessor.Columns.Fk_ProfessorProfissional).IsEqualTo(idProfessorProf).And(NotificacaoProfessor.Columns.Apagado).IsEqualTo(0).OrderDesc(NotificacaoProfessor.Columns.Data).ExecuteDataSet().Tables(0)

        For Each r In tRececidos.Rows

            Dim idProfessorAluno As Integer = r(NotificacaoProfessor.Columns.Fk_ProfessorAlunos)
            Dim data As Date = r(NotificacaoProfessor.Columns.Data)
            Dim idprofessorPro As Integer = r(NotificacaoProfessor.Columns.Fk_ProfessorProfissional)

            Dim listaNotifica = New List(Of NotificacaoProfessor)
            ' A non-zero professional id selects the sender by that id; otherwise the other id is
            ' used. Example: a row with date D, Fk_ProfessorAlunos 7 and Fk_ProfessorProfissional
            ' 0 collects every entry in lista from sender 7 on day D not deleted by the recipient.
            If idprofessorPro <> 0 Then
                ' Both sides are reduced to .Date, so grouping is by calendar day.
                listaNotifica = lista.FindAll(Function(x) x.Fk_ProfessorProfissional = idprofessorPro And x.Data.Date = data.Date And x.ApagadoDestinatario = false)
            Else
                listaNotifica = lista.FindAll(Function(x) x.Fk_ProfessorAlunos = idProfessorAluno And x.Data.Date = data.Date And x.ApagadoDestinatario = false)
            End If

            Dim listaNotificacoesDto = New List(Of DTONotificacoes)
            For Each noti In listaNotifica
                ' One query per notification, used only to know whether any attachment exists.
                Dim listaAnexos As AnexosNotificacoesProfessoreCollection = New AnexosNotificacoesProfessoreCollection().Where(AnexosNotificacoesProfessore.Columns.Fk_NotificacaoProfessor, noti.Pk_NotificacaoProfessor).Load()

                ' Received entries carry the sender's ids and the tag "R".
                listaNotificacoesDto.Add(New DTONotificacoes(noti.Pk_NotificacaoProfessor, noti.Fk_ProfessorAlunos, noti.Fk_ProfessorProfissional, noti.Data, "R", listaAnexos.Count() > 0, noti.Assunto, noti.Notificacao, noti.Hora))

            Next

            listaNotificacoes.Add(New DTONotificacaoProfessor(idProfessorAluno, idprofessorPro, data, "R", listaNotificacoesDto))
        Next


        For Each r In tEnviados.Rows

            ' For sent rows the counterpart is the recipient, so the destination columns are read.
            Dim idProfessorAluno As Integer = r(NotificacaoProfessor.Columns.Fk_ProfessorDestinatarioAlunos)
            Dim data As Date = r(NotificacaoProfessor.Columns.Data)
            Dim idprofessorPro As Integer = r(NotificacaoProfessor.Columns.Fk_ProfessorDestinatarioProfissional)
            Dim listaNotifica = New List(Of NotificacaoProfessor)
            If idprofessorPro <> 0 Then
                listaNotifica = listaEnviadas.FindAll(Function(x) x.Fk_ProfessorDestinatarioProfissional = idprofessorPro And x.Data.Date = data.Date And x.Apagado = False)
            Else
                listaNotifica = listaEnviadas.FindAll(Function(x) x.Fk_ProfessorDestinatarioAlunos = idProfessorAluno And x.Data.Date = data.Date And x.Apagado = False)
            End If

            Dim listaNotificacoesDto = New List(Of DTONotificacoes)
            For Each noti In listaNotifica
                Dim listaAnexos As AnexosNotificacoesProfessoreCollection = New AnexosNotificacoesProfessoreCollection().Where(AnexosNotificacoesProfessore.Columns.Fk_NotificacaoProfessor, noti.Pk_NotificacaoProfessor).Load()

                ' Sent entries carry the recipient's ids and the tag "E".
                listaNotificacoesDto.Add(New DTONotificacoes(noti.Pk_NotificacaoProfessor, noti.Fk_ProfessorDestinatarioAlunos, noti.Fk_ProfessorDestinatarioProfissional, noti.Data, "E", listaAnexos.Count() > 0, noti.Assunto, noti.Notificacao, noti.Hora))

            Next

            listaNotificacoes.Add(New DTONotificacaoProfessor(idProfessorAluno, idprofessorPro, data, "E", listaNotificacoesDto))
                                                      
        Next

        Return listaNotificacoes
    End Function

    ''' <summary>
    ''' Each key must look like "alunosId#profissionalId"; a key without '#' fails at the index 1
    ''' lookup. Each value is stored as the recipient's NIFProfessorDestinatario. Example: key "12 #
    ''' 0" gives "12" and "0" after Trim. An empty dictionary returns an empty list.
    ''' </summary>
    Public Function GravaNotificacoes(ListaIDsDocentes As Dictionary(Of String, String), ByVal assunto As String, ByVal notificacao As String, ByVal fkProfessorAlunos As Integer, ByVal fkProfessorPro As Integer, ByVal nif As String) As List(Of Integer)
        Dim listaIds = New List(Of Integer)
        For Each docente In ListaIDsDocentes
            ' A record built with key 0; the id read back after Save is what the caller receives,
            ' in dictionary order.
            Dim notificacaoProfessor As New NotificacaoProfessor(0)
            Dim idProfAlunos = Trim(Split(docente.Key, "#")(0))
            Dim idProfPro = Trim(Split(docente.Key, "#")(1))
            notificacaoProfessor.Fk_ProfessorAlunos = fkProfessorAlunos
            notificacaoProfessor.Fk_ProfessorProfissional = fkProfessorPro
            notificacaoProfessor.Fk_ProfessorDestinatarioAlunos = idProfAlunos
            notificacaoProfessor.Fk_ProfessorDestinatarioProfissional = idProfPro

            notificacaoProfessor.NIFProfessor = nif
            notificacaoProfessor.NIFProfessorDestinatario = docente.Value

            notificacaoProfessor.Assunto = assunto
            ' Only the date is kept here and the time goes to Hora as text, which is why the
            ' listing groups by day.
            notificacaoProfessor.Data = Now.Date
            notificacaoProfessor.Notificacao = notificacao
            ' Minutes are zero-padded and hours are not: 9:05 gives "9:05", 14:30 gives "14:30".
            notificacaoProfessor.Hora = Now.Hour & ":" & IIf(Now.Minute < 10, "0", "") & Now.Minute
            notificacaoProfessor.Apagado = False
            notificacaoProfessor.ApagadoDestinatario = False
            notificacaoProfessor.Save()

            listaIds.Add(notificacaoProfessor.Pk_NotificacaoProfessor)
        Next

        Return listaIds

    End Function

    ''' <summary>
    ''' Deletion is soft: a copy with the caller's ip and user goes to the log first, then one flag
    ''' is set on the notification.
    ''' </summary>
    Public Sub ApagaNotificacao(ByVal idNotificacao As Integer, ByVal idProfessor As Integer, ByVal ip As String, ByVal utilizador As String)

        Dim notificacao = New NotificacaoProfessor(idNotificacao)
        Dim apagada = New NotificacaoApagadaProfessorLog
        apagada.Fk_NotificacaoProfessor = notificacao.Pk_NotificacaoProfessor
        apagada.Fk_ProfessorAlunos = notificacao.Fk_ProfessorAlunos
        apagada.Fk_ProfessorProfissional = notificacao.Fk_ProfessorProfissional
        apagada.Fk_ProfessorDestinatarioAlunos = notificacao.Fk_ProfessorDestinatarioAlunos
        apagada.Fk_ProfessorDestinatarioProfissional = notificacao.Fk_ProfessorDestinatarioProfissional
        apagada.NIFProfessor = notificacao.NIFProfessor
        apagada.NIFProfessorDestinatario = notificacao.NIFProfessorDestinatario
        apagada.Assunto = notificacao.Assunto
        apagada.Hora = notificacao.Hora
        apagada.Ip = ip
        apagada.Utilizador = utilizador
        apagada.Notificacao = notificacao.Notificacao
        apagada.Save()

        Dim apgNotificao As New NotificacaoProfessor(idNotificacao)
        ' Only the sender's professional id is compared; any other caller sets
        ' ApagadoDestinatario, which hides the row from the recipient's received list, while
        ' Apagado hides it from the sender's sent list.
        If idProfessor = apgNotificao.Fk_ProfessorProfissional Then
            apgNotificao.Apagado = True
        Else
            apgNotificao.ApagadoDestinatario = True
        End If

        apgNotificao.Save()


    End Sub

    ''' <summary>
    ''' Any exception, such as a missing table or a failed connection, gives False; the rows read
    ''' are not used.
    ''' </summary>
    Public Function VerificaSeUsaInovarAlunos() As Boolean
        Dim Sql As String = "SELECT * FROM D_Professor"
        Try
            Dim DS As New UtilService
            Dim DT As DataTable = DS.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString, Sql).Tables(0)

        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Produces one entry per distinct non-null NumeroContribuinte whose resolved name is not
    ''' blank, taken from ProfessorCollection and, when the probe succeeds, from D_Professor.
    ''' </summary>
    Public Function DaListaProfessoresAlunosEProfissional() As List(Of DTOProfessoresNotificacoes)
        Dim dtoListaProfessoresNotificacoes = New List(Of DTOProfessoresNotificacoes)

        Dim usaInovarAlunos = Me.VerificaSeUsaInovarAlunos()

        Dim listaProfPro = New ProfessorCollection().Load().GetList()

        Dim listaprofProProf = (From x In listaProfPro Select x.NumeroContribuinte).Distinct.ToList()
        Dim tabelaProfPro As New DataTable
        Dim listaprofProProAlunos As New List(Of String)

        If usaInovarAlunos Then
            Dim sql = "SELECT PK_Professor, Nome, NumeroContribuinte FROM D_Professor"
            Dim DS As New UtilService
            tabelaProfPro = DS.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString, sql).Tables(0)

            ' Distinct values from the second source, empty when the probe fails.
            listaprofProProAlunos = MilaLia.Core.Extensions.Data.DataTables.Distinct(Of String)(tabelaProfPro, "NumeroContribuinte").ToList()

        End If

        listaprofProProf.AddRange(listaprofProProAlunos)

        ' Both sources can share numbers, so duplicates are removed here, keeping first-seen
        ' order.
        Dim listaprof As New List(Of String)
        For Each prof In listaprofProProf
            If Not listaprof.Contains(prof) Then
                listaprof.Add(prof)
            End If
        Next

        For Each numeroContrib In listaprof
            ' A null number from either source is dropped.
            If numeroContrib Is Nothing Then
                Continue For
            End If

            Dim professorProFind = listaProfPro.Find(Function(x) x.NumeroContribuinte = numeroContrib)
            Dim array As DataRow() = Nothing
            If usaInovarAlunos Then
                ' Single quotes are doubled so the number stays a valid quoted literal in the
                ' DataTable.Select filter.
                array = tabelaProfPro.Select("NumeroContribuinte = '" & numeroContrib.Replace("'", "''") & "'")
            End If

            Dim idProf = 0
            Dim idStudent = 0
            Dim nome As String = ""
            ' idProf stays 0 when the number is absent from ProfessorCollection, and idStudent
            ' stays 0 when it is absent from D_Professor; the ProfessorCollection name wins.
            ' Example: a number in both gets both ids and the first source's name.
            If professorProFind IsNot Nothing Then
                idProf = professorProFind.Pk_Professor
                nome = professorProFind.Nome
            End If
            If array IsNot Nothing AndAlso array.Any Then
                ' Only the first matching D_Professor row is used.
                idStudent = array(0)("PK_Professor")
                If nome = "" Then
                    nome = array(0)("Nome")
                End If
            End If

            ' Entries with a blank name are skipped even when ids were found.
            If Trim(nome) <> "" Then
                dtoListaProfessoresNotificacoes.Add(New DTOProfessoresNotificacoes(idProf, idStudent, nome, numeroContrib))
            End If
        Next

        Return dtoListaProfessoresNotificacoes
    End Function

End Class
End Namespace
