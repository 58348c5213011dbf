' Builds and distributes the meeting calendar of an evaluation moment. It turns the calendar rows
' of a moment and school year into minutes records (actas) linked to their classes, and checks
' whether minutes exist from a given date on. It emails convocations for those minutes to
' teachers, through two parallel paths: the regular one reads the basic-education database, and
' the professional one reads the BriteRix.DAL and DALIDENT databases. The class keys for the
' professional path are always read first and then inlined into the minutes query. Helpers map
' classes to their education level, and one method renames a moment.
Imports System.Web
Imports InovarDal.SubSonicHelper
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Shared
Imports SubSonic
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_

Namespace EnsinoBasico

    Partial Class TurmaServiceNovoLayout

        ''' <summary>
        ''' Creates one acta for each calendar row whose class has no acta link yet. Each new acta
        ''' is linked to its class and to the classes aggregated to it, and gets the work-order
        ''' items of the class's level. Returns the names of the already-copied classes first and
        ''' the newly copied ones second.
        ''' </summary>
        Public Function CopiaCalendarioParaDiretorDeTurma(pkMomento As Double, anolectivo As Integer, user As String, ip As String) As Tuple(Of List(Of String), List(Of String))

            ' The last argument is the maximum length of the audit string stored with each saved
            ' record.
            Dim bd = UtilService.BuildBySubSonic(user, ip, 50)

            ' Keyed by school-year id and read inside the loop to choose which level's work-order
            ' items are copied.
            Dim niveisDeEnsino = New CalendarioReunioesService(False).GetDisAnoNivelDeEnsino()

            ' One row per meeting of the moment whose class belongs to the school year; Fk_Ano is
            ' carried along for the level lookup.
            Dim dt = InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " + CalendarioReunio.Columns.Pk_CalendarioReunioes + " Pk_CalendarioReunioes",
                   CalendarioReunio.Columns.Encerrada + " Encerrada",
                   CalendarioReunio.Columns.Data + " Data",
                   CalendarioReunio.Columns.Fk_ProfessorPresidente + " Fk_ProfessorPresidente",
                   CalendarioReunio.Fk_ProfessorSecretarioColumn.QualifiedName + " Fk_ProfessorSecretarioCalendario",
                   CalendarioReunio.Columns.HoraInicio + " HoraInicio",
                   CalendarioReunio.Columns.Fk_Sala + " Fk_Sala",
                   CalendarioReunio.Columns.Fk_Turma + " Fk_Turma",
                   Turma.Columns.Fk_Ano + " Fk_Ano").
            From(CalendarioReunio.Schema).InnerJoin(Turma.Pk_TurmaColumn, CalendarioReunio.Fk_TurmaColumn).
            Where(CalendarioReunio.Columns.Fk_CalendarioMomento).IsEqualTo(pkMomento).
            And(Turma.Columns.AnoLectivo).IsEqualTo(anolectivo).
            ExecuteDataSet().Tables(0)

            Dim l_PKS As List(Of Integer) = dt.Distinct("Pk_CalendarioReunioes").ToList()
            ' The -1 keeps the IN list from being empty when the moment has no meetings.
            l_PKS.Add(-1)
            Dim ActasJaCriadas As EquipaPedagogicaActaCollection =
                    InovarDal.DALENSINOBASICO.DB.Select().
                    From(EquipaPedagogicaActa.Schema).
                    Where(EquipaPedagogicaActa.Columns.Fk_CalendarioReunioes).In(l_PKS).
                    ExecuteAsCollection(Of EquipaPedagogicaActaCollection)()

            Dim _ProfessorService As New ProfessorService

            Dim listaTurmasDT As List(Of Integer) = dt.Distinct("Fk_Turma")
            ' Despite its name, this list holds acta keys, not class keys.
            Dim listatTurmasJaCriadas As List(Of Integer) = (From x As EquipaPedagogicaActa In ActasJaCriadas
                                                             Select x.Pk_EquipaPedagogicaActas).ToList()


            ' Same -1 guard as above, so the IN clause always has at least one value.
            listatTurmasJaCriadas.Add(-1)
            Dim _ActasTurmaColl = New EquipaPedagogicaActasTurmaCollection().Where(EquipaPedagogicaActasTurma.Columns.Fk_EquipaPedagogicaActas, Comparison.In, listatTurmasJaCriadas).Load()

            ' Every class linked to an existing acta of these meetings, including aggregated
            ' classes linked in earlier runs. Such a class is therefore skipped even if it has its
            ' own calendar row.
            Dim listatTurmasJa_Copiadas = (From x As EquipaPedagogicaActasTurma In _ActasTurmaColl Select x.Fk_Turma).ToList()
            ' Except removes duplicates and is evaluated lazily, only when enumerated after the
            ' loop; the source lists are not changed in between.
            Dim listatTurmasNEWCopia As IEnumerable(Of Integer) = listaTurmasDT.Except(listatTurmasJa_Copiadas)

            ' Work-order items from all rows are collected here and written in one batch after the
            ' loop.
            Dim TrabalhosCollToSave As New InovarDal.DALENSINOBASICO.EquipaPedagogicaActasOrdemTrabalhoCollection
            Dim _UtilService As New TalroZo.GLOBAL_.UtilService

            Dim ListaTurmasJaCopiadas As New List(Of String)
            Dim ListaTurmasNOVAS_A_Copiar As New List(Of String)

            ' The already-copied list is not updated inside the loop, so two qualifying rows for
            ' the same class each create their own acta.
            For Each linha As DataRow In dt.Rows
                Dim fk_Turma As Integer = linha.Try(Of Integer)("Fk_Turma", 0)
                If fk_Turma = 0 Then
                    Continue For
                End If
                'Se a turma já foi copiada
                If listatTurmasJa_Copiadas.Contains(fk_Turma) Then
                    Continue For
                End If

                Dim anoId As Integer = linha.Try(Of Integer)("Fk_Ano", 0)


                Dim NovoAcativo As New InovarDal.DALENSINOBASICO.EquipaPedagogicaActa
                'grava a acta
                With NovoAcativo

                    .Acta = ""
                    ' The acta starts locked when the calendar meeting is already closed.
                    .ActaBloqueada = _UtilService.TryGetValue(Of Boolean)(linha("Encerrada"), False)
                    .Anexo = Nothing
                    ' A missing meeting date falls back to 1 January 1900.
                    .Data = linha.Try("Data", New Date(1900, 1, 1))
                    .Fk_CalendarioReunioes = linha.Try(Of Integer)("Pk_CalendarioReunioes", 0)
                    .Fk_Presidente = linha.Try(Of Integer)("Fk_ProfessorPresidente", 0)
                    .Fk_Sala = linha.Try(Of Integer)("Fk_Sala", 0)
                    .Fk_Secretario = linha.Try(Of Integer)("Fk_ProfessorSecretarioCalendario", 0)
                    .Hora = linha.Try("HoraInicio")
                    .NomeFicheiroAnexo = ""
                    ' Saved at once because the link rows and work items below read its generated
                    ' key.
                    .Save(bd)
                End With

                ' Classes aggregated to this one in the same school year, for the basic-education
                ' application.
                Dim agregadas = RestricoesTurmasAgrupadasService.GetAgregadasAMim(fk_Turma, AppItem.Basico, anolectivo)
                Dim turmasID As List(Of Integer) = (From t As RestricoesTurmasAgrupadasService.Turma In agregadas
                                                    Select t.IdTurma).ToList
                ' Example: class 12 with aggregated classes 15 and 0 becomes [15, 0, 12], then
                ' [15, 12] after zeros are removed, giving two link rows.
                turmasID.Add(fk_Turma)
                turmasID.RemoveAll(Function(x) x = 0)
                turmasID.ForEach((Sub(t)
                                      Dim actaTurma As New EquipaPedagogicaActasTurma
                                      actaTurma.Fk_EquipaPedagogicaActas = NovoAcativo.Pk_EquipaPedagogicaActas
                                      actaTurma.Fk_Turma = t
                                      actaTurma.Save(bd)
                                      ' Only the row's own class copies work items, so aggregated
                                      ' classes do not multiply the items of one acta.
                                      If t <> fk_Turma Then Return
                                      ' Items are selected by moment, school year and the level
                                      ' mapped from the class's school year, so every class of one
                                      ' level receives the same list.
                                      Dim ordensTrabalho = InovarDal.DALENSINOBASICO.DB.Select().From(CalendarioReunioesOrdemTrabalho.Schema).
                                          Where(CalendarioReunioesOrdemTrabalho.Columns.Fk_CalendarioMomento).IsEqualTo(pkMomento).
                                          And(CalendarioReunioesOrdemTrabalho.Columns.AnoLectivo).IsEqualTo(anolectivo).
                                          And(CalendarioReunioesOrdemTrabalho.Columns.Fk_NivelEnsino).IsEqualTo(niveisDeEnsino(anoId)).
                                          ExecuteAsCollection(Of CalendarioReunioesOrdemTrabalhoCollection)()

                                      For Each trabalho In ordensTrabalho
                                          Dim trabalhoCopiadosparaActa = New EquipaPedagogicaActasOrdemTrabalho
                                          trabalhoCopiadosparaActa.Fk_EquipaPedagogicaActas = NovoAcativo.Pk_EquipaPedagogicaActas
                                          trabalhoCopiadosparaActa.OrdemTrabalhos = trabalho.OrdemTrabalho
                                          TrabalhosCollToSave.Add(trabalhoCopiadosparaActa)
                                      Next
                                  End Sub))


            Next

            ' Written only after every acta and link row has already been saved individually.
            TrabalhosCollToSave.BatchSave(bd)
            Dim turmaService As New TurmaService
            ' Not deduplicated, so a class linked to several actas appears once per link.
            For Each t In listatTurmasJa_Copiadas
                ListaTurmasJaCopiadas.Add(turmaService.DaNomeTurmaComAno(t))
            Next
            For Each t In listatTurmasNEWCopia
                ListaTurmasNOVAS_A_Copiar.Add(turmaService.DaNomeTurmaComAno(t))
            Next

            Return Tuple.Create(ListaTurmasJaCopiadas, ListaTurmasNOVAS_A_Copiar)
        End Function

        ''' <summary>
        ''' Both sending paths always run. A non-empty regular message takes priority, so a
        ''' professional message is dropped whenever the regular path also reports one; an empty
        ''' result means neither reported anything.
        ''' </summary>
        Public Function EnviarCalendarioPorEmailAosProfs(anolectivo As Integer, pkMomento As Double, smtp As String, login As String, pass As String, ssl As Boolean, porta As Integer, dataReuniao As Date, FKUtilizador As Integer, User As String, IP As String, MenuOrigemEnvio As String) As String
            Dim strParcial = EnviarCalendarioPorEmailAosProfsRegular(anolectivo, pkMomento, smtp, login, pass, ssl, porta, dataReuniao, FKUtilizador, User, IP, MenuOrigemEnvio)
            Dim strParcialProf = EnviarCalendarioPorEmailAosProfsProfissional(anolectivo, pkMomento, smtp, login, pass, ssl, porta, dataReuniao, FKUtilizador, User, IP, MenuOrigemEnvio)
            If strParcial <> "" Then
                Return strParcial
            ElseIf strParcialProf <> "" Then
                Return strParcialProf
            End If
            Return ""
        End Function


        ''' <summary>
        ''' True when at least one acta exists for a meeting of the moment dated on or after the
        ''' given day, in the professional or the basic database depending on the flag.
        ''' </summary>
        Public Function CheckExisteAtaCalendarioReuniao(Profissional As Boolean, anolectivo As Integer, pkMomento As Double, dataReuniao As Date) As Boolean

            ''Profissional
            If Profissional = True Then
                Dim turmasDT = BriteRix.DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma).
                From(BriteRix.DAL.Turma.Schema).
                Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anolectivo).
                ExecuteDataSet().Tables(0)

                ' Returning here avoids building an IN list from no class keys.
                If turmasDT.Rows.Count = 0 Then Return False
                Dim pks = turmasDT.Distinct(BriteRix.DAL.Turma.Columns.Pk_Turma)

                ' SubSonic builds the SELECT and joins, and the WHERE clause is appended as text.
                ' Class keys are inlined through BuildIN, while the moment and date go in as
                ' parameters.
                Dim dt As DataTable = Q(SubsonicProviderHelpers.Ident, InovarDal.DALIDENT.DB.Select("DISTINCT " + CalendarioEquipaPedagogicaActa.Columns.Fk_EquipaPedagogicaActa).
                From(InovarDal.DALIDENT.CalendarioReunioesProfissional.Schema).
                InnerJoin(CalendarioEquipaPedagogicaActa.Fk_CalendarioReunioesProfissionalColumn, CalendarioReunioesProfissional.Pk_CalendarioReunioesProfissionalColumn).
                BuildSqlStatement() +
                " Where " + CalendarioReunioesProfissional.Columns.Fk_Turma + " IN " + UtilService.BuildIN(pks, "") + " And " + CalendarioReunioesProfissional.Columns.Fk_CalendarioMomento + " = @pkMomento " +
                " And " + CalendarioReunioesProfissional.DataColumn.QualifiedName + " > = @dataReuniao ",
                Parameter("pkMomento", pkMomento),
                Parameter("dataReuniao", dataReuniao.Date))
                ' Only the time part of the date is dropped, so any meeting from that day onward
                ' counts.
                Return dt.Rows.Count > 0
            Else
                ' Basic path: actas are reached through their calendar meeting and that meeting's
                ' class, filtered by moment and school year.
                Using dt As DataTable = Q(SubsonicProviderHelpers.Basico, InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " + EquipaPedagogicaActa.Columns.Pk_EquipaPedagogicaActas + " PK_Acta").
                From(EquipaPedagogicaActa.Schema).
                InnerJoin(CalendarioReunio.Pk_CalendarioReunioesColumn, EquipaPedagogicaActa.Fk_CalendarioReunioesColumn).
                InnerJoin(Turma.Pk_TurmaColumn, CalendarioReunio.Fk_TurmaColumn).
                BuildSqlStatement() +
                " Where " + CalendarioReunio.Columns.Fk_CalendarioMomento + " = @pkMomento " +
                " And " + Turma.Columns.AnoLectivo + " = @anolectivo " +
                " And " + CalendarioReunio.DataColumn.QualifiedName + " > = @dataReuniao ",
                Parameter("pkMomento", pkMomento),
                Parameter("anolectivo", anolectivo),
                Parameter("dataReuniao", dataReuniao.Date))
                    Return dt.Rows.Count > 0
                End Using
            End If

        End Function

        ''' <summary>
        ''' Sends a convocation for each regular acta with a meeting on or after the date. Returns
        ''' an empty string when there is nothing to send, a fixed message when the school email is
        ''' missing, or the distinct per-acta results joined by newlines.
        ''' </summary>
        Public Function EnviarCalendarioPorEmailAosProfsRegular(anolectivo As Integer, pkMomento As Double, smtp As String, login As String, pass As String, ssl As Boolean, porta As Integer, dataReuniao As Date, FKUtilizador As Integer, User As String, IP As String, MenuOrigemEnvio As String) As String
            Dim msgList As New List(Of String)

            ' The date parameter is passed through CONVERT with style 105 before the comparison.
            Using dt As DataTable = Q(SubsonicProviderHelpers.Basico, InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " + EquipaPedagogicaActa.Columns.Pk_EquipaPedagogicaActas + " PK_Acta").
                From(EquipaPedagogicaActa.Schema).
                InnerJoin(CalendarioReunio.Pk_CalendarioReunioesColumn, EquipaPedagogicaActa.Fk_CalendarioReunioesColumn).
                InnerJoin(Turma.Pk_TurmaColumn, CalendarioReunio.Fk_TurmaColumn).
                BuildSqlStatement() + " Where " + CalendarioReunio.Columns.Fk_CalendarioMomento + " = @pkMomento " +
                " And " + Turma.Columns.AnoLectivo + " = @anolectivo " +
                " And " + CalendarioReunio.DataColumn.QualifiedName + " > =  CONVERT(DATETIME,@dataReuniao,105)",
            Parameter("pkMomento", pkMomento),
            Parameter("anolectivo", anolectivo),
            Parameter("dataReuniao", dataReuniao.Date))

                ' An empty result tells the combining method that this path has nothing to report.
                If dt.Rows.Count = 0 Then Return ""

                Dim _EmailService As New TalroZo.EMAIL.EmailService
                ' The sender address is the email of the school with id 1.
                Dim emailDaEscola = _EmailService.GetSchoolEmail(1)
                If String.IsNullOrWhiteSpace(emailDaEscola) Then
                    Return "Não é possível enviar a convocatórias para turmas do ensino regular devido a não ter sido configurado o email da escola."
                End If

                ' The set collapses repeated acta keys, so each acta is sent at most once per
                ' call.
                Dim l_Pks_Actas As New HashSet(Of Integer)
                For Each r As DataRow In dt.Rows
                    l_Pks_Actas.Add(r.Try(Of Integer)("PK_Acta", 0))
                Next
                ' Throttling applies only above 30 actas and adds a 2-second pause after every
                ' send. Example: 31 actas add about 62 seconds, while 30 add none.
                Dim mandaPausa As Boolean = l_Pks_Actas.Count > 30

                Dim _UtilService As New UtilService

                ' Chunks of 10 are processed back to back with no step between them, so the split
                ' does not change the order or pacing of sends.
                Dim listaDeListasDePks = _UtilService.GetSplittedList(l_Pks_Actas, 10)
                For Each sublista In listaDeListasDePks
                    For Each pkActa In sublista
                        msgList.Add(_EmailService.EnviaConvocatoriaAosProfsDaTurma(pkActa, smtp, login, pass, ssl, porta.ToString(), emailDaEscola, FKUtilizador, User, IP, MenuOrigemEnvio))
                        If mandaPausa Then
                            System.Threading.Thread.Sleep(2000)
                        End If
                    Next
                Next

            End Using

            ' Identical result messages from different actas appear only once.
            Return String.Join(vbNewLine, msgList.Distinct())
        End Function

        ''' <summary>
        ''' Professional counterpart of the regular sender. It uses the professional class list, the
        ''' minutes-calendar link table and the professional school's email.
        ''' </summary>
        Public Function EnviarCalendarioPorEmailAosProfsProfissional(anolectivo As Integer, pkMomento As Double, smtp As String, login As String, pass As String, ssl As Boolean, porta As Integer, dataReuniao As Date, FKUtilizador As Integer, User As String, IP As String, MenuOrigemEnvio As String) As String
            Dim msgList As New List(Of String)

            ' Loading version record 1 works as a probe. If it throws, the method returns an empty
            ' string and no professional email is attempted.
            Try
                Dim c = New BriteRix.DAL.Versao(1)
            Catch ex As Exception
                Return ""
            End Try

            '' TURMAS
            Dim turmasDT = BriteRix.DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma).
            From(BriteRix.DAL.Turma.Schema).
            Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anolectivo).
            ExecuteDataSet().Tables(0)

            ' Keys of every professional class in the school year. Unlike the existence check,
            ' there is no early return here when the list is empty.
            Dim pks = turmasDT.Distinct(BriteRix.DAL.Turma.Columns.Pk_Turma)

            Using dt As DataTable = Q(SubsonicProviderHelpers.Ident, InovarDal.DALIDENT.DB.Select("DISTINCT " + CalendarioEquipaPedagogicaActa.Columns.Fk_EquipaPedagogicaActa).
              From(InovarDal.DALIDENT.CalendarioReunioesProfissional.Schema).
              InnerJoin(CalendarioEquipaPedagogicaActa.Fk_CalendarioReunioesProfissionalColumn, CalendarioReunioesProfissional.Pk_CalendarioReunioesProfissionalColumn).
            BuildSqlStatement() +
            " Where " + CalendarioReunioesProfissional.Columns.Fk_Turma + " IN " + UtilService.BuildIN(pks, "") + " And " + CalendarioReunioesProfissional.Columns.Fk_CalendarioMomento + " = @pkMomento " +
            " And " + CalendarioReunioesProfissional.DataColumn.QualifiedName + " > =  CONVERT(DATETIME,@dataReuniao,105)",
            Parameter("pkMomento", pkMomento),
            Parameter("dataReuniao", dataReuniao.Date))

                If dt.Rows.Count = 0 Then Return ""

                Dim _EmailService As New TalroZo.EMAIL.EmailService
                ' The sender address comes from the professional database's school record 1, not
                ' from the email service.
                Dim emailEscola = New BriteRix.DAL.Escola(1).Email
                If String.IsNullOrWhiteSpace(emailEscola) Then
                    Return "Não é possível enviar a convocatórias para turmas do ensino profissional devido a não ter sido configurado o email da escola."
                End If

                ' Same deduplication, throttle threshold and chunking as the regular path.
                Dim l_Pks_Actas As New HashSet(Of Integer)
                For Each r As DataRow In dt.Rows
                    l_Pks_Actas.Add(r.Try(Of Integer)(CalendarioEquipaPedagogicaActa.Columns.Fk_EquipaPedagogicaActa, 0))
                Next
                Dim mandaPausa As Boolean = l_Pks_Actas.Count > 30

                Dim _UtilService As New UtilService
                Dim listaDeListasDePks = _UtilService.GetSplittedList(l_Pks_Actas, 10)
                For Each sublista In listaDeListasDePks
                    For Each pkActa In sublista
                        ' The port is passed as an integer here, whereas the regular sender passes
                        ' it as a string.
                        msgList.Add(_EmailService.EnviaConvocatoriaAosProfsDaTurmaProfissional(pkActa, smtp, login, pass, ssl, porta, emailEscola, FKUtilizador, User, IP, MenuOrigemEnvio))
                        If mandaPausa Then
                            System.Threading.Thread.Sleep(2000)
                        End If
                    Next
                Next

            End Using

            Return String.Join(vbNewLine, msgList.Distinct())

        End Function

        ''' <summary>
        ''' Assigns through the indexer, so a repeated class key overwrites its entry instead of
        ''' throwing.
        ''' </summary>
        Function DaNivelEnsinoTurmas(ByVal pksturma As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim r As New Dictionary(Of Integer, String)
            For Each pkturma In pksturma
                r(pkturma) = DaNivelEnsinoTurma(pkturma)
            Next
            Return r
        End Function

        ''' <summary>
        ''' Follows class, then school year, then education level across three data layers, and
        ''' returns the level name in upper case.
        ''' </summary>
        Function DaNivelEnsinoTurma(pkturma As Integer) As String
            Dim nomeNivelEnsino As String

            Dim turma = New InovarDal.DALENSINOBASICO.Turma(pkturma)
            Dim anoescolar = New InovarDal.DALIDENT.NomeAnoEscolar(turma.Fk_Ano)
            Dim nivelensinoObj = New InovarDal.DALMISI.NivelEnsino(anoescolar.Fk_NivelEnsino)


            ' The checks run in a fixed order (pre-school, Oportunidade, Cidadania), so the first
            ' true flag sets the fixed label and later flags are ignored.
            Dim niveleducativo = VerificaNivel(nivelensinoObj.Pk_NivelEnsino)
            nomeNivelEnsino = nivelensinoObj.Designacao.ToUpper
            If niveleducativo(NivelEnsino.Pre) = True Then
                nomeNivelEnsino = "PRÉ-ESCOLAR"
            ElseIf niveleducativo(NivelEnsino.Oportunidade) = True Then
                nomeNivelEnsino = "PROGRAMA OPORTUNIDADE"
            ElseIf niveleducativo(NivelEnsino.Cidadania) = True Then
                nomeNivelEnsino = "PROGRAMA CIDADANIA"
            End If
            Return nomeNivelEnsino

        End Function

        ''' <summary>
        ''' Reads the class's school year in one scalar query and resolves the level from it.
        ''' </summary>
        Public Function DaIDNivelEnsinoTurma(pkturma As Integer) As Integer

            Dim anoTurma As Integer = InovarDal.DALENSINOBASICO.DB.Select(Turma.Columns.Fk_Ano).
                From(Turma.Schema).Where(Turma.Columns.Pk_Turma).IsEqualTo(pkturma).
                ExecuteScalar(Of Integer)()
            Return DaIDNivelEnsinoTurmaPeloAno(anoTurma)
        End Function

        ''' <summary>
        ''' The first query gives the year's level key. The second reads that same key back from the
        ''' level table, so when the row exists the result equals the first value.
        ''' </summary>
        Public Shared Function DaIDNivelEnsinoTurmaPeloAno(anoTurma As Integer) As Integer

            Dim idNivelEnsino As Integer = InovarDal.DALENSINOBASICO.DB.Select(NomeAnoEscolar.Columns.Fk_NivelEnsino).
                From(NomeAnoEscolar.Schema).Where(NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).IsEqualTo(anoTurma).
                ExecuteScalar(Of Integer)()

            'retorna o PK nível de ensino para q serve? para depois extrair se é pre
            Return InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALMISI.NivelEnsino.Columns.Pk_NivelEnsino).
                From(InovarDal.DALMISI.NivelEnsino.Schema).Where(InovarDal.DALMISI.NivelEnsino.Columns.Pk_NivelEnsino).IsEqualTo(idNivelEnsino).
                ExecuteScalar(Of Integer)()


        End Function

        ''' <summary>
        ''' Renames a calendar moment, loaded by its id, and saves it.
        ''' </summary>
        Public Sub GuardaMomento(idMomento As Integer, designacaoMomento As String, user As String, ip As String)

            Dim cal As New CalendarioMomento(idMomento)
            cal.Designacao = designacaoMomento
            ' Every save through this method marks the moment as not official.
            cal.Oficial = False

            ' The audit string is limited to the length of the ModifiedBy column.
            cal.Save(UtilService.BuildBySubSonic(user, ip, CalendarioMomento.ModifiedByColumn.MaxLength))

        End Sub


    End Class


End Namespace
