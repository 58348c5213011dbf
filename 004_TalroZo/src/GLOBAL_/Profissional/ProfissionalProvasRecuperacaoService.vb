' Handles recovery-exam scheduling for professional courses and the notifications that follow it.
' It reads a recovery period and saves calendar entries. It can also set a date and time in bulk
' for exams, spreading each exam to the equivalent discipline/module pairs found in a scheduling
' table. Whenever an entry's schedule changes, the code resets the e-mail link (Fk_EmailEnviado)
' on the matching ProvaRecuperacao rows. The notification path sets that link again, and
' AlunoNotificado reads it, so these three paths share that column as their state. Before anything
' is sent, the entry is checked for room, time and a date that is not in the past; then students,
' guardians and app users are gathered, an e-mail is sent and recorded, and one app message is
' saved per recipient.
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports InovarDal
Imports System.Data.Common
Imports BriteRix
Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT
Imports BriteRix.DAL
Imports TalroZo.DALDTOs
Imports TalroZo.EMAIL
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_.DALDTOsProfissional
Imports SubSonic
Namespace GLOBAL_.Profissional
    ''' <summary>
    ''' Most members are Shared; DaEpocaRecuperacao, DaListaModulosProvaRecuperacao and
    ''' CheckExisteProvaRecuperacao need an instance.
    ''' </summary>
    Public Class ProfissionalProvasRecuperacaoService

        ''' <summary>
        ''' Message returned by every validation path when the calendar entry is missing or lacks a
        ''' room, time or date.
        ''' </summary>
        Private Const _mensagemNaoCalendarizada As String = "Só é possível enviar notificação se a prova tiver data, hora e sala definidas."

        ''' <summary>
        ''' Returns the recovery period with this key only if its Activo flag is nonzero, otherwise
        ''' Nothing. The two zero arguments are fixed, and optional columns fall back to a default
        ''' date or 0 through Try.
        ''' </summary>
        Function DaEpocaRecuperacao(PKEpocaRecuperacao As Int32) As BriteRix.DALDTOs.DTOEpocasRecuperacao

            Dim R As BriteRix.DALDTOs.DTOEpocasRecuperacao = Nothing

            Dim DT As DataSet = DAL.DB.Select() _
                        .From(DAL.EpocasRecuperacao.Schema) _
                            .Where(DAL.EpocasRecuperacao.Columns.Pk_EpocaRecuperacao).IsEqualTo(PKEpocaRecuperacao) _
                            .And(DAL.EpocasRecuperacao.Columns.Activo).IsNotEqualTo(0) _
                        .ExecuteDataSet

            ' The loop keeps the last row read, so if several rows came back the last one would
            ' win.
            For Each dr As DataRow In DT.Tables(0).Rows

                R = New BriteRix.DALDTOs.DTOEpocasRecuperacao(dr.Item("PK_EpocaRecuperacao"),
                                             0, 0,
                                             dr.Item("AnoLectivo"),
                                             dr.Item("NomeEpoca"),
                                             dr.Item("Activo"),
                                             dr.Try("DataInicio", CDate(Nothing)),
                                             dr.Try("DataFim", CDate(Nothing)),
                                             dr.Try("MaximoDisciplinas", 0),
                                             dr.Try("MaximoModulos", 0))
            Next

            Return R

        End Function

        ''' <summary>
        ''' If the DTO's dictionary maps more than one calendar key to a discipline, one entry is
        ''' saved per pair. The same DTO is reused, with its key and discipline overwritten each
        ''' time, so afterwards the caller's DTO holds the last pair. Example: {10→3, 11→5} saves
        ''' key 10 with discipline 3, then key 11 with discipline 5, and returns the key from the
        ''' first save. A dictionary with zero or one entry saves the DTO as it stands.
        ''' </summary>
        Public Shared Function GravaCalendarioEpocaRecuperacao(ByVal R As DTOCalendarioEpocaRecuperacao, UtilizadorLOG As String) As Integer

            Dim IDCalendario As Integer = 0

            ' A dictionary with exactly one entry (as built in SaveCalendarioProva with key -1)
            ' takes the Else branch. In that case the dictionary's key and discipline are ignored,
            ' and the DTO's own PK_CalendarioEpocaRecuperacao and FK_Disciplina are used.
            If R._DictPKCalendaFKDisciplinasDoMesmoModulo.Count > 1 Then

                For Each pkCalendario In R._DictPKCalendaFKDisciplinasDoMesmoModulo.Keys
                    R.PK_CalendarioEpocaRecuperacao = pkCalendario
                    R.FK_Disciplina = R._DictPKCalendaFKDisciplinasDoMesmoModulo(pkCalendario)
                    Dim NewPkCalendario As Integer = SaveCalendarioEpocaRecuperacao(R, UtilizadorLOG)
                    ' Keeps the first key returned; a later key replaces it only if that first
                    ' save returned 0.
                    If IDCalendario = 0 Then
                        IDCalendario = NewPkCalendario
                    End If
                Next

            Else
                IDCalendario = SaveCalendarioEpocaRecuperacao(R, UtilizadorLOG)
            End If

            Return IDCalendario
        End Function

        ''' <summary>
        ''' Loads the entry by key; a key with no row gives an object with IsNew set. For an
        ''' existing entry, any change of date, time, room or teacher first clears the e-mail link
        ''' on the exams of the entry's stored period/discipline/module. All fields are then copied
        ''' from the DTO and the entry is saved, and its key is returned, including the key produced
        ''' by an insert.
        ''' </summary>
        Private Shared Function SaveCalendarioEpocaRecuperacao(ByVal R As DTOCalendarioEpocaRecuperacao, UtilizadorLOG As String) As Integer

            Dim MyCalendario As New DAL.CalendarioEpocaRecuperacao(R.PK_CalendarioEpocaRecuperacao)
            If MyCalendario.IsNew = False Then
                ' The Then branch is empty on purpose: when all four values match, the
                ' sent-notification links are left untouched. The DTO's date string goes through
                ' CDateMinha before it is compared.
                If MyCalendario.HoraProva = R.Hora_Prova AndAlso
                    MyCalendario.SalaProva = R.Sala_Prova AndAlso
                    MyCalendario.Fk_Professor = R.FK_Professor AndAlso
                    Date.Compare(MyCalendario.DataProva, UtilService.CDateMinha(R.Data_Prova)) = 0 Then

                Else
                    ' These are read before the assignments below overwrite them, so the clearing
                    ' targets exams that were notified about the previous schedule, even if the
                    ' period, discipline or module is also changing.
                    Dim disciplinaId = MyCalendario.Fk_Disciplina
                    Dim moduloId = MyCalendario.Fk_Modulo
                    Dim epocaId = MyCalendario.Fk_EpocaRecuperacao

                    LimpaIdEmailEnviado(epocaId, disciplinaId, moduloId, UtilizadorLOG)
                End If
            End If

            MyCalendario.Fk_EpocaRecuperacao = R.FK_EpocaRecuperacao
            MyCalendario.Fk_Disciplina = R.FK_Disciplina
            MyCalendario.Fk_Modulo = R.FK_Modulo

            ' A blank string or the empty date mask "  -  -" marks the date as absent instead of
            ' trying to convert it.
            If Trim(R.Data_Prova) = "" Or R.Data_Prova = "  -  -" Then
                MyCalendario.DataProvaHasValue = False
            Else
                MyCalendario.DataProva = UtilService.CDateMinha(R.Data_Prova)
            End If

            MyCalendario.HoraProva = R.Hora_Prova
            MyCalendario.SalaProva = R.Sala_Prova
            MyCalendario.Fk_Professor = R.FK_Professor

            MyCalendario.Save(UtilizadorLOG)

            Return MyCalendario.Pk_CalendarioEpocaRecuperacao

        End Function

        ''' <summary>
        ''' For each exam key, the exam's discipline/module is spread to its equivalent pairs. Each
        ''' pair without a calendar entry gets a new one with this date and time, an empty room and
        ''' teacher 0. Each existing entry is updated only when Recalculou is True or the entry has
        ''' neither date nor time. Every insert or update is logged with the IP and user.
        ''' </summary>
        Public Shared Sub SaveCalendarioProva(ListaPKProvaCalendario As List(Of Integer), Data As String, Hora As String, Recalculou As Boolean,
                                        FKEpocaRecuperacao As Integer, OrdemModulosANQ As Boolean, EnderecoIP As String, UtilizadorLOG As String)
            Dim logService As New BriteRix.DAL.LogService
            ' The scheduling table for the period is loaded once and reused for every exam;
            ' GetPKModulosProvaRecuperacaoDaDisciplinaModulo filters it in memory.
            Dim DT As DataTable = New BriteRix.DAL.EscalonarCalendarioService().GetProvasParaCalendario(FKEpocaRecuperacao)
            For i = 0 To ListaPKProvaCalendario.Count - 1
                Dim IDProva As Integer = ListaPKProvaCalendario(i)
                Dim MyPR As New ProvaRecuperacao(IDProva)

                ' Keys without an exam record are skipped without any log entry.
                If MyPR.IsNew Then
                    Continue For
                End If

                ' The arguments go in module-then-discipline order, but each returned tuple is
                ' (discipline, module).
                Dim AddLastPK As List(Of Tuple(Of Integer, Integer)) = GetPKModulosProvaRecuperacaoDaDisciplinaModulo(DT, MyPR.Fk_Modulo, MyPR.Fk_Disciplina, OrdemModulosANQ)

                For Each TplIDM In AddLastPK
                    Dim MY_DT As DataTable = DAL.DB.Select(DAL.CalendarioEpocaRecuperacao.Columns.Pk_CalendarioEpocaRecuperacao, DAL.CalendarioEpocaRecuperacao.Columns.DataProva, DAL.CalendarioEpocaRecuperacao.Columns.HoraProva) _
                                        .From(DAL.CalendarioEpocaRecuperacao.Schema) _
                                        .Where(DAL.CalendarioEpocaRecuperacao.Columns.Fk_EpocaRecuperacao).IsEqualTo(MyPR.Fk_EpocaRecuperacao) _
                                        .And(DAL.CalendarioEpocaRecuperacao.Columns.Fk_Disciplina).IsEqualTo(TplIDM.Item1) _
                                        .And(DAL.CalendarioEpocaRecuperacao.Columns.Fk_Modulo).IsEqualTo(TplIDM.Item2).ExecuteDataSet.Tables(0)

                    ' No calendar entry exists yet for this period and pair.
                    If MY_DT.Rows.Count = 0 Then
                        ' The single-entry dictionary keyed -1 sends
                        ' GravaCalendarioEpocaRecuperacao down its single-save branch. So the
                        ' DTO's key 0 and the pair's discipline (Item1) are saved, not
                        ' MyPR.Fk_Disciplina.
                        Dim DictPKCalendaFKDisciplinasDoMesmoModulo As New Dictionary(Of Integer, Integer)
                        DictPKCalendaFKDisciplinasDoMesmoModulo.Add(-1, MyPR.Fk_Disciplina)
                        Dim R1 As New DTOCalendarioEpocaRecuperacao(0, MyPR.Fk_EpocaRecuperacao, TplIDM.Item1, TplIDM.Item2, "", 0, "", Data, Hora, "", 0, "", DictPKCalendaFKDisciplinasDoMesmoModulo)
                        Dim ID As Integer = GravaCalendarioEpocaRecuperacao(R1, UtilizadorLOG)
                        logService.SaveLog("COLOCOU DATAS PROVAS PELO CALENDARIO", EnderecoIP, "Criou Registo PK" & ID & " Data:" & Data & " Hora:" & Hora, "", Nothing, UtilizadorLOG, ID)
                    Else
                        For Each Z As DataRow In MY_DT.Rows

                            Dim REcalcula As Boolean = False
                            If Recalculou Then
                                ' A null DataProva reads as the 1900-01-01 default. So "not yet
                                ' scheduled" means no date (or exactly that date) together with a
                                ' blank time. An entry that has a date but a blank time is left
                                ' alone unless Recalculou is set.
                                REcalcula = True
                            ElseIf Z.Try("DataProva", New DateTime(1900, 1, 1)).Date = New DateTime(1900, 1, 1).Date AndAlso Trim(Z.Try("HoraProva", "")) = "" Then
                                REcalcula = True
                            End If

                            If REcalcula Then
                                Dim IDCalendarioEpocaRecuperacao As Integer = Z.Try("Pk_CalendarioEpocaRecuperacao", 0)
                                Dim MyCalendario As New DAL.CalendarioEpocaRecuperacao(IDCalendarioEpocaRecuperacao)
                                ' Here only a change of date or time clears the e-mail link; room
                                ' and teacher are not compared in this path.
                                If MyCalendario.IsNew = False Then
                                    If MyCalendario.DataProva.Date <> UtilService.CDateMinha(Data).Date OrElse MyCalendario.HoraProva <> Hora Then
                                        Dim disciplinaId = MyCalendario.Fk_Disciplina
                                        Dim moduloId = MyCalendario.Fk_Modulo
                                        Dim epocaId = MyCalendario.Fk_EpocaRecuperacao

                                        LimpaIdEmailEnviado(epocaId, disciplinaId, moduloId, UtilizadorLOG)
                                    End If
                                End If
                                MyCalendario.DataProva = UtilService.CDateMinha(Data)
                                MyCalendario.HoraProva = Hora
                                MyCalendario.Save(UtilizadorLOG)

                                logService.SaveLog("COLOCOU DATAS PROVAS PELO CALENDARIO", EnderecoIP, "Alterou Registo PK" & IDCalendarioEpocaRecuperacao & " Data:" & Data & " Hora:" & Hora, "", Nothing, UtilizadorLOG, IDCalendarioEpocaRecuperacao)
                            End If
                        Next
                    End If

                Next

            Next

        End Sub

        ''' <summary>
        ''' Finds the scheduling row for the exact discipline/module. Returns every distinct
        ''' (discipline, module) pair sharing that row's Sigla, plus the same Codigo when
        ''' OrdemModulosANQ is True, or the same Ordem otherwise. With no matching row, only the
        ''' input pair is returned. Example: Sigla "X", Codigo "M1" present for discipline 4/module
        ''' 20 and discipline 7/module 31 yields [(4,20),(7,31)].
        ''' </summary>
        Private Shared Function GetPKModulosProvaRecuperacaoDaDisciplinaModulo(DT As DataTable, FKModulo As Integer, PKDisciplina As Integer, OrdemModulosANQ As Boolean) As List(Of Tuple(Of Integer, Integer))
            ' The keys are integers, so they are concatenated into the filter without quotes.
            Dim LISTDisciplinas = DT.Select("PK_Disciplina = " & PKDisciplina & " AND PK_ModuloCurricular = " & FKModulo & "")

            If LISTDisciplinas Is Nothing OrElse LISTDisciplinas.Count = 0 Then
                Return {Tuple.Create(PKDisciplina, FKModulo)}.ToList
            End If

            Dim LISTIDS As New List(Of Tuple(Of Integer, Integer))
            ' Only the first matching row's code, order and acronym drive the search.
            Dim CodigoMod As String = LISTDisciplinas(0).Try("Codigo", "")
            Dim Ordem As Integer = LISTDisciplinas(0).Try("Ordem", 0)
            Dim Sigla As String = LISTDisciplinas(0).Try("Sigla", "")
            If OrdemModulosANQ Then
                ' Single quotes are doubled for DataTable.Select string-literal syntax, so a value
                ' containing an apostrophe keeps the expression valid.
                Dim LISTOF As DataRow() = DT.Select("Sigla = '" & Replace(Sigla, "'", "''") & "' AND Codigo = '" & Replace(CodigoMod, "'", "''") & "'")
                For i = 0 To LISTOF.Length - 1
                    Dim Z As DataRow = LISTOF(i)
                    Dim PKModulo = Z.Try("PK_ModuloCurricular", 0)
                    Dim PKDummy = Z.Try("PK_Disciplina", 0)
                    ' The Exists check drops repeats when the table holds several rows for the
                    ' same pair, so each pair is scheduled once.
                    If LISTIDS.Exists(Function(x) x.Item1 = PKDummy AndAlso x.Item2 = PKModulo) = False Then
                        LISTIDS.Add(Tuple.Create(PKDummy, PKModulo))
                    End If
                Next
            Else
                ' With ANQ ordering off, modules are matched by their numeric Ordem within the
                ' same acronym instead of by code.
                Dim LISTOF As DataRow() = DT.Select("Sigla = '" & Replace(Sigla, "'", "''") & "' AND Ordem = " & Ordem & "")
                For i = 0 To LISTOF.Length - 1
                    Dim Z As DataRow = LISTOF(i)
                    Dim PKModulo = Z.Try("PK_ModuloCurricular", 0)
                    Dim PKDummy = Z.Try("PK_Disciplina", 0)
                    If LISTIDS.Exists(Function(x) x.Item1 = PKDummy AndAlso x.Item2 = PKModulo) = False Then
                        LISTIDS.Add(Tuple.Create(PKDummy, PKModulo))
                    End If
                Next
            End If

            Return LISTIDS
        End Function

        ''' <summary>
        ''' Finds the exam by module-enrolment line and period; a result of 0 is taken as no exam,
        ''' and nothing is written. Otherwise the exam stores the e-mail key and the modifier
        ''' fields, and then a log row links the two.
        ''' </summary>
        Private Shared Sub GravaIdEmailEnviado(idLinhaModulo As Integer, idEpoca As Integer, idEmailEnviado As Integer, userName As String)
            Dim idProvaRecuperacao = GetIdProvaRecuperacaoPorLinhaModuloEEpoca(idLinhaModulo, idEpoca)
            If idProvaRecuperacao = 0 Then Return

            ' Left keeps at most the first 50 characters; shorter names pass unchanged.
            Dim userNameVal As String = Left(userName, 50)
            ' ModifiedOn is written as a string built from the local clock, with milliseconds.
            Dim modifiedOn As String = DateTime.Now.ToString("yyyyMMdd HH:mm:ss.fff")

            DAL.DB.Update(Of ProvaRecuperacao).Set(ProvaRecuperacao.Columns.Fk_EmailEnviado).EqualTo(idEmailEnviado) _
                .Set(ProvaRecuperacao.Columns.ModifiedBy).EqualTo(userNameVal) _
                .Set(ProvaRecuperacao.Columns.ModifiedOn).EqualTo(modifiedOn) _
                .Where(ProvaRecuperacao.Columns.Pk_ProvaRecuperacao).IsEqualTo(idProvaRecuperacao).Execute()

            GravaEmailLogProvasRecuperacao(idProvaRecuperacao, idEmailEnviado, userNameVal)
        End Sub

        ''' <summary>
        ''' With e-mail key 0 nothing is logged and False is returned; otherwise one
        ''' EmailLogProvasRecuperacao row is saved through the Ident connection.
        ''' </summary>
        Private Shared Function GravaEmailLogProvasRecuperacao(idProvaRecuperacao As Integer, idEmail As Integer, username As String) As Boolean
            If idEmail = 0 Then
                Return False
            End If

            Dim mp As New InovarDal.IdentOrmModel.EmailLogProvasRecuperacao()
            mp.IdProvaRecuperacao = idProvaRecuperacao
            mp.IdEmail = idEmail

            ' Using closes the connection after the save, also when Save throws.
            Using db As IDbConnection = InovarDal.IdentDataConnection.DBFactory.OpenDbConnection
                db.Save(mp, username)
            End Using
        End Function

        ''' <summary>
        ''' Sets Fk_EmailEnviado to 0 on every exam of the period/discipline/module, for all
        ''' students at once, so AlunoNotificado reports False for them until a new send.
        ''' </summary>
        Private Shared Sub LimpaIdEmailEnviado(idEpoca As Integer, idDisciplina As Integer, idModulo As Integer, username As String)
            ' A zero in any key skips the update, so an entry with unset foreign keys cannot reset
            ' exams matched on zero values.
            If idEpoca = 0 OrElse idDisciplina = 0 OrElse idModulo = 0 Then Return

            Dim userNameVal As String = Left(username, 50)
            Dim modifiedOn As String = DateTime.Now.ToString("yyyyMMdd HH:mm:ss.fff")

            DAL.DB.Update(Of ProvaRecuperacao).Set(ProvaRecuperacao.Columns.Fk_EmailEnviado).EqualTo(0) _
                .Set(ProvaRecuperacao.Columns.ModifiedBy).EqualTo(userNameVal) _
                .Set(ProvaRecuperacao.Columns.ModifiedOn).EqualTo(modifiedOn) _
                .Where(ProvaRecuperacao.Columns.Fk_EpocaRecuperacao).IsEqualTo(idEpoca) _
                .And(ProvaRecuperacao.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                .And(ProvaRecuperacao.Columns.Fk_Modulo).IsEqualTo(idModulo).Execute()
        End Sub

        Public Shared Function GetEmailToSend(emailInstitucional As String, email As String) As String
            If Not String.IsNullOrWhiteSpace(emailInstitucional) Then Return emailInstitucional
            If Not String.IsNullOrWhiteSpace(email) Then Return email
            Return ""
        End Function

        ''' <summary>
        ''' Maps each student to the guardian on their enrolments in classes of the given school
        ''' year, leaving out null or zero guardians. If a student has several enrolments with
        ''' different guardians, the last row read wins, because the indexer overwrites.
        ''' </summary>
        Private Shared Function GetIdEE(anoLetivo As Int32, idsAlunos As List(Of Int32)) As Dictionary(Of Int32, Int32)

            ' An empty list returns at once, so no query is built with an empty IN list.
            If Not idsAlunos.Any() Then Return New Dictionary(Of Int32, Int32)

            Dim dt As DataTable = DAL.DB.Select("Distinct " & Matricula.Columns.Fk_Aluno, Matricula.Columns.EncarregadoEducacao) _
                .From(Matricula.Schema) _
                .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                .Where(Matricula.Columns.Fk_Aluno).In(idsAlunos) _
                .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                .AndExpression(Matricula.Columns.EncarregadoEducacao).IsNotNull _
                .And(Matricula.Columns.EncarregadoEducacao).IsNotEqualTo(0) _
                .CloseExpression() _
                .ExecuteDataSet().Tables(0)

            Dim hashIdAlunoIdEncEduc As New Dictionary(Of Int32, Int32)
            For Each dr As DataRow In dt.Rows
                hashIdAlunoIdEncEduc(dr.Try(Matricula.Columns.Fk_Aluno, 0)) = dr.Try(Matricula.Columns.EncarregadoEducacao, 0)
            Next

            Return hashIdAlunoIdEncEduc
        End Function

        ''' <summary>
        ''' A key with no entry returns an empty DadosProva (Nothing room and time, default Date)
        ''' rather than Nothing, so callers rely on validation to reject it.
        ''' </summary>
        Public Shared Function GetDadosProvaPorIdCalendario(idCalendarioEpocaRecuperacao As Integer) As DadosProva
            Dim calEpocaRec As New DAL.CalendarioEpocaRecuperacao(idCalendarioEpocaRecuperacao)
            If calEpocaRec.IsNew Then Return New DadosProva()

            Dim dados As New DadosProva() With {.Data = calEpocaRec.DataProva, .Hora = calEpocaRec.HoraProva, _
                                                .Sala = calEpocaRec.SalaProva, .IdEpoca = calEpocaRec.Fk_EpocaRecuperacao}
            Return dados
        End Function

        ''' <summary>
        ''' Walks from the module-enrolment line through its enrolment line, turn offer, curricular
        ''' offer and distribution to the curriculum matrix. It returns that matrix's discipline key
        ''' grouped as IDDisciplina, or 0 when nothing matches.
        ''' </summary>
        Public Shared Function GetPKTurmaPelaLinhaMatricModulo(IDLMM As Int32) As Int32
            Dim MyDT As DataSet = DAL.DB.Select(New Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy)) _
                            .From(OfertaTurno.Schema) _
                            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                            .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                            .InnerJoin(LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                            .Where(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo).IsEqualTo(IDLMM) _
                            .ExecuteDataSet

            ' GroupBy yields one row per distinct discipline; only the first is returned.
            If MyDT.Tables(0).Rows.Count <> 0 Then
                Return MyDT.Tables(0).Rows(0).Try("IDDisciplina", 0)
            End If

            Return 0
        End Function

        ''' <summary>
        ''' Returns the exam key for this line and period; callers treat 0 as "no exam".
        ''' </summary>
        Private Shared Function GetIdProvaRecuperacaoPorLinhaModuloEEpoca(idLinhaModulo As Int32, idEpoca As Int32) As Int32
            Return DAL.DB.Select(ProvaRecuperacao.Columns.Pk_ProvaRecuperacao) _
                    .From(ProvaRecuperacao.Schema) _
                    .Where(ProvaRecuperacao.Columns.Fk_LinhaMatriculaModulo).IsEqualTo(idLinhaModulo) _
                    .And(ProvaRecuperacao.Columns.Fk_EpocaRecuperacao).IsEqualTo(idEpoca) _
                    .ExecuteScalar(Of Int32)
        End Function

        ''' <summary>
        ''' True when the exam for this line and period holds an e-mail key above 0. The reset done
        ''' by LimpaIdEmailEnviado makes this False again.
        ''' </summary>
        Public Shared Function AlunoNotificado(idEpoca As Int32, idLinhaModulo As Int32) As Boolean
            Dim exists = DAL.DB.Select(SubsonicExtensions.Count(ProvaRecuperacao.Fk_EmailEnviadoColumn, "")) _
                    .From(ProvaRecuperacao.Schema) _
                    .Where(ProvaRecuperacao.Columns.Fk_LinhaMatriculaModulo).IsEqualTo(idLinhaModulo) _
                    .And(ProvaRecuperacao.Columns.Fk_EpocaRecuperacao).IsEqualTo(idEpoca) _
                    .AndExpression(ProvaRecuperacao.Columns.Fk_EmailEnviado).IsNotNull() _
                    .And(ProvaRecuperacao.Columns.Fk_EmailEnviado).IsGreaterThan(0) _
                    .CloseExpression() _
                    .ExecuteScalar(Of Int32) > 0

            Return exists
        End Function

        ''' <summary>
        ''' Looks up the calendar-entry key for the period/discipline/module, then validates its
        ''' schedule; a non-positive key returns the "not scheduled" message without loading
        ''' anything.
        ''' </summary>
        Public Shared Function ValidaProvaParaNotificacao(idEpoca As Int32, idDiscipina As Int32, idModulo As Int32) As ValidationResult
            Dim provasRecuperacaoService = New ProvasRecuperacaoService()
            Dim idCalendarioProvaRecuperacao = provasRecuperacaoService.DAIDCalendarioProvaRecuperacao(idEpoca, idDiscipina, idModulo)
            If idCalendarioProvaRecuperacao <= 0 Then Return ValidationResult.NotValidResult(_mensagemNaoCalendarizada)

            Dim dadosProva = GetDadosProvaPorIdCalendario(idCalendarioProvaRecuperacao)
            Return ValidaProvaParaNotificacao(dadosProva)
        End Function

        Public Shared Function ValidaProvaParaNotificacao(idCalendarioProva As Integer) As ValidationResult
            If idCalendarioProva <= 0 Then Return ValidationResult.NotValidResult(_mensagemNaoCalendarizada)

            Dim dadosProva = GetDadosProvaPorIdCalendario(idCalendarioProva)
            Return ValidaProvaParaNotificacao(dadosProva)
        End Function

        ''' <summary>
        ''' DadosProva.Data is a non-nullable Date, so the date passed on is never Nothing. An empty
        ''' DadosProva fails on its blank room. An entry with room and time but no date carries the
        ''' default Date, which is earlier than today, so it gets the "future exams" message.
        ''' </summary>
        Public Shared Function ValidaProvaParaNotificacao(d As DadosProva) As ValidationResult
            If d Is Nothing Then Return ValidationResult.NotValidResult(_mensagemNaoCalendarizada)
            Return ValidaProvaParaNotificacao(d.Sala, d.Hora, d.Data)
        End Function

        ''' <summary>
        ''' Missing data is checked before the past-date rule, and the "&lt;Sala&gt;" placeholder
        ''' counts as no room. The comparison is with today at midnight, so an exam later today, or
        ''' earlier today, still passes.
        ''' </summary>
        Public Shared Function ValidaProvaParaNotificacao(salaProva As String, horaProva As String, Optional dataProva As Date? = Nothing) As ValidationResult
            If String.IsNullOrWhiteSpace(salaProva) OrElse salaProva = "<Sala>" OrElse String.IsNullOrWhiteSpace(horaProva) OrElse dataProva Is Nothing Then _
                Return ValidationResult.NotValidResult(_mensagemNaoCalendarizada)

            If dataProva < Date.Now.Date Then _
                Return ValidationResult.NotValidResult("Só é possível enviar notificações relativas a provas futuras.")

            Return ValidationResult.ValidResult()
        End Function

        ''' <summary>
        ''' Applies the same rules as ValidaProvaParaNotificacao but returns only a Boolean, with no
        ''' message.
        ''' </summary>
        Public Shared Function ValidarProvaParaNotificacao(salaProva As String, horaProva As String, dataProva As Date?) As Boolean
            Dim provaInvalida = String.IsNullOrWhiteSpace(salaProva) OrElse salaProva = "<Sala>" OrElse String.IsNullOrWhiteSpace(horaProva) OrElse dataProva Is Nothing OrElse dataProva < Date.Now.Date
            If provaInvalida Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Sends one e-mail addressed to the student, with the guardian's address in the
        ''' extra-address array. It records the e-mail, links it to the exam only on success, and
        ''' then saves the app messages. The returned result carries the send error text when the
        ''' send fails.
        ''' </summary>
        Private Shared Function EnviarNotificacao(idLinhaModulo As Int32,
                                    idEpoca As Int32,
                                    idTurma As Int32,
                                    idAluno As Int32,
                                    assunto As String,
                                    mensagem As String,
                                    emailEscola As String,
                                    nifEscola As String,
                                    configEmail As EmailConfig,
                                    anoLetivoInteiro As Int32,
                                    emailAluno As String,
                                    emailEE As String,
                                    destinatariosMensagemApp As List(Of MensagemAlunoAppDestinatario),
                                    tipoUser As String,
                                    user As String,
                                    idUser As Int32,
                                    ip As String) As ValidationResult

            Dim emailService As New EMAIL.EmailService()
            Dim nomeAmigavelRespondePara = New EMAIL.EmailService().Get_EmailNomeAmigavel_EmailRespondPara()
            Dim msg = emailService.SendEmail(configEmail.SMTP, configEmail.LoginSMTP, configEmail.PasswSMTP, assunto,
                                             emailEscola, emailAluno, mensagem, configEmail.EnableSSL, configEmail.PortaSMTP,
                                             nomeAmigavelRespondePara.Item1, nomeAmigavelRespondePara.Item2, New String() {emailEE})

            Dim result = New ValidationResult(True, "")
            ' SendEmail reports failure through its returned text; Nothing or blank means it
            ' succeeded.
            If Not String.IsNullOrWhiteSpace(msg) Then
                result.IsValid = False
                result.Message = "Não foi possível enviar a notificação pretendida. " & vbCrLf & msg
            End If

            ' The e-mail record is stored whether or not the send failed, and linked to the exam only when it succeeded.
            ' Its success flag and message come from result, and the recipients are kept as
            ' "student,guardian".
            Dim email = New DTOEmailEnviado(0, AppItem.Inovar.GetDescription, idTurma, 0, 0, DateTime.Now, emailEscola, String.Join(",", New String() {emailAluno, emailEE}), assunto, mensagem, "", result.IsValid, result.Message, New List(Of DTOAnexoEmail), 0)
            Dim idEmail As Int32 = emailService.GravaEmailEnviado(email, idUser, tipoUser, ip, user)

            If result.IsValid Then
                GravaIdEmailEnviado(idLinhaModulo, idEpoca, idEmail, user)
            End If

            ' App messages are saved even when the e-mail failed, and their outcome does not
            ' change the returned result.
            Dim emissor = New MensagemAlunoAppEmissor(idUser, "", 0, "")
            SaveMensagem(anoLetivoInteiro, idAluno, assunto, mensagem, idTurma, emissor, destinatariosMensagemApp, nifEscola, user, ip)

            Return result
        End Function


        ''' <summary>
        ''' Saves one app message per recipient, each with two fresh GUIDs; an empty list writes
        ''' nothing.
        ''' </summary>
        Private Shared Sub SaveMensagem(anoLetivoInteiro As Int32,
                                        idAluno As Int32,
                                        assunto As String,
                                        mensagem As String,
                                        idTurma As Int32,
                                        emissor As MensagemAlunoAppEmissor,
                                        destinatarios As List(Of MensagemAlunoAppDestinatario),
                                        nifEscola As String,
                                        user As String,
                                        ip As String)

            If Not destinatarios.Any() Then Return

            For Each d In destinatarios
                Dim msg = New MensagemAlunoApp(Guid.NewGuid().ToString(), anoLetivoInteiro, idAluno, assunto, "", mensagem, DateTime.Now, AppItem.Inovar, idTurma, emissor, d, False, Nothing, Guid.NewGuid().ToString(), "")
                MensagensAlunosService.SaveMensagem(msg, nifEscola, user, ip)
            Next
        End Sub

        ''' <summary>
        ''' Single-student entry point: wraps the student in a list for the list overload, and the
        ''' period comes from the calendar entry rather than from a parameter.
        ''' </summary>
        Public Shared Function NotifyAlunosProvasDefinidas(anoLetivoAtual As Int32,
                                                    idDisciplina As Int32,
                                                    idModulo As Int32,
                                                    idAluno As Int32,
                                                    idLinhaMatriculaModulo As Int32,
                                                    idCalendarioEpocaRecuperacao As Int32,
                                                    idTurma As Int32,
                                                    ano123 As Boolean,
                                                    nomeEscola As String,
                                                    tipoUser As String,
                                                    user As String,
                                                    idUser As Int32,
                                                    ip As String) As ValidationResult
            Dim dadosAlunos As New List(Of DadosAluno) From {New DadosAluno() With {.IdAluno = idAluno, .IdLinhaModulo = idLinhaMatriculaModulo, .IdTurma = idTurma}}
            Return NotifyAlunosProvasDefinidas(anoLetivoAtual, idDisciplina, idModulo, idCalendarioEpocaRecuperacao, ano123, nomeEscola, tipoUser, user, idUser, ip, dadosAlunos)
        End Function

        ''' <summary>
        ''' Lists the students enrolled in the exam for this period, discipline and module, and
        ''' returns a "no students" result when the list is empty. The period here is used only for
        ''' the listing; linking uses the calendar entry's period.
        ''' </summary>
        Public Shared Function NotifyAlunosProvasDefinidas(anoLetivoAtual As Int32,
                                                    idEpoca As Int32,
                                                    idDisciplina As Int32,
                                                    idModulo As Int32,
                                                    idCalendarioEpocaRecuperacao As Int32,
                                                    ano123 As Boolean,
                                                    nomeEscola As String,
                                                    tipoUser As String,
                                                    user As String,
                                                    idUser As Int32,
                                                    ip As String) As ValidationResult

            Dim provasRecuperacaoService = New ProvasRecuperacaoService()
            Dim listaAlunos = provasRecuperacaoService.DaListaAlunosClassificacaoProvaRecuperacao(idEpoca, New List(Of Int32) From {idDisciplina}, idModulo, ano123)
            If listaAlunos Is Nothing OrElse Not listaAlunos.Any() Then Return ValidationResult.NotValidResult("Não há alunos inscritos na prova.")

            ' Grouping by student means one notification per student. A student listed with
            ' several rows gets the module line and class of the first row only.
            Dim ls = (From x In listaAlunos Group x By x.FK_Aluno Into Group _
                                            Select New DadosAluno With {.IdAluno = Group.First().FK_Aluno, .IdLinhaModulo = Group.First().FK_LinhaMatriculaModulo, .IdTurma = Group.First().FK_Turma}).ToList()

            Return NotifyAlunosProvasDefinidas(anoLetivoAtual, idDisciplina, idModulo, idCalendarioEpocaRecuperacao, ano123, nomeEscola, tipoUser, user, idUser, ip, ls)
        End Function

        ''' <summary>
        ''' Validates the entry once, builds a subject and body shared by all students, and loads
        ''' identities and guardians in bulk. It then notifies each student in turn. Students
        ''' lacking an identity, a guardian link or a guardian record are skipped without being
        ''' reported. Send failures are collected, and the success message is returned only if none
        ''' occurred.
        ''' </summary>
        Public Shared Function NotifyAlunosProvasDefinidas(anoLetivoAtual As Int32,
                                                    idDisciplina As Int32,
                                                    idModulo As Int32,
                                                    idCalendarioEpocaRecuperacao As Int32,
                                                    ano123 As Boolean,
                                                    nomeEscola As String,
                                                    tipoUser As String,
                                                    user As String,
                                                    idUser As Int32,
                                                    ip As String,
                                                    dadosAlunos As List(Of DadosAluno)) As ValidationResult

            Dim dadosProva = GetDadosProvaPorIdCalendario(idCalendarioEpocaRecuperacao)
            If dadosProva Is Nothing Then Return ValidationResult.NotValidResult(_mensagemNaoCalendarizada)

            ' An empty DadosProva, from a key with no entry, is rejected here because its room is
            ' blank.
            Dim validaProva = ValidaProvaParaNotificacao(dadosProva.Sala, dadosProva.Hora, dadosProva.Data)
            If Not validaProva.IsValid Then Return validaProva

            Dim sala = dadosProva.Sala
            Dim hora = dadosProva.Hora
            Dim data = dadosProva.Data
            ' This is the entry's period, used later to find the exam record that receives the
            ' e-mail link.
            Dim idEpoca = dadosProva.IdEpoca

            ' Try falls back to an empty name when the lookup has no entry for the key.
            Dim nomeDisciplina = HashNomesDisciplinasProfissional(New List(Of Integer) From {idDisciplina}).Try(idDisciplina, "")
            Dim nomeModulo = HashNomeModulosProfissional(New List(Of Integer) From {idModulo}).Try(idModulo, "")
            Dim emailEscola = EscolaService.GetEmailEscola(1, AppItem.Inovar)
            Dim nifEscola = EscolaService.GetNIFEscola(1, AppItem.Inovar)
            Dim confgiEmail = EscolaService.GetConfigEmail(AppItem.Inovar)
            Dim anoLetivoEscola = AnoLetivoService.GetAnoLectivoAtivo(1, ModalidadeDeEnsino.Regular, AppItem.Inovar)
            Dim assunto = String.Format("Provas da época de recuperação ({0})", nomeEscola)
            ' The date is written with the fixed pattern dd-MM-yyyy; '-' is a literal in custom
            ' formats, so the text does not depend on culture.
            Dim mensagem = String.Format("A prova de recuperação do módulo/UFCD '{0}' da disciplina de '{1}' está calendarizada para {2}, às {3}, na sala {4}.", nomeModulo, nomeDisciplina, data.ToString("dd-MM-yyyy"), hora, sala)
            Dim listaInStrInvalidos = New List(Of String)

            Dim lPKAlunos = (From P In dadosAlunos Select P.IdAluno).ToList
            Dim hashPKAlIdent = DaIdentAlunos(lPKAlunos)
            Dim hashIdAlunoIdEncEduc = GetIdEE(anoLetivoAtual, lPKAlunos)
            ' Guardian records are loaded only when at least one guardian was found; otherwise
            ' this stays Nothing.
            Dim hashPKIEncEducIdet = If(hashIdAlunoIdEncEduc.Any, HashEncEdcProfissional(hashIdAlunoIdEncEduc.Values), Nothing)

            Dim hashPKParent_NOME = (New UtilService).GetParentescosAsDictionary
            For Each da In dadosAlunos

                Dim idAluno = da.IdAluno
                If Not hashPKAlIdent.ContainsKey(idAluno) Then Continue For
                Dim ia As InovarDal.DALIDENT.IdentAluno = hashPKAlIdent(idAluno)

                If Not hashIdAlunoIdEncEduc.ContainsKey(idAluno) Then Continue For
                Dim idEncEduc As Integer = hashIdAlunoIdEncEduc(idAluno)

                ' Execution reaches this line only when hashIdAlunoIdEncEduc contains this
                ' student, so that dictionary had entries and hashPKIEncEducIdet was built.
                If Not hashPKIEncEducIdet.ContainsKey(idEncEduc) Then Continue For
                Dim ee As DAL.EncarregadoEducacao = hashPKIEncEducIdet(idEncEduc)

                ' These four addresses decide which external users become app recipients.
                Dim emails As New List(Of String) From {ia.EmailInstitucional, ia.Email, ee.EmailInstitucional, ee.Email}

                Dim destinatarios As New List(Of MensagemAlunoAppDestinatario)

                ' External users are found by the student's process number.
                Dim listaUsers As List(Of UtilizadorExterno) = UtilzadoresService.DaUtilizadorsAlunos(ia.NumeroProcesso)
                For Each r In listaUsers
                    Dim uname As String = r.Login

                    If String.IsNullOrWhiteSpace(uname) Then Continue For

                    ' A user is added as a recipient only when its login appears in the addresses,
                    ' checked with ContainsToLower. PK_EE ties the recipient to the guardian.
                    If emails.ContainsToLower(uname) Then
                        Dim destinatario = New MensagemAlunoAppDestinatario(uname, r.IDParentesco) With {.PK_EE = idEncEduc}
                        destinatarios.Add(destinatario)
                    End If

                Next

                ' The student's address becomes the main recipient, and the guardian's address is
                ' picked by the same preference.
                Dim emailToSend = GetEmailToSend(ia.EmailInstitucional, ia.Email)
                Dim emailEE = GetEmailToSend(ee.EmailInstitucional, ee.Email)

                Dim result = EnviarNotificacao(da.IdLinhaModulo, idEpoca, da.IdTurma, idAluno, assunto, mensagem, emailEscola, nifEscola, confgiEmail, anoLetivoEscola, emailToSend, emailEE, destinatarios, tipoUser, user, idUser, ip)
                ' A failure is recorded and the loop moves on, so one bad address does not stop
                ' the other students.
                If Not result.IsValid Then
                    listaInStrInvalidos.Add(result.Message)
                End If
            Next

            If listaInStrInvalidos.Any Then
                ' Distinct merges identical errors; three students failing with the same server
                ' message produce one text.
                Return ValidationResult.NotValidResult(String.Join(",", listaInStrInvalidos.Distinct()))
            End If

            Return New ValidationResult(True, "Notificação enviada.")
        End Function

        ''' <summary>
        ''' Returns distinct modules that have recovery exams in the given disciplines in any year
        ''' up to and including AnoLectivo, limited to modules distributed in the school's
        ''' curricular offers. Results are sorted by designation. FK_Disciplina is part of the
        ''' DISTINCT, so a module used by two disciplines appears twice.
        ''' </summary>
        Public Function DaListaModulosProvaRecuperacao(AnoLectivo As Int32, LIDDisciplina As List(Of Int32), IDEscola As Int32) As DataSet

            Dim DT As DataSet = DAL.DB.Select("DISTINCT " & ModuloCurricular.Pk_ModuloCurricularColumn.QualifiedName & " AS IDModulo",
                                             ModuloCurricular.CodigoColumn.QualifiedName & " AS Codigo ",
                                             ModuloCurricular.DesignacaoColumn.QualifiedName & " AS Modulo ",
                                              ProvaRecuperacao.Fk_DisciplinaColumn.QualifiedName & " AS FK_Disciplina ") _
                       .From(ProvaRecuperacao.Schema) _
                       .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, ProvaRecuperacao.Fk_ModuloColumn) _
                       .Where(ProvaRecuperacao.Columns.AnoLectivo).IsLessThanOrEqualTo(AnoLectivo).And(ProvaRecuperacao.Columns.Fk_Disciplina).In(LIDDisciplina) _
                       .And(ModuloCurricular.Columns.Pk_ModuloCurricular).In(DAL.DB.Select(DistribuicaoModulo.Columns.Fk_ModuloCurricular) _
                                                                             .From(DistribuicaoModulo.Schema) _
                                                                             .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
                                                                             .Where(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(IDEscola)) _
                       .OrderAsc(ModuloCurricular.Columns.Designacao) _
                       .ExecuteDataSet


            Return DT

        End Function

        ''' <summary>
        ''' Returns the lines from the list that have an exam for this year, discipline and student,
        ''' each mapped to True. Lines without an exam are absent rather than False, and repeated
        ''' rows are ignored.
        ''' </summary>
        Public Function CheckExisteProvaRecuperacao(LIDLInhaMatriculaModulo As List(Of Int32), AnoLectivo As Int32, IDAluno As Int32, IDDisciplina As Int32) As Dictionary(Of Int32, Boolean)
            Dim DictReturn As New Dictionary(Of Int32, Boolean)

            Dim SqlComm As DataTable = DAL.DB.Select(ProvaRecuperacao.Columns.Fk_LinhaMatriculaModulo, ProvaRecuperacao.Columns.Pk_ProvaRecuperacao) _
                            .From(ProvaRecuperacao.Schema) _
                            .Where(ProvaRecuperacao.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                            .And(ProvaRecuperacao.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                            .And(ProvaRecuperacao.Columns.Fk_LinhaMatriculaModulo).In(LIDLInhaMatriculaModulo) _
                            .And(ProvaRecuperacao.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                            .ExecuteDataSet.Tables(0)

            For Each r As DataRow In SqlComm.Rows
                Dim ID As Integer = r.Try("Fk_LinhaMatriculaModulo", 0)
                If DictReturn.ContainsKey(ID) = False Then
                    DictReturn.Add(ID, True)
                End If
            Next

            Return DictReturn

        End Function

        ''' <summary>
        ''' One student to notify: the module line finds the exam record, and the class goes into
        ''' the e-mail record and the app message.
        ''' </summary>
        Public Class DadosAluno
            Public Property IdAluno As Integer
            Public Property IdLinhaModulo As Integer
            Public Property IdTurma As Integer
        End Class

        ''' <summary>
        ''' Schedule of one calendar entry; every field keeps its default when the entry does not
        ''' exist.
        ''' </summary>
        Public Class DadosProva
            Public Property Sala As String
            Public Property Hora As String
            Public Property Data As Date
            Public Property IdEpoca As Integer
        End Class

    End Class
End Namespace
