' Collects SMS contacts for every class of a school year whose per-class SMS setting is on, across
' the Regular and Profissional applications, and sends one message to a chosen set of contacts.
' DaTurmasComSMSAtivo builds the class list with display and school names. GetTodosContactosComSMS
' walks that list, gathering Aluno and EncarregadoEducacao contacts that have a phone, plus the
' class's Professor contacts, then merges repeats. EnviaSMSParaContactos sends to Professor
' contacts through SmsSumariosFaltasService.EnviaSMS and to the others directly through
' SMSService, giving one ResultadoEnvioSMS per contact. Each call creates its own service objects,
' so no state is shared between calls.
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Public Class ContactosSMSComunidadeService

    ''' <summary>
    ''' Holds one SMS-enabled class with its application. NomeEscola stays empty until
    ''' DaTurmasComSMSAtivo has collected every class and resolves the school names in one batch.
    ''' </summary>
    Private Class TurmaComSMS
        Public Property Id As Integer
        Public Property Nome As String
        Public Property FkEscolaAgrupamento As Integer
        Public Property NomeEscola As String
        Public Property App As MilaLia.Core.Shared.AppItem
    End Class

    ''' <summary>
    ''' Each student row can give up to two contacts: one for the student's own phone and one for
    ''' the guardian's phone. Blank or whitespace phones add nothing. Teacher contacts are added
    ''' without a phone check, so they may carry an empty Telemovel.
    ''' </summary>
    Public Function GetTodosContactosComSMS(anoLetivo As Integer) As List(Of ContactoSMS)
        Dim lista = New List(Of ContactoSMS)
        Dim servico As New SmsSumariosFaltasService
        For Each t In DaTurmasComSMSAtivo(anoLetivo)
            ' The student list comes from the service that matches the class's application; both
            ' services are called with the same class id.
            Dim listaAlunos = If(t.App = MilaLia.Core.Shared.AppItem.Profissional, _
                                 New TalroZo.GLOBAL_.Profissional.ProfissionalTurmaService().DaListaAlunosTurmaParaSMS(t.Id), _
                                 New TalroZo.EnsinoBasico.TurmaServiceNovoLayout().DaListaAlunosTurmaParaSMS(t.Id))
            For Each itemAluno In listaAlunos
                If Not String.IsNullOrWhiteSpace(itemAluno.Telemovel_Aluno) Then
                    lista.Add(New ContactoSMS With {
                              .Tipo = TipoDestinatarioSMS.Aluno,
                              .IdPessoa = itemAluno.FK_Aluno,
                              .Nome = itemAluno.NomeAluno,
                              .Telemovel = itemAluno.Telemovel_Aluno,
                               .IdTurma = itemAluno.PK_Turma,
                                .NomeTurma = t.Nome,
                                .NomeEscola = t.NomeEscola,
                                .Aplicacao = t.App
                         })
                End If
                ' The guardian contact keeps the student's id in IdAlunoRelacionado, which is the
                ' id the send methods later pass as the student id.
                If Not String.IsNullOrWhiteSpace(itemAluno.Telemovel_EE) Then
                    lista.Add(New ContactoSMS With {
                              .Tipo = TipoDestinatarioSMS.EncarregadoEducacao,
                              .IdPessoa = itemAluno.FK_EncarregadoEducacao,
                              .Nome = itemAluno.Nome_EE,
                              .Telemovel = itemAluno.Telemovel_EE,
                              .IdAlunoRelacionado = itemAluno.FK_Aluno,
                              .NomeAlunoRelacionado = itemAluno.NomeAluno,
                              .IdTurma = itemAluno.PK_Turma,
                              .NomeTurma = t.Nome,
                              .NomeEscola = t.NomeEscola,
                              .Aplicacao = t.App
                         })
                End If
            Next
            ' GetProfessoresDaTurma leaves the class and school names unset, so they are stamped
            ' here before the contact is added.
            For Each p In servico.GetProfessoresDaTurma(t.Id, t.App)
                p.NomeTurma = t.Nome
                p.NomeEscola = t.NomeEscola
                lista.Add(p)
            Next
        Next
        ' Keeps one contact per type, application and person id, taking the first one met, so the
        ' first class listed gives the class and school names. For example, regular student 15 in
        ' classes 3 and 8 yields one contact carrying class 3. The key includes Aplicacao, so equal
        ' ids from the two applications stay separate contacts.
        Return lista.GroupBy(Function(c)
                                 ' The key uses the enum member names, so teacher 42 in the
                                 ' professional application becomes "Professor_Profissional_42".
                                 Return c.Tipo.ToString & "_" & c.Aplicacao.ToString & "_" & c.IdPessoa
                             End Function).Select(Function(g)
                                                          Return g.First
                                                      End Function).ToList
    End Function
    ''' <summary>
    ''' Returns one result per input contact, in input order, with no merging. Only Professor
    ''' contacts get the mobile-number check in SmsSumariosFaltasService.EnviaSMS. The other
    ''' contacts go to SMSService with their phone as stored.
    ''' </summary>
    Public Function EnviaSMSParaContactos(contactos As IEnumerable(Of ContactoSMS), mensagem As String, idProfessorRemetente As Integer, nifProfessorRemetente As Integer, idUtilizador As Integer, nomeTipoUtilizador As String, enderecoIP As String) As List(Of ResultadoEnvioSMS)
        Dim servico As New SmsSumariosFaltasService
        Dim servicoEnvio As New TalroZo.SMSs.SMSService
        Dim lista As New List(Of ResultadoEnvioSMS)

        For Each c In contactos
            If c.Tipo = TipoDestinatarioSMS.Professor Then
                Dim resultado = servico.EnviaSMS(c, mensagem, idProfessorRemetente, nifProfessorRemetente, idUtilizador, nomeTipoUtilizador, enderecoIP)
                ' The second item of the send tuple is dropped; only the success flag and the
                ' error text are kept.
                lista.Add(New ResultadoEnvioSMS With {.Contacto = c, _
                                                      .Sucesso = resultado.Item1, _
                                                      .Erro = resultado.Item3})
            Else
                'Efetua envio de SMS para Alunos e para Encarregado de Educação
                Dim idEmissor As String
                Dim idTipoEmissor As Integer

                idEmissor = If(c.Aplicacao = MilaLia.Core.Shared.AppItem.Profissional, _
                                "INOVAR-PROFISSIONAL-Supervisor", _
                                "INOVAR-ALUNOS-Supervisor")
                ' For a student contact, the student's own id is sent. For a guardian contact, the
                ' related student's id is sent, and the guardian's id goes in idEE. For example,
                ' guardian 7 of student 15 gives 15 and 7, and student 15 alone gives 15 and 0.
                idTipoEmissor = If(c.Tipo = TipoDestinatarioSMS.Aluno, c.IdPessoa, c.IdAlunoRelacionado)
                Dim idEE = If(c.Tipo = TipoDestinatarioSMS.EncarregadoEducacao, c.IdPessoa, 0)

                ' c.Nome fills both name arguments, and an empty string list is passed.
                Dim resultado = servicoEnvio.EnviaSMS(idEmissor, idTipoEmissor, c.Nome, idEE, c.IdTurma, _
                                                      nifProfessorRemetente, idProfessorRemetente, c.Telemovel, _
                                                      c.Nome, mensagem, New List(Of String), idUtilizador, _
                                                      nomeTipoUtilizador, enderecoIP)
                lista.Add(New ResultadoEnvioSMS With {.Contacto = c, _
                                                      .Sucesso = resultado.Item1, _
                                                      .Erro = resultado.Item3})


            End If
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Regular classes of the year are read first, and their SMS settings are loaded in one batch
    ''' call. Only classes whose setting is on are kept. If the professional subsystem exists, the
    ''' same filtering is applied to its classes, with school ids read by a separate query. School
    ''' names are then resolved for the distinct school ids of both sets.
    ''' </summary>
    Private Function DaTurmasComSMSAtivo(anoLetivo As Integer) As List(Of TurmaComSMS)
        Dim lista As New List(Of TurmaComSMS)
        'Ensino Básico
        Dim dataSet = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma & " Pk_Turma", _
                                InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano & " Fk_Ano", _
                                InovarDal.DALENSINOBASICO.Turma.Columns.Designacao & " Designacao", _
                                InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Escola & " Fk_Escola").From(InovarDal.DALENSINOBASICO.Turma.Schema).Where(InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteDataSet
        ' The year id of each row, repeats included, feeds the lookup that gives each class its
        ' abbreviated year name.
        Dim anos = dataSet.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r.Try("Fk_Ano", 0))
        Dim hashAnos = EnsinoBasico.UtilService.HashNomeAnoEscolar(anos)
        Dim turmas = dataSet.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r.Try("Pk_Turma", 0)).ToList
        Dim configSMS = DadosExtraTurmaFactory.GetService(MilaLia.Core.Shared.AppItem.Regular).GetMany(Of InovarDal.DataStructRegular.ConfigTurmaSMS)(turmas)
        For Each t As DataRow In dataSet.Tables(0).Rows
            Dim idTurma = t.Try("Pk_Turma", 0)
            If Not TurmaTemSMSAtivo(configSMS, idTurma) Then Continue For
            ' A class whose year is not in the lookup falls back to a new NomeAnoEscolar and uses
            ' that object's NomeAbreviadoParaTurma.
            Dim nomeAbreviado = hashAnos.Try(t.Try("Fk_Ano", 0), New InovarDal.DALIDENT.NomeAnoEscolar).NomeAbreviadoParaTurma
            ' The display name joins the year abbreviation and the designation with a space, so
            ' abbreviation "X" and designation "A" give "X A".
            lista.Add(New TurmaComSMS With {.Id = idTurma,
                                           .Nome = nomeAbreviado & " " & t.Try("Designacao", ""),
                                           .FkEscolaAgrupamento = t.Try("Fk_Escola", 0),
                                           .App = MilaLia.Core.Shared.AppItem.Regular})
        Next

        'Ensino Profissional
        If SubSistema.TemProfissional(False) Then
            Dim servico As New BriteRix.DAL.AuxiliosService
            Dim turmasProf = servico.GetListaTurmas(anoLetivo, False)
            Dim configSMSProf = DadosExtraTurmaFactory.GetService(MilaLia.Core.Shared.AppItem.Profissional).GetMany(Of InovarDal.DataStructRegular.ConfigTurmaSMS)(turmasProf.Select(Function(t) t.PK_Turma))
            Dim dataSetDenParams = BriteRix.DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma & " Pk_Turma",
                                                                       BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento & " Fk_EscolaAgrupamento"
                                                                      ).From(BriteRix.DAL.Turma.Schema)
            ' The Turma query is limited to the professional class ids. Its rows become a class-id
            ' to school-id map; Pk_Turma is the key, so each id gives one entry.
            Dim dadosTurma = dataSetDenParams.Where(BriteRix.DAL.Turma.Columns.Pk_Turma).In(turmasProf.Select(Function(t) t.PK_Turma)).ExecuteDataSet.Tables(0)
            Dim hashEscola = dadosTurma.Rows.Cast(Of DataRow).ToDictionary(Function(r) r.Try("Pk_Turma", 0), Function(r) r.Try("Fk_EscolaAgrupamento", 0))
            For Each t In turmasProf
                If Not TurmaTemSMSAtivo(configSMSProf, t.PK_Turma) Then Continue For
                ' Professional names get a "Prof - " prefix. A class missing from hashEscola gets
                ' school 0.
                lista.Add(New TurmaComSMS With {.Id = t.PK_Turma,
                                               .Nome = "Prof - " & t.Ano_Turma & " " & t.Nome_Turma,
                                               .FkEscolaAgrupamento = hashEscola.Try(t.PK_Turma, 0),
                                               .App = MilaLia.Core.Shared.AppItem.Profissional})
            Next
        End If

        ' Only the distinct school ids are requested. A class whose school is not among the
        ' returned rows gets an empty NomeEscola.
        Dim hashEscolas = GLOBAL_.EscolaService.GetNomeSiglaEscola(lista.Select(Function(t) t.FkEscolaAgrupamento).Distinct.ToList).Rows.Cast(Of DataRow).ToDictionary(Function(r) r.Try("Pk_EscolaAgrupamento", 0), Function(r) r.Try("NomeEscola", ""))
        For Each t In lista
            t.NomeEscola = hashEscolas.Try(t.FkEscolaAgrupamento, "")
        Next

        Return lista
    End Function

    ''' <summary>
    ''' A class without a config entry counts as off. AndAlso skips the dictionary read when the key
    ''' is absent, so a missing key returns False instead of throwing.
    ''' </summary>
    Private Function TurmaTemSMSAtivo(config As Dictionary(Of Integer, InovarDal.DataStructRegular.ConfigTurmaSMS), idTurma As Integer) As Boolean
        Return config.ContainsKey(idTurma) AndAlso config(idTurma).UsaSMS
    End Function
