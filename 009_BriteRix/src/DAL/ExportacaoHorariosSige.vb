' Exports weekly class timetables from the local database to the SIGE SOAP service, sending one
' entry per student, period and scheduled lesson. ExportarHorarios is the entry point. It first
' loads SIGE disciplines, period times, class lists, timetables and SIGE users. Then, for each
' class, it clears each student's existing SIGE timetable once and walks every timetable row day
' by day, passing each lesson detail to SaveHorarioSige. SaveHorarioSige resolves the discipline
' through GetDisciplinaSige, which creates missing disciplines remotely and appends them to the
' shared list, then fills the row's WSHorario and posts it. All remote calls go through the single
' ws client, so the instance must be built with the service URL first.
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports BriteRix.Sige3ws36
Imports BriteRix.DALIDENT
Imports BriteRix.DALDTOs

Namespace DAL
Public Class ExportacaoHorariosSige

    ''' <summary>
    ''' Single SOAP client shared by every method. Its endpoint is set once in the constructor and
    ''' not changed afterwards.
    ''' </summary>
    Dim ws As SIGE3WebServiceSoapClient

    Sub New(ByVal url As String)

        ws = New BriteRix.Sige3ws36.SIGE3WebServiceSoapClient
        ' Only the address is replaced, so binding and other settings still come from the client's
        ' default configuration.
        ws.Endpoint.Address = New System.ServiceModel.EndpointAddress(url)

    End Sub

    ''' <summary>
    ''' Fetches every discipline known to SIGE. Any exception triggers exactly one more identical
    ''' call. If that call also fails, the exception reaches ExportarHorarios, which turns it into a
    ''' connection-failure message.
    ''' </summary>
    Private Function GetDisciplinasSige() As List(Of WSDisciplina)

        Try
            Return ws.GetAllDisciplina().ToList()
        Catch ex As Exception
            Return ws.GetAllDisciplina().ToList()
        End Try
    End Function

    ''' <summary>
    ''' Looks up the SIGE user whose external ID is the student key as text (e.g. 300 becomes
    ''' "300"), with the same single retry on exception. ExportarHorarios treats a Nothing result as
    ''' a student missing from SIGE.
    ''' </summary>
    Private Function GetUser(ByVal idAluno As Integer) As WSUtilizador

        Try
            Return ws.GetUtilizadorByExternalID(CStr(idAluno))
        Catch ex As Exception
            Return ws.GetUtilizadorByExternalID(CStr(idAluno))
        End Try

    End Function

    ''' <summary>
    ''' Maps each discipline key offered to the class to its full name. Rows with blank names are
    ''' left out, and for a repeated key the first name read wins. SaveHorarioSige uses this name to
    ''' find or create the discipline in SIGE.
    ''' </summary>
    Private Function GetListaDisciplinas(ByVal IDTurma As Integer) As Dictionary(Of Integer, String)

        GetListaDisciplinas = New Dictionary(Of Integer, String)

        Dim dsDisciplinas = DB.Select("DISTINCT " & Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso) _
                            .From(OfertaCurricular.Schema) _
                            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                            .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                            .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                            .ExecuteDataSet()

        For Each row1 As DataRow In dsDisciplinas.Tables(0).Rows
            Dim NomeDisc = row1.Try("NomeExtenso", "")
            Dim PKDisc = row1.Try("PK_Disciplina", 0)

            If Trim(NomeDisc) <> "" Then
                If Not GetListaDisciplinas.ContainsKey(PKDisc) Then

                    GetListaDisciplinas.Add(PKDisc, NomeDisc)

                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Maps each student to the turn offerings (OfertaTurno keys) they are enrolled in for the
    ''' class. Only enrolment lines whose Fk_SituacaoMatricula equals 1 are counted.
    ''' ExportarHorarios uses the map to drop lessons of turns a student does not attend.
    ''' </summary>
    Private Function GetListaPKOfertTurnosAlunos(ByVal IDTurma As Integer) As Dictionary(Of Integer, List(Of Integer))

        GetListaPKOfertTurnosAlunos = New Dictionary(Of Integer, List(Of Integer))

        '--Sublista de disciplinas--'
        Dim dsDisciplinas = DB.Select("DISTINCT " & OfertaTurno.Columns.Pk_OfertaTurno, Matricula.Columns.Fk_Aluno) _
                                    .From(OfertaCurricular.Schema) _
                                    .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                    .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                    .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                                    .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                                    .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1) _
                                    .ExecuteDataSet()


        ' One pass per distinct student: DataTable.Select keeps that student's rows, and their
        ' turn keys are de-duplicated.
        Dim lAlunos = dsDisciplinas.Tables(0).Distinct("Fk_Aluno").ToList()

        For k = 0 To lAlunos.Count - 1

            ' The list is seeded with 0 so lesson details whose Fk_OfertaTurno is 0 still pass the
            ' membership test in ExportarHorarios. Example: a student in turns 14 and 17 gets {0,
            ' 14, 17}.
            Dim lTurnos = {0}.ToList()
            lTurnos.AddRange(dsDisciplinas.Tables(0).Select("FK_Aluno = " & lAlunos(k) & "").Distinct("Pk_OfertaTurno").ToList())
            If Not GetListaPKOfertTurnosAlunos.ContainsKey(lAlunos(k)) Then

                GetListaPKOfertTurnosAlunos.Add(lAlunos(k), lTurnos)

            End If
        Next


    End Function

    ''' <summary>
    ''' Maps each curricular offering of the class to its discipline key, with the first value
    ''' winning on repeats. SaveHorarioSige looks up a lesson's FK_OfertaCurricular here, then uses
    ''' the discipline key against the GetListaDisciplinas names.
    ''' </summary>
    Private Function GetListaPKDisciplinas(ByVal IDTurma As Integer) As Dictionary(Of Integer, Integer)

        GetListaPKDisciplinas = New Dictionary(Of Integer, Integer)

        Dim dsDisciplinas = DB.Select("DISTINCT " & OfertaCurricular.Columns.Pk_OfertaCurricular, MatrizCurricular.Columns.Fk_Disciplina) _
                            .From(OfertaCurricular.Schema) _
                            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                            .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                            .ExecuteDataSet()

        For Each row1 As DataRow In dsDisciplinas.Tables(0).Rows
            Dim PKOferta = row1.Try("Pk_OfertaCurricular", 0)
            Dim PKDisc = row1.Try("Fk_Disciplina", 0)

            If Not GetListaPKDisciplinas.ContainsKey(PKOferta) Then

                GetListaPKDisciplinas.Add(PKOferta, PKDisc)

            End If
        Next

    End Function


    ''' <summary>
    ''' Maps each period number of the school year to its start and end times joined by '#', e.g. 3
    ''' -&gt; "10:05#10:55". ExportarHorarios splits this on '#' and each half on ':', so each time
    ''' needs hours and minutes or the later CInt conversion fails. If the same period appears with
    ''' different times, the first row read wins.
    ''' </summary>
    Private Function GetListaTempos(ByVal AnoLetivo As Integer) As Dictionary(Of Integer, String)

        GetListaTempos = New Dictionary(Of Integer, String)

        Dim ds = DB.Select("DISTINCT " & AnoLectivoTempoLectivo.Columns.Tempo, _
                                     AnoLectivoTempoLectivo.Columns.HoraInicio, _
                                     AnoLectivoTempoLectivo.Columns.HoraTermo) _
                            .From(AnoLectivo.Schema) _
                            .InnerJoin(AnoLectivoTempoLectivo.Fk_AnoLectivoColumn, AnoLectivo.Pk_AnoLectivoColumn) _
                            .Where(AnoLectivo.Columns.Ano).IsEqualTo(AnoLetivo) _
                            .ExecuteDataSet()

        Dim Tempo As Integer
        Dim inicio, termo As String
        For Each row As DataRow In ds.Tables(0).Rows
            Tempo = row.Try("Tempo", 0)
            inicio = row.Try("HoraInicio", "")
            termo = row.Try("HoraTermo", "")

            If Not GetListaTempos.ContainsKey(Tempo) Then
                GetListaTempos.Add(Tempo, inicio & "#" & termo)
            End If

        Next

    End Function

    ''' <summary>
    ''' Sets sigeH.Disciplina to the SIGE discipline whose Nome equals NomeDisc, creating one in
    ''' SIGE when none matches. A new discipline gets a prefixed external ID built from
    ''' PKDisciplina. Its short code is Sigla, or the first word of the name when Sigla is empty
    ''' (e.g. "Língua Portuguesa" gives "Língua"). Returns the service message on failure, leaving
    ''' sigeH.Disciplina unchanged, and an empty string on success.
    ''' </summary>
    Private Function GetDisciplinaSige(ByVal sigeH As WSHorario, ByVal lDisciplinasSige As List(Of WSDisciplina), _
                                       ByVal PKDisciplina As Integer, ByVal NomeDisc As String, ByVal Sigla As String) As String


        '---Disciplinas---'
        Dim SigeNomeDisciplina = NomeDisc
        Dim SigeDisciplina = lDisciplinasSige.Find(Function(x) x.Nome = SigeNomeDisciplina)

        If SigeDisciplina Is Nothing Then

            SigeDisciplina = New WSDisciplina With {.ExternalID = "Inovar_" & PKDisciplina, .Nome = NomeDisc, _
                                                    .Sigla = IIf(Sigla <> "", Sigla, NomeDisc.Split(" ")(0))}

            ' The ID assigned by SIGE comes back in dr.Value and is copied onto the local object
            ' before it is attached and reused.
            Dim dr = ws.SalvarDisciplina(SigeDisciplina, True)

            If Not dr.Ok Then
                Return dr.Message
            Else
                SigeDisciplina.ID = dr.Value
            End If

            '---Atribui o horario à disciplina---'
            sigeH.Disciplina = SigeDisciplina

            ' Appending to the caller's list lets later lessons in the same run find this
            ' discipline by name instead of creating it again.
            lDisciplinasSige.Add(SigeDisciplina)

        Else

            sigeH.Disciplina = SigeDisciplina

        End If

        Return ""

    End Function

    ''' <summary>
    ''' Returns an empty string when everything was sent, otherwise error text. Any of these ends
    ''' the export at once with only that message: set-up failures, a failed timetable clear, or a
    ''' lesson rejected by SaveHorarioSige. Missing timetables, missing students and exceptions
    ''' inside a class are instead collected in ErrosNaExportacao, and the loop moves on to the next
    ''' student or class.
    ''' </summary>
    Public Function ExportarHorarios(ByVal lIDTurmas As List(Of Integer), _
                                     ByVal AnoLetivo As Integer, ByVal Inicio1P As Date, ByVal Fim3P As Date, _
                                     ByVal DiaBase As Date, _
                                     ByVal escolaNIF As String) As String


        '---1ª Parte - Recolher toda a informação necessária'

        Dim listaAlunosTurma As Dictionary(Of Integer, List(Of DTOListaAlunosDirectorTurma))
        Dim listaHorarios As Dictionary(Of Integer, List(Of DTOHorarioSemanal))
        Dim SIGE3Utlizadores As Dictionary(Of Integer, WSUtilizador)
        Dim SIGE3Disciplinas As List(Of WSDisciplina)
        Dim Horas, Inicio, Termo As String()
        Dim us As New UtilService

        '---Prepara as disciplinas---'
        Try
            ' Loaded once and then grown by GetDisciplinaSige as disciplines are created, so every
            ' class shares the same list.
            SIGE3Disciplinas = Me.GetDisciplinasSige()
        Catch ex As Exception
            Return "Falha na ligação com o serviço do SIGE." & vbCrLf & vbCrLf & ex.ToString()
        End Try

        listaAlunosTurma = New Dictionary(Of Integer, List(Of DTOListaAlunosDirectorTurma))
        listaHorarios = New Dictionary(Of Integer, List(Of DTOHorarioSemanal))
        SIGE3Utlizadores = New Dictionary(Of Integer, WSUtilizador)


        ' Period times are read once for the school year and shared by all classes.
        Dim dicTempos = Me.GetListaTempos(AnoLetivo)

        Dim dtTurmas As DataTable = DB.Select("DISTINCT " & Turma.Columns.Pk_Turma, Turma.Columns.Fk_Ano, _
                                              Turma.Columns.Designacao, Turma.Columns.AnoLectivo) _
                                    .From(Turma.Schema) _
                                    .Where(Turma.Columns.Pk_Turma).In(lIDTurmas) _
                                    .ExecuteDataSet().Tables(0)

        ' Class keys come from the Turma rows actually found, so IDs in lIDTurmas with no matching
        ' row are ignored.
        Dim listaIDTurmas = dtTurmas.Distinct(Turma.Columns.Pk_Turma)

        ' escolas com professores SME
        Dim escolasSME = {"600018105", "600079660"}

        ' For schools in this NIF list, the classes' teachers are first exported to SIGE through
        ' ExpProfessoresSIGEService against the same endpoint. SaveHorarioSige later posts lessons
        ' per teacher for the same list. Any teacher-export error stops the run before any
        ' timetable is touched.
        If escolaNIF.IsIn(escolasSME) Then
            ' cria os professores de SME na escola
            Dim XX As ProfessorTurnoCollection = DB.Select() _
                            .From(ProfessorTurno.Schema) _
                            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                            .Where(OfertaCurricular.Columns.Fk_Turma).In(listaIDTurmas) _
                            .ExecuteAsCollection(Of ProfessorTurnoCollection)()

            ' Distinct teacher keys over every ProfessorTurno row linked to the turns of the
            ' selected classes.
            Dim PPPK = XX.Distinct(ProfessorTurno.Columns.Fk_Professor)

            Dim ProfsC = New ProfessorCollection().Where(Professor.Columns.Pk_Professor, Comparison.In, PPPK).Load()

            Dim listaProfessores As New List(Of DTOProfessores)
            For Each prof In ProfsC
                listaProfessores.Add(
                    New DTOProfessores(prof.Nome,
                                       prof.NomeReduzido,
                                       prof.NumeroContribuinte,
                                       prof.Email,
                                       prof.Fk_Escola,
                                       prof.Pk_Professor,
                                       prof.Telefone,
                                       prof.NumID,
                                       CStr(prof.Apagado),
                                       CStr(prof.Fk_Pessoal),
                                       prof.ProfessorExternoEscola))
            Next

            Dim exportacao = New DAL.ExpProfessoresSIGEService()

            ' The current endpoint URL is passed on, so teachers go to the same SIGE server as the
            ' timetables.
            Dim erros = exportacao.ExportacaoDocentesSIGE3(listaProfessores, "", ws.Endpoint.Address.Uri.ToString, True)

            If erros.Count > 0 Then
                Return String.Join(vbNewLine, erros)
            End If
        End If

        Dim Tsrv As New TurmaService
        Dim Hsrv As New HorariosService

        ' Dates of the week containing DiaBase, passed with the term bounds to HorariosService for
        ' each class. The Data of each day on the returned rows gives the calendar date of every
        ' SIGE entry.
        Dim datas = us.DaDatasSemana(DiaBase.Date, False)

        ' Any exception while gathering class lists, timetables or users aborts the export with
        ' one connection-failure message. This happens before anything is cleared in SIGE.
        Try

            For Each IDTurma In listaIDTurmas

                Dim ListaAlunosTurmaTmp = Tsrv.DaListaAlunosTurma(IDTurma)
                listaAlunosTurma(IDTurma) = ListaAlunosTurmaTmp

                listaHorarios(IDTurma) = Hsrv.DaListaHorario(AnoLetivo, IDTurma, datas, Inicio1P, Fim3P)

                For Each Aluno In ListaAlunosTurmaTmp
                    ' One remote lookup per student. A student listed in several classes is looked
                    ' up again, and the last result is kept.
                    SIGE3Utlizadores(Aluno.FK_Aluno) = Me.GetUser(Aluno.FK_Aluno)
                Next

            Next

        Catch ex As Exception
            Return "Falha na ligação com o serviço do SIGE." & vbCrLf & vbCrLf & ex.ToString()
        End Try


        '---2ª Parte - Varre as turmas

        Dim ErrosNaExportacao As String = ""

        Dim srvT As New TurmaService
        ' Students whose SIGE timetable was already cleared in this run.
        Dim AlunosApagados As New HashSet(Of Integer)

        For Each row1 As DataRow In dtTurmas.Rows

            Dim AnoTurma As Integer = row1.Try(Turma.Columns.Fk_Ano, 0)
            Dim IDTurma As String = row1.Try(Turma.Columns.Pk_Turma, "")
            Dim NomeTurma As String = srvT.DaNomeDaTurma(CInt(IDTurma))

            '---Dicionário de disciplinas---'
            Dim lDisciplinas = Me.GetListaDisciplinas(CInt(IDTurma))
            '---Lista de disciplinas (PKoferta)---'
            Dim ListaPKDisciplinas = Me.GetListaPKDisciplinas(CInt(IDTurma))
            'Dicionários de ofertas turno (Alunos)'
            Dim ListaPKOfertTurnoAluno = Me.GetListaPKOfertTurnosAlunos(CInt(IDTurma))

            Try

                ' listaHorarios was filled for each class during the first part, so only a Nothing
                ' value from DaListaHorario is reported here.
                Dim lHorarioSemanal = listaHorarios(CInt(IDTurma))

                If lHorarioSemanal Is Nothing Then
                    ErrosNaExportacao &= NomeTurma & " - " & "Turma sem horário." & vbCrLf
                    Continue For
                End If

                For Each Aluno In listaAlunosTurma(CInt(IDTurma))  '<- Para cada aluno 

                    Dim Utilizador = SIGE3Utlizadores.Try(Aluno.FK_Aluno, Nothing)

                    ' Students without a SIGE user are reported and skipped. For the others, a set
                    ' HorarioTurma flag is cleared and the user saved before individual timetable
                    ' entries are written.
                    If Utilizador Is Nothing Then
                        ErrosNaExportacao &= NomeTurma & " - Não existe Aluno(a) no SIGE " & Aluno.NomeAluno & "." & vbCrLf
                        Continue For
                    Else
                        If Utilizador.HorarioTurma Then
                            Utilizador.HorarioTurma = False
                            ws.SalvarUtilzador2(Utilizador)
                        End If
                    End If

                    '---Apaga os horários que o Aluno tem---'
                    If Not AlunosApagados.Contains(Aluno.FK_Aluno) Then
                        ' A student's SIGE timetable is cleared only the first time they are met
                        ' in this run, so entries written for an earlier class survive when the
                        ' same student appears in a later one. A failed clear ends the export
                        ' immediately.
                        Dim resApagarHor = ws.ApagarHorarioByUtilizador(CStr(Aluno.FK_Aluno))
                        If Not resApagarHor.Ok Then
                            Return "Erro SIGE:" & NomeTurma & " - " & resApagarHor.Message & vbCrLf
                        End If
                        AlunosApagados.Add(Aluno.FK_Aluno)
                    End If


                    For Each H As DTOHorarioSemanal In lHorarioSemanal

                        ' One WSHorario per timetable row, reused for every day and lesson of that
                        ' row. DiaDaSemanda is set before each day's lessons, and SaveHorarioSige
                        ' overwrites the discipline, times, external ID and user on each call.
                        Dim Horario = New WSHorario


                        Dim LastIDDia As Integer = 0
                        '---Segunda---'
                        If Not H.Segunda.naoHaAulas Then

                            Horario.DiaDaSemanda = DiasSemana.Segunda


                            ' Weekday number, 1 for Monday through 6 for Saturday, which
                            ' SaveHorarioSige puts at the start of the external ID.
                            LastIDDia = 1

                            ' Continue For here leaves the whole row, not just this day, so an
                            ' unknown period number also skips every later day of the row.
                            If Not dicTempos.ContainsKey(H.Tempo) Then Continue For

                            Horas = Split(dicTempos(H.Tempo), "#")
                            ' A period with no start or end time is skipped the same way, for all later
                            ' days of the row.
                            If Trim(Horas(0)) = "" OrElse Trim(Horas(1)) = "" Then Continue For

                            ' Example: Horas {"08:30", "09:20"} gives Inicio {"08", "30"} and
                            ' Termo {"09", "20"}, which SaveHorarioSige turns into hour and
                            ' minute.
                            Inicio = Split(Horas(0), ":")
                            Termo = Split(Horas(1), ":")

                            For Each ListaDetalhes In H.Segunda.DetalhesHorario

                                ' Students with no counted enrolment lines for the class have no
                                ' entry and receive every lesson. Other students receive only
                                ' lessons of turns in their list, which always includes 0. This
                                ' Continue For skips only the current lesson detail.
                                If ListaPKOfertTurnoAluno.ContainsKey(Aluno.FK_Aluno) Then
                                    If Not ListaPKOfertTurnoAluno(Aluno.FK_Aluno).Contains(ListaDetalhes.Fk_OfertaTurno) Then
                                        Continue For
                                    End If
                                End If

                                ' Any non-empty result ends the whole export with that message
                                ' alone; text already gathered in ErrosNaExportacao is not
                                ' returned with it.
                                Dim errResult = Me.SaveHorarioSige(Horario, Aluno.FK_Aluno, CInt(IDTurma), NomeTurma, _
                                                                   H, ListaDetalhes, Utilizador, LastIDDia, _
                                                                   Horas, Inicio, Termo, _
                                                                   ListaPKDisciplinas, lDisciplinas, SIGE3Disciplinas, _
                                                                   H.Segunda.Data, escolaNIF)

                                If errResult <> "" Then
                                    Return errResult
                                End If

                            Next

                        End If

                        '---Terça---'
                        If Not H.Terca.naoHaAulas Then

                            ' Same steps as Monday with weekday number 2. The remaining days
                            ' repeat this pattern up to Saturday with number 6.
                            Horario.DiaDaSemanda = DiasSemana.Terca

                            LastIDDia = 2

                            If Not dicTempos.ContainsKey(H.Tempo) Then Continue For

                            Horas = Split(dicTempos(H.Tempo), "#")

                            If Trim(Horas(0)) = "" OrElse Trim(Horas(1)) = "" Then Continue For

                            Inicio = Split(Horas(0), ":")
                            Termo = Split(Horas(1), ":")

                            For Each ListaDetalhes In H.Terca.DetalhesHorario

                                If ListaPKOfertTurnoAluno.ContainsKey(Aluno.FK_Aluno) Then
                                    If Not ListaPKOfertTurnoAluno(Aluno.FK_Aluno).Contains(ListaDetalhes.Fk_OfertaTurno) Then
                                        Continue For
                                    End If
                                End If

                                Dim errResult = Me.SaveHorarioSige(Horario, Aluno.FK_Aluno, CInt(IDTurma), NomeTurma, _
                                                                   H, ListaDetalhes, Utilizador, LastIDDia, _
                                                                   Horas, Inicio, Termo, _
                                                                   ListaPKDisciplinas, lDisciplinas, SIGE3Disciplinas, _
                                                                   H.Terca.Data, escolaNIF)

                                If errResult <> "" Then
                                    Return errResult
                                End If

                            Next

                        End If

                        '---Quarta---'
                        If Not H.Quarta.naoHaAulas Then

                            Horario.DiaDaSemanda = DiasSemana.Quarta

                            LastIDDia = 3

                            If Not dicTempos.ContainsKey(H.Tempo) Then Continue For

                            Horas = Split(dicTempos(H.Tempo), "#")

                            If Trim(Horas(0)) = "" OrElse Trim(Horas(1)) = "" Then Continue For

                            Inicio = Split(Horas(0), ":")
                            Termo = Split(Horas(1), ":")

                            For Each ListaDetalhes In H.Quarta.DetalhesHorario

                                If ListaPKOfertTurnoAluno.ContainsKey(Aluno.FK_Aluno) Then
                                    If Not ListaPKOfertTurnoAluno(Aluno.FK_Aluno).Contains(ListaDetalhes.Fk_OfertaTurno) Then
                                        Continue For
                                    End If
                                End If

                                Dim errResult = Me.SaveHorarioSige(Horario, Aluno.FK_Aluno, CInt(IDTurma), NomeTurma, _
                                                                   H, ListaDetalhes, Utilizador, LastIDDia, _
                                                                   Horas, Inicio, Termo, _
                                                                   ListaPKDisciplinas, lDisciplinas, SIGE3Disciplinas, _
                                                                   H.Quarta.Data, escolaNIF)

                                If errResult <> "" Then
                                    Return errResult
                                End If

                            Next

                        End If

                        '---Quinta---'
                        If Not H.Quinta.naoHaAulas Then

                            Horario.DiaDaSemanda = DiasSemana.Quinta

                            LastIDDia = 4

                            If Not dicTempos.ContainsKey(H.Tempo) Then Continue For

                            Horas = Split(dicTempos(H.Tempo), "#")

                            If Trim(Horas(0)) = "" OrElse Trim(Horas(1)) = "" Then Continue For

                            Inicio = Split(Horas(0), ":")
                            Termo = Split(Horas(1), ":")

                            For Each ListaDetalhes In H.Quinta.DetalhesHorario

                                If ListaPKOfertTurnoAluno.ContainsKey(Aluno.FK_Aluno) Then
                                    If Not ListaPKOfertTurnoAluno(Aluno.FK_Aluno).Contains(ListaDetalhes.Fk_OfertaTurno) Then
                                        Continue For
                                    End If
                                End If

                                Dim errResult = Me.SaveHorarioSige(Horario, Aluno.FK_Aluno, CInt(IDTurma), NomeTurma, _
                                                                   H, ListaDetalhes, Utilizador, LastIDDia, _
                                                                   Horas, Inicio, Termo, _
                                                                   ListaPKDisciplinas, lDisciplinas, SIGE3Disciplinas, _
                                                                   H.Quinta.Data, escolaNIF)

                                If errResult <> "" Then
                                    Return errResult
                                End If

                            Next

                        End If

                        '---Sexta---'
                        If Not H.Sexta.naoHaAulas Then

                            Horario.DiaDaSemanda = DiasSemana.Sexta

                            LastIDDia = 5

                            If Not dicTempos.ContainsKey(H.Tempo) Then Continue For

                            Horas = Split(dicTempos(H.Tempo), "#")

                            If Trim(Horas(0)) = "" OrElse Trim(Horas(1)) = "" Then Continue For

                            Inicio = Split(Horas(0), ":")
                            Termo = Split(Horas(1), ":")

                            For Each ListaDetalhes In H.Sexta.DetalhesHorario

                                If ListaPKOfertTurnoAluno.ContainsKey(Aluno.FK_Aluno) Then
                                    If Not ListaPKOfertTurnoAluno(Aluno.FK_Aluno).Contains(ListaDetalhes.Fk_OfertaTurno) Then
                                        Continue For
                                    End If
                                End If

                                Dim errResult = Me.SaveHorarioSige(Horario, Aluno.FK_Aluno, CInt(IDTurma), NomeTurma, _
                                                                   H, ListaDetalhes, Utilizador, LastIDDia, _
                                                                   Horas, Inicio, Termo, _
                                                                   ListaPKDisciplinas, lDisciplinas, SIGE3Disciplinas, _
                                                                   H.Sexta.Data, escolaNIF)

                                If errResult <> "" Then
                                    Return errResult
                                End If

                            Next


                        End If


                        '---Sábado---'
                        If Not H.Sabado.naoHaAulas Then

                            Horario.DiaDaSemanda = DiasSemana.Sabado

                            LastIDDia = 6

                            If Not dicTempos.ContainsKey(H.Tempo) Then Continue For

                            Horas = Split(dicTempos(H.Tempo), "#")

                            If Trim(Horas(0)) = "" OrElse Trim(Horas(1)) = "" Then Continue For

                            Inicio = Split(Horas(0), ":")
                            Termo = Split(Horas(1), ":")

                            For Each ListaDetalhes In H.Sabado.DetalhesHorario

                                If ListaPKOfertTurnoAluno.ContainsKey(Aluno.FK_Aluno) Then
                                    If Not ListaPKOfertTurnoAluno(Aluno.FK_Aluno).Contains(ListaDetalhes.Fk_OfertaTurno) Then
                                        Continue For
                                    End If
                                End If

                                Dim errResult = Me.SaveHorarioSige(Horario, Aluno.FK_Aluno, CInt(IDTurma), NomeTurma, _
                                                                   H, ListaDetalhes, Utilizador, LastIDDia, _
                                                                   Horas, Inicio, Termo, _
                                                                   ListaPKDisciplinas, lDisciplinas, SIGE3Disciplinas, _
                                                                   H.Sabado.Data, escolaNIF)

                                If errResult <> "" Then
                                    Return errResult
                                End If

                            Next


                        End If

                    Next '<--  For Each H As DTOHorarioSemanal In lHorarioSemanal

                Next  '<--  For Each Aluno In listaAlunosTurma


            Catch ex As Exception
                ' An exception anywhere in this class, including inside SaveHorarioSige, is
                ' recorded against the class, and the loop continues with the next class. Entries
                ' already sent and timetables already cleared stay in SIGE.
                ErrosNaExportacao &= NomeTurma & " - Falha na ligação com o serviço do SIGE." & vbCrLf
            End Try

        Next


        ' Empty when no class produced an error.
        Return ErrosNaExportacao

    End Function

    ''' <summary>
    ''' Sends one lesson detail K for one student to SIGE. It maps the detail's curricular offering
    ''' to a discipline key, resolves the discipline, fills sigeH with times on date data, then
    ''' finds the lesson's teachers and posts the entry. Returns an empty string when the entry is
    ''' accepted or skipped, otherwise the error text.
    ''' </summary>
    Private Function SaveHorarioSige(ByVal sigeH As WSHorario, ByVal FKALuno As Integer, ByVal IDTurma As Integer, _
                                     ByVal NomeTurma As String, _
                                     ByVal H As DTOHorarioSemanal, _
                                     ByVal K As DTOHorarioDatasDetalhes, _
                                     ByVal Utilizador As WSUtilizador, _
                                     ByVal idDay As Integer, ByVal Horas() As String, _
                                     ByVal Inicio() As String, ByVal Termo() As String, ByVal DPKDiscip As Dictionary(Of Integer, Integer), _
                                     ByVal DNomeDiscip As Dictionary(Of Integer, String), _
                                     ByVal lDisciplinasSige As List(Of WSDisciplina), ByVal data As Date, _
                                     ByVal escolaNIF As String) As String

        Dim SigeNomeDisciplina As String

        Dim ODPKOferta As Integer = 0
        SigeNomeDisciplina = ""

        If DPKDiscip.ContainsKey(K.FK_OfertaCurricular) Then ODPKOferta = DPKDiscip(K.FK_OfertaCurricular)
        ' A zero key, whether from a missing mapping or a zero Fk_Disciplina, skips the lesson
        ' without sending anything and without reporting an error.
        If ODPKOferta = 0 Then Return ""

        If DNomeDiscip.ContainsKey(ODPKOferta) Then SigeNomeDisciplina = DNomeDiscip(ODPKOferta)

        'Guarda o que é necessário antes
        Dim Err As String = Me.GetDisciplinaSige(sigeH, lDisciplinasSige, ODPKOferta, SigeNomeDisciplina, K.SiglaDisciplina)

        If Err <> "" Then
            Return Err
        End If

        '3 - prepara o horário '
        sigeH.HoraFim = New DateTime(data.Year, data.Month, data.Day, CInt(Termo(0)), CInt(Termo(1)), 0)
        ' Both times combine the lesson's calendar date with the period's hour and minute and zero
        ' seconds; e.g. Inicio {"08", "30"} gives 08:30:00 on data's day. CInt throws on
        ' non-numeric parts.
        sigeH.HoraInicio = New DateTime(data.Year, data.Month, data.Day, CInt(Inicio(0)), CInt(Inicio(1)), 0)
        ' The external ID joins weekday, start-time text, discipline key, class and student with
        ' '_'; e.g. 1, "08:30", 45, 12 and 300 give "1_08:30_45_12_300".
        sigeH.ExternalID = idDay & "_" & Horas(0) & "_" & ODPKOferta & "_" & IDTurma & "_" & FKALuno
        sigeH.Utilizador = Utilizador

        '---Salas---'
        Dim SigeSala As Sala = New Sala(K.FK_Sala)
        ' The room is read from the local Sala record and sent with a prefixed external ID. Only
        ' the per-teacher save below uses it.
        Dim SigeSala3 As WSSala = New WSSala With {.ExternalID = "I9_PROF_" & SigeSala.Pk_Sala, .Nome = SigeSala.Abreviatura, _
                                                   .Sala = SigeSala.Abreviatura}

        '3 -- descobrir o - professor - turma'
        Dim listaTurmas As New List(Of Integer)

        ' A detail with turn 0 stands for the whole curricular offering, so teachers of all its
        ' turns are gathered. Otherwise only the detail's own turn is used.
        If K.Fk_OfertaTurno = 0 Then
            Dim service = New CursoService()
            listaTurmas = service.GetFKsOfertasTurno(K.FK_OfertaCurricular)
        Else
            listaTurmas.Add(K.Fk_OfertaTurno)
        End If

        Dim XX As ProfessorTurnoCollection = New ProfessorTurnoCollection() _
                                            .Where(ProfessorTurno.Columns.Fk_OfertaTurno, Comparison.In, listaTurmas) _
                                            .Load()

        Dim lista = XX.Distinct(ProfessorTurno.Columns.Fk_Professor).ToList()

        ' Having no teacher returns an error, which ExportarHorarios treats as ending the whole
        ' export.
        If lista.Count() = 0 Then
            Return "Não existem professores na disciplina de '" & SigeNomeDisciplina & "' do Dia " &
                    data.ToShortDateString() & "."
        End If

        Dim ProfsC As ProfessorCollection = New ProfessorCollection() _
                                            .Where(Professor.Columns.Pk_Professor, Comparison.In, _
                                               IIf(lista.Count() = 0, {0}.ToList(), lista)) _
                                            .Load()

        Try

            ' For this school list the entry is posted once per teacher, with the room and the
            ' teacher's NumeroContribuinte. The first rejection returns that teacher's message and
            ' skips the remaining teachers. Other schools post the entry once, identified by its
            ' external ID.
            If escolaNIF.IsIn({"600018105", "600079660"}) Then
                ' Exportação parece estar a falhar (Externalid duplicado) então vamos
                ' fazer da forma dos professores normais - by pass pela exportação

                For Each objProf In ProfsC
                    Dim savehorario = ws.SalvarHorarioSalaProfessor(sigeH, SigeSala3, objProf.NumeroContribuinte)

                    If Not savehorario.Ok Then
                        Return "Turma » " & NomeTurma & vbCrLf & _
                              "Docente » " & objProf.Nome & vbCrLf & vbCrLf & _
                              "O Webservice do SIGE rejeitou o pedido com o seguinte erro: " & _
                              savehorario.Message & vbCrLf
                    End If
                Next

            Else
                ' Um erro de duplicação será reportado.

                Dim savehorario = ws.SalvarHorarioExternalID(sigeH)

                If Not savehorario.Ok Then
                    Return "Turma » " & NomeTurma & vbCrLf & vbCrLf & _
                            "O Webservice do SIGE rejeitou o pedido com o seguinte erro: " & _
                            savehorario.Message & vbCrLf
                End If

            End If

        Catch ex As Exception

            ' After an exception the same save path runs once more, starting again from the first
            ' teacher. An exception here propagates to ExportarHorarios, which records a
            ' connection failure for the class.
            If escolaNIF.IsIn({"600018105", "600079660"}) Then

                For Each objProf In ProfsC
                    Dim savehorario = ws.SalvarHorarioSalaProfessor(sigeH, SigeSala3, objProf.NumeroContribuinte)

                    If Not savehorario.Ok Then
                        Return "Turma » " & NomeTurma & vbCrLf & _
                              "Docente » " & objProf.Nome & vbCrLf & vbCrLf & _
                              "O Webservice do SIGE rejeitou o pedido com o seguinte erro: " & _
                              savehorario.Message & vbCrLf
                    End If
                Next

            Else

                Dim savehorario = ws.SalvarHorarioExternalID(sigeH)

                If Not savehorario.Ok Then
                    Return "Turma » " & NomeTurma & vbCrLf & vbCrLf & _
                            "O Webservice do SIGE rejeitou o pedido com o seguinte erro: " & _
                            savehorario.Message & vbCrLf
                End If

            End If

        End Try

        Return ""

    End Function

End Class
End Namespace
