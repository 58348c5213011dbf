' Builds the attendance sheet for one artistic-education lesson and saves student presences on
' lesson summaries. GetAlunosGrupoDisciplinaComFaltas works out the summaries and the student list
' for the lesson, either from the timetable row or from a JSON list the caller passes. It queries
' the matching enrolments and merges each one with that day's absences and any saved summary
' presence, giving a DTOAlunoFaltas per enrolment with a flag for whether absences may be marked.
' Both save entry points route through GravaApagaPresenca, which deletes or saves one
' SumarioPresenca row and writes the resulting key back into the DTO. PodeMarcarFaltas separately
' decides whether a non-admin may mark absences for a given lesson slot.
Imports System.Data.SqlClient
Imports System.Web
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Utilizadores
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports ServiceStack.Text
Imports ServiceStack

Namespace EnsinoArtistico
Public Class ArtisticoFaltasService

    Public Shared Function GetAlunosGrupoDisciplinaComFaltas(anoLetivo As Integer, pkDisciplina As Integer, data As Date, horainicio As String, horatermo As String, fkAlunosGrupo As Integer, fkProfessor As Integer, idSumario As List(Of Integer), Optional listAlunos As String = "", Optional ByVal novo As Boolean = False, Optional ByVal doHorario As Boolean = True) As List(Of DTOAlunoFaltas)
        ' When no summary keys are supplied and the lesson is not new, the keys are looked up by
        ' discipline, teacher, start and end time, date and group, so that presences already saved
        ' on those summaries can be loaded further down.
        If (idSumario Is Nothing OrElse idSumario.Count = 0) And Not novo Then
            idSumario = InovarDal.DALENSINOBASICO.DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).From(ProfessorSumario.Schema).Where(ProfessorSumario.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).And(ProfessorSumario.Columns.Fk_Professor).IsEqualTo(fkProfessor).And(ProfessorSumario.Columns.HoraInicio).IsEqualTo(horainicio).And(ProfessorSumario.Columns.HoraTermo).IsEqualTo(horatermo).And(ProfessorSumario.Columns.DataSumario).IsEqualTo(data).And(ProfessorSumario.Columns.Fk_HorarioAlunosDisciplinaProfessor).IsEqualTo(fkAlunosGrupo).ExecuteDataSet().Tables(0).ColumnAsList(Of Integer)
        End If

        Dim _faltas As New Dictionary(Of Integer, DTOAlunoFaltas)
        Dim fsrv As New EnsinoBasico.FaltasService
        Dim gsrv As New GLOBAL_.UtilService
        Dim msrv As New EnsinoSecundario.MatriculasService
        Dim situacoes_matriculado As Integer() = gsrv.GetSituacoesMatriculado()

        Dim listAlunosArray As New List(Of Integer)

        Dim alunosQuery As String

        ' The students come from the ListaAlunos column of the matching timetable row when
        ' doHorario is set, and otherwise from the caller's JSON string.
        If doHorario Then
            Dim dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select(Horario.Columns.ListaAlunos).From(Horario.Schema).Where(Horario.Columns.Fk_Professor).IsEqualTo(fkProfessor).And(Horario.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).And(Horario.Columns.HoraInicio).IsEqualTo(horainicio).And(Horario.Columns.HoraTermo).IsEqualTo(horatermo).And(Horario.Columns.Dia).IsEqualTo(data).And(Horario.Columns.Fk_HorarioAlunosDisciplinaProfessor).IsEqualTo(fkAlunosGrupo).ExecuteDataSet().Tables(0)
            If dt.Rows.Count = 0 Then
                ' With no timetable row, -1 is added so the IN list built below still has one
                ' entry.
                listAlunosArray.Add(-1)
            Else
                ' The column holds a JSON array of student ids, for example "[12,15]" becomes 12
                ' and 15, and only the first returned row is read.
                listAlunosArray.AddRange(dt(0)(0).ToString().FromJson(Of List(Of Integer)))
            End If
        Else
            listAlunosArray.AddRange(listAlunos.FromJson(Of List(Of Integer)))
        End If

        ' The joins are built by SubSonic and the WHERE clause is appended as text. Discipline,
        ' year and teacher are bound parameters, while the student ids and the matriculated
        ' situations are written inline through BuildIN. One enrolment can still return several
        ' rows, because each enrolment line has its own situation and grade.
        alunosQuery = InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " IDAluno",
                                 LinhaMatricula.Columns.Fk_SituacaoMatricula & " IDSituacao",
                                 Matricula.Columns.Fk_SituacaoDaMatricula & " IDSituacaoDaMatricula",
                                 Matricula.Columns.Pk_Matricula & " AS IDMatricula",
                                 LinhaMatricula.Columns.Pk_LinhaMatricula & " AS IDLinhaMatricula",
                                 LinhaMatricula.Columns.Grau & " AS Grau", OfertaProfessor.Columns.Fk_Professor,
                                 Turma.Columns.Pk_Turma & " AS Pk_Turma",
                                 Turma.Columns.AnoLectivo & " AS AnoLectivo",
                                 MatrizCurricular.Columns.Fk_Disciplina,
                                 OfertaTurno.Columns.Pk_OfertaTurno, Matricula.Columns.DataSituacaoDaMatricula & " DataSituacaoDaMatricula").
                            From(OfertaProfessor.Schema).
                            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).
                            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                            InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                            InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                            InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement() &
                            " WHERE " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina AND " &
                            Turma.Columns.AnoLectivo & " = @anoLetivo AND " & OfertaProfessor.Columns.Fk_Professor & " = @fkProfessor AND " &
                            Matricula.Columns.Fk_Aluno & " IN " & GLOBAL_.UtilService.BuildIN(listAlunosArray, "") & " AND " &
                            LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN " & GLOBAL_.UtilService.BuildIN(situacoes_matriculado, "")


        Using dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, alunosQuery, SQL.Parameter(Of Integer)("anoLetivo", anoLetivo), New SqlParameter() {SQL.Parameter(Of Integer)("pkDisciplina", pkDisciplina), SQL.Parameter(Of Integer)("fkProfessor", fkProfessor)})
            ' Both situation columns are merged so that a single lookup resolves the line
            ' situation and the year situation.
            Dim setsituacoes As IEnumerable(Of Integer) = dt.Distinct("IDSituacao").Concat(dt.Distinct("IDSituacaoDaMatricula"))
            Dim hshAlunos As Dictionary(Of Integer, IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct("IDAluno"))
            Dim hshSituacoes As Dictionary(Of Integer, SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(setsituacoes.ToList())

            ' Absences for the lesson day and time, keyed by enrolment id, so each row below can
            ' fetch its own list.
            Dim listaFaltas As Dictionary(Of Integer, List(Of FaltasService.DTOTipoFalta)) = fsrv.DaListaFaltasDia(dt.Distinct("IDMatricula"), data, pkDisciplina, horainicio, horatermo)

            Dim mat_list As New List(Of Integer)
            Dim presencas As List(Of DTOSumarioPresenca) = GetPresencasNosSumarios(idSumario)

            For Each ln As DataRow In dt.Rows
                Dim fk_matricula As Integer = ln.Try("IDMatricula", 0)
                Dim fk_aluno As Integer = ln.Try("IDAluno", 0)
                ' The first row read for an enrolment wins, and later rows for the same
                ' IDMatricula are skipped.
                If mat_list.Contains(fk_matricula) Then
                    Continue For
                End If

                Dim fk_situacao As Integer = ln.Try("IDSituacao", 0)
                Dim fk_situacaoNoAno As Integer = ln.Try("IDSituacaoDaMatricula", 0)
                Dim _dataSituacao As Date = ln.Try(Of Date)("DataSituacaoDaMatricula", New Date(1900, 1, 1))
                ' This is a plain indexer with no fallback, unlike the Try lookups around it, so a
                ' student id missing from hshAlunos raises KeyNotFoundException.
                Dim ia As IdentAluno = hshAlunos(fk_aluno)
                Dim listfaltasdia As List(Of FaltasService.DTOTipoFalta) = listaFaltas.Try(fk_matricula, New List(Of FaltasService.DTOTipoFalta))

                ' Unknown situation ids fall back to an empty SituacaoMatricula, so the
                ' abbreviations below come from a blank object rather than failing.
                Dim so As SituacaoMatricula = hshSituacoes.Try(fk_situacao, New SituacaoMatricula)
                Dim som As SituacaoMatricula = hshSituacoes.Try(fk_situacaoNoAno, New SituacaoMatricula)


                Dim dtoDetalhes As New DTOAlunoDetalhes(fk_aluno, ln.Try("grau", 0), ln.Try("pk_turma", 0))

                ' The call number is the enrolment's order within its class.
                Dim numerochamada As Integer = msrv.GetNumeroOrdemTurma(fk_matricula, ln.Try("Pk_Turma", 0))
                Dim _dtoFalta As New DTOAlunoFaltas(fk_aluno, ia.NumeroProcesso, ia.Nome, fk_matricula,
                                     fk_situacaoNoAno, som.Abreviatura, _dataSituacao,
                                     fk_situacao, so.Abreviatura, numerochamada, pkDisciplina,
                                     ln.Try("IDLinhaMatricula", 0), data, horainicio, horatermo, 0,
                                     ln.Try("Pk_Turma", 0), dtoDetalhes.Turma, ln.Try("Grau", 0).ToString())

                If (_faltas.ContainsKey(fk_matricula)) Then
                    _dtoFalta.Faltas = _faltas(fk_matricula).Faltas
                End If

                For Each f As FaltasService.DTOTipoFalta In listfaltasdia
                    _dtoFalta.AddFalta(f.PK_MatriculaFalta, f.FK_TipoFalta)
                Next

                ' Across all summaries, the first presence found for this student is attached, so
                ' a student with presences on two summaries shows just the first.
                If presencas.Count > 0 Then
                    Dim pf As IEnumerable(Of DTOSumarioPresenca) = (From x As DTOSumarioPresenca In presencas Where x.FK_Aluno = fk_aluno)
                    If pf.Count > 0 Then
                        _dtoFalta.Presenca = pf(0)
                    End If
                End If

                Dim isEnabled As Boolean = True
                Dim messageDesativado As String = ""

                Dim efEscObrigatoria As Boolean = False

                ' A student whose FK_SituacaoMatricula is outside the matriculated set gets the
                ' abbreviation appended, for example "Ana (AN)". Whether marking stays enabled
                ' then depends on the branch below.
                If Not situacoes_matriculado.Contains(_dtoFalta.FK_SituacaoMatricula) Then
                    _dtoFalta.Nome += " (" & _dtoFalta.AbreviaturaSituacaoMatricula & ")"
                    ' For situation 4, marking stays enabled only if the age check for compulsory
                    ' schooling passes at the lesson date, and EF_EscObrigatoria records that
                    ' result.
                    If _dtoFalta.FK_SituacaoMatricula = 4 Then 'Escolaridade obrigatória
                        efEscObrigatoria = gsrv.VerificaIdade_EscolaridadeObrigatoria(_dtoFalta.DataNascimento, data)
                        isEnabled = efEscObrigatoria
                    Else
                        ' For other situations, marking is disabled once the lesson falls after
                        ' the situation date. A situation dated on the 10th with a lesson on the
                        ' 12th is disabled, while a lesson on the 10th itself stays enabled.
                        If data.Date > _dtoFalta.DataSituacaoMatricula Then
                            isEnabled = False
                        End If
                    End If
                End If

                If Not isEnabled Then
                    messageDesativado = "A situação do aluno, à data da aula, não permite a marcação de faltas."
                End If

                _dtoFalta.IsEnabled = isEnabled
                _dtoFalta.DisabledMessage = messageDesativado
                _dtoFalta.EF_EscObrigatoria = efEscObrigatoria
                ' Results are keyed by enrolment id, so the returned list has one entry per
                ' enrolment.
                _faltas(fk_matricula) = _dtoFalta

                mat_list.Add(fk_matricula)
            Next
        End Using

        Return _faltas.Values.ToList()
    End Function


    ''' <summary>
    ''' Loads every SumarioPresenca row whose summary key is in the list, with the keys inlined
    ''' through BuildIN, because the query is sent with no parameters.
    ''' </summary>
    Private Shared Function GetPresencasNosSumarios(fk_sumario As List(Of Integer)) As List(Of DTOSumarioPresenca)
        Dim listaPresencas As New List(Of DTOSumarioPresenca)

        Dim query As String = InovarDal.DALENSINOBASICO.DB.Select().From(SumarioPresenca.Schema).BuildSqlStatement()
        query &= " Where " & SumarioPresenca.Columns.Fk_Sumario & " IN " & GLOBAL_.UtilService.BuildIN(fk_sumario, "")

        Dim dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, query, SQL.EmptyParam)
        If dt.Rows.Count > 0 Then
            For Each ln As DataRow In dt.Rows
                Dim pres As New DTOSumarioPresenca(ln.Try("PK_SumarioPresencas", 0), ln.Try("FK_Sumario", 0), ln.Try("FK_Aluno", 0))
                listaPresencas.Add(pres)
            Next
        End If

        Return listaPresencas
    End Function


    ''' <summary>
    ''' Each DTO's Presenca is handed on as is, and a Nothing Presenca is skipped inside
    ''' GravaApagaPresenca.
    ''' </summary>
    Public Shared Sub GravaPresencasAluno(faltas As List(Of DTOAlunoFaltas), user As String, ip As String)
        For Each f As DTOAlunoFaltas In faltas
            GravaApagaPresenca(f.Presenca, user, ip)
        Next
    End Sub

    ''' <summary>
    ''' Each student gets a presence on the first summary whose class matches the student's class.
    ''' Students with no matching summary get none, and an existing Presenca keeps its saved row, which is updated.
    ''' </summary>
    Public Shared Sub GravaPresencasSemHorario(lpresencas As List(Of DTOAlunoFaltas), lPkSumarios As List(Of Integer), user As String, ip As String)

        For Each p As DTOAlunoFaltas In lpresencas
            For Each sm As Integer In lPkSumarios
                ' Each summary is loaded from the database for every student until one matches, so
                ' the cost grows with students times summaries.
                Dim sumario As New ProfessorSumario(sm)
                If sumario.Fk_Turma = p.pk_turma Then
                    ' Keeping the existing key makes the save update the stored row instead of
                    ' inserting a second one.
                    Dim pkExistente As Integer = If(p.Presenca Is Nothing, 0, p.Presenca.PK_SumarioPresenca)
                    p.Presenca = New DTOSumarioPresenca()
                    p.Presenca.PK_SumarioPresenca = pkExistente
                    p.Presenca.FK_Aluno = p.FK_Aluno
                    p.Presenca.FK_Sumario = sm
                    GravaApagaPresenca(p.Presenca, user, ip)
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns the saved row's key, or 0 when the presence is Nothing or was deleted.
    ''' </summary>
    Private Shared Function GravaApagaPresenca(dtoPresenca As DTOSumarioPresenca, user As String, ip As String) As Integer
        Dim out As Integer = 0
        If dtoPresenca IsNot Nothing Then
            Dim presenca As New SumarioPresenca(dtoPresenca.PK_SumarioPresenca)

            ' When Apagar is set, the row is deleted by key and the loaded object is not used.
            If dtoPresenca.Apagar Then
                SumarioPresenca.Delete(dtoPresenca.PK_SumarioPresenca)
            Else
                presenca.Fk_Aluno = dtoPresenca.FK_Aluno
                presenca.Fk_Sumario = dtoPresenca.FK_Sumario
                ' The audit context is built from the user and IP address passed in by the caller.
                presenca.Save(InovarDal.Utils.UtilService.BuildBySubSonic(user, ip, 50))
                out = presenca.Pk_SumarioPresencas
                ' The key is written back so that a later save of the same DTO updates this row.
                dtoPresenca.PK_SumarioPresenca = out
            End If
        End If

        Return out
    End Function

    ''' <summary>
    ''' The checks run in order. An admin passes at once, then the IP must be valid, then the edit
    ''' time window is checked, and if that fails an alternative summary and absence limit is tried.
    ''' </summary>
    Public Shared Function PodeMarcarFaltas(isAdmin As Boolean, dataFalta As Date, horaInicio As String, horaTermo As String, idProfessor As Integer, idTurma As Integer, idDisciplina As Integer, anoLetivo As Integer, idTipoDisciplina As Integer, numeroTurno As Integer, ip As String, idEscola As Integer) As ValidationResult

        If isAdmin Then Return ValidationResult.ValidResult()
        Dim resultIp = SumariosService.VerificaSeIPValido(idTurma, ip, idEscola)
        If (Not resultIp.IsValid) Then Return resultIp

        ' The lesson date is combined with its start time, so a lesson starting at "10:30" is
        ' checked at 10:30 on that day.
        Dim dataHoraFalta = dataFalta.Date.AddTime(horaInicio)
        Dim resultTime = SumariosService.VerificaPodeEditarFalta(dataHoraFalta, idTurma, idDisciplina, anoLetivo)
        If (resultTime.IsValid) Then Return ValidationResult.ValidResult() 'novo modo de registar faltas 2009

        ' The alternative limit is always evaluated for the Regular modality.
        Dim tipo = ModalidadeDeEnsino.Regular
        Dim result = Faltas.FaltasHelper.GetTemNovoLimiteParaSumariosFaltas(idProfessor, idTurma, idDisciplina, idTipoDisciplina, numeroTurno, dataHoraFalta, horaInicio, horaTermo, tipo)
        If (result) Then Return ValidationResult.ValidResult()

        ' When both the time window and the alternative limit fail, the time-window result is
        ' returned, so its message is what the caller sees.
        Return resultTime
    End Function

End Class
End Namespace