End Class

''' <summary>
''' Erro holds the third item of the send tuple. It holds the validation message when the number is
''' rejected before sending.
''' </summary>
Public Class ResultadoEnvioSMS
    Public Property Contacto As ContactoSMS
    Public Property Sucesso As Boolean
    Public Property Erro As String
End Class

Public Class SmsSumariosFaltasService

    ''' <summary>
    ''' On the professional path, repeated teacher ids are collapsed, and ids without an identity
    ''' record are dropped. On the regular path, each returned row becomes one contact, so repeats
    ''' are left to the GroupBy in GetTodosContactosComSMS.
    ''' </summary>
    Public Function GetProfessoresDaTurma(idTurma As Integer, app As MilaLia.Core.Shared.AppItem) As List(Of ContactoSMS)
        If app = MilaLia.Core.Shared.AppItem.Profissional Then
            Dim dt = New BriteRix.DAL.ProfessorService().DaListaProfessoresTurma(idTurma)
            Dim ids = dt.Distinct("IDProfessor")
            Dim hash = EnsinoBasico.UtilService.DaIdentProfs(ids)
            Return ids.Where(Function(id) hash.ContainsKey(id)).Select(Function(id) NovoContactoProfessor(id, hash(id).Nome, hash(id).Telefone, idTurma, app)).ToList
        Else
            Return New EnsinoBasico.ProfessorService().DaListaProfessoresTurma(idTurma).Select(Function(p) NovoContactoProfessor(p.PK_Professor, p.Nome, p.Telefone, idTurma, app)).ToList
        End If
    End Function

    Public Function EnviaSMS(contacto As ContactoSMS, mensagem As String, idProfessorRemetente As Integer, nifProfessorRemetente As Integer, idUtilizador As Integer, nomeTipoUtilizador As String, enderecoIP As String) As Tuple(Of Boolean, Integer, String)
        ' Only a non-blank number that fails IsCellPhoneNumber is rejected, returning False, 0 and
        ' a message. A blank number is passed on to the sender as an empty string.
        If Not String.IsNullOrWhiteSpace(contacto.Telemovel) AndAlso Not GLOBAL_.UtilService.IsCellPhoneNumber(contacto.Telemovel) Then
            Return Tuple.Create(False, 0, "Nº de telemóvel inválido (" & contacto.Telemovel & ")")
        Else
            'Efetua envio de SMS para Alunos e para Encarregado de Educação
            Dim idAluno As Integer = 0
            Dim idEE As Integer = 0
            ' A Professor contact matches neither case, so both ids stay 0.
            Select Case contacto.Tipo
                Case TipoDestinatarioSMS.Aluno
                    idAluno = contacto.IdPessoa
                Case TipoDestinatarioSMS.EncarregadoEducacao
                    idAluno = contacto.IdAlunoRelacionado
                    idEE = contacto.IdPessoa
            End Select
            Dim servicoEnvio As New TalroZo.SMSs.SMSService
            ' The phone is trimmed, and Nothing becomes an empty string before it is sent.
            Return servicoEnvio.EnviaSMS(If(contacto.Aplicacao = MilaLia.Core.Shared.AppItem.Profissional, _
                                              "INOVAR-PROFISSIONAL-Supervisor", _
                                              "INOVAR-ALUNOS-Supervisor"), idAluno, contacto.Nome, _
                                              idEE, contacto.IdTurma, _
                                              nifProfessorRemetente, idProfessorRemetente, _
                                              If(contacto.Telemovel, "").Trim, contacto.Nome, _
                                              mensagem, New List(Of String), idUtilizador, _
                                              nomeTipoUtilizador, enderecoIP)
        End If
    End Function

    ''' <summary>
    ''' The contact has no related student. The class and school names are left for the caller to
    ''' fill in.
    ''' </summary>
    Private Function NovoContactoProfessor(idPessoa As Integer, nome As String, telefone As String, idTurma As Integer, app As MilaLia.Core.Shared.AppItem) As ContactoSMS
        Return New ContactoSMS With {.Tipo = TipoDestinatarioSMS.Professor, _
                                     .IdPessoa = idPessoa, _
                                     .Nome = nome, _
                                     .Telemovel = telefone, _
                                     .IdTurma = idTurma, _
                                     .Aplicacao = app}
    End Function
End Class
