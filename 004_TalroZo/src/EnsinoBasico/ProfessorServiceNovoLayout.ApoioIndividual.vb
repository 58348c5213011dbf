' Lists and saves absence marks and lesson summaries for individual support groups, as part of
' ProfessorServiceNovoLayout. The listing functions join class, enrolment and support-sheet tables
' to find the students of a professor's group. Each student is then paired with the absence rows
' stored for one summary and with an enrolment situation from MatriculasNovoLayoutService. The
' matching Grava subs write the edited DTOs back, deleting rows whose absence type is zero and
' copying new keys into the caller's objects. The remaining members number and renumber summaries
' and check support sheets for a professor, year or date.
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports System.Linq
Imports System.Data
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports System.Data.SqlClient
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_

Namespace EnsinoBasico
Partial Public Class ProfessorServiceNovoLayout


#Region "Apoio Individual: Marcação de Faltas"


    ''' <summary>
    ''' Obtem Lista de alunos em apoio individual, marcação de faltas (1ª aula/múltiplas faltas)
    ''' </summary>
    Public Function DaListaAlunosEmApoioIndividuaisParaFalta_MultiplasFaltas(IDDisciplina As Integer, IDProfessor As Integer, Grupo As String, AnoLectivo As Integer,
                                                                        IDSumarioApoio As Integer, DataSumario As Date, horaInicio As String, horaTermo As String, SoAlunosEmApoio As Boolean) As List(Of DTOAlunoFaltasApoio)

        ' Used only to look up the enrolment situation of each enrolment key found by the query
        ' below.
        Dim msl As New MatriculasNovoLayoutService
        ' Returns one row per matching student and enrolment, with the support start and end
        ' dates. It keeps sheets of this professor, group, subject and year, and drops enrolments
        ' whose situation code is in the listed set.
        Dim dt = DB.Select("DISTINCT" & Matricula.Fk_AlunoColumn.QualifiedName & " IDAluno ", Matricula.Pk_MatriculaColumn.QualifiedName & "pkMatricula" _
                            , FichaApoio.Columns.IniciadoEm & " DataInicio " _
                            , FichaApoio.Columns.TerminadoEm & " DataTermo ").
                    From(Turma.Schema).
                    InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                    InnerJoin(FichaApoio.Fk_AlunoColumn, Matricula.Fk_AlunoColumn).
                    Where(FichaApoio.Columns.Fk_ProfessorApoio).IsEqualTo(IDProfessor).
                    And(FichaApoio.Columns.Grupo).IsEqualTo(Grupo).
                    And(FichaApoio.AnoLectivoColumn).IsEqualTo(AnoLectivo).
                    And(Turma.AnoLectivoColumn).IsEqualTo(AnoLectivo).
                    And(FichaApoio.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina).
                    And(Matricula.Columns.Fk_SituacaoDaMatricula).NotIn(2, 3, 4, 5, 7, 10).
                ExecuteDataSet().Tables(0)

        ' Returning early also avoids running the IN query below with an empty list of students.
        If dt.Rows.Count = 0 Then Return New List(Of DTOAlunoFaltasApoio)
        Dim idsAlunos = DataTables.Distinct(dt, "IDAluno")
        ' Only absences attached to this one support summary are loaded, for every student found.
        Dim faltas = DB.Select.From(SumarioFaltaApoioIndividual.Schema).Where(SumarioFaltaApoioIndividual.Columns.Fk_Aluno).In(idsAlunos) _
                            .And(SumarioFaltaApoioIndividual.Columns.Fk_SumarioApoio).IsEqualTo(IDSumarioApoio).ExecuteAsCollection(Of SumarioFaltaApoioIndividualCollection)
        ' Groups absences by student, because one student may hold several absences on the same
        ' summary. For example, two rows for student 7 give dcFaltas(7) a list of two.
        Dim dcFaltas As New Dictionary(Of Integer, List(Of SumarioFaltaApoioIndividual))
        For Each f As SumarioFaltaApoioIndividual In faltas
            If dcFaltas.ContainsKey(f.Fk_Aluno) Then
                dcFaltas(f.Fk_Aluno).Add(f)
            Else
                dcFaltas(f.Fk_Aluno) = New SumarioFaltaApoioIndividual() {f}.ToList
            End If
        Next
        ' Keyed by student id; the lookup in the loop expects every student from the query to be
        ' present.
        Dim dcAlunos = UtilService.DaIdentAlunos(idsAlunos)
        ' Situations are keyed by enrolment, not by student.
        Dim listaSituacao = msl.DaListaSituacaoDaMatricula(DataTables.Distinct(dt, "pkMatricula"))

        ' Keyed by student id, so a student returned on several rows ends up as one DTO. Later
        ' rows replace the earlier DTO but inherit its absences.
        Dim resultsStrucReady As New Dictionary(Of Integer, DTOAlunoFaltasApoio)
        For Each stf As DataRow In dt.Rows
            ' Despite its name, this holds the student id and is the key for dcAlunos, dcFaltas
            ' and the results.
            Dim IDMatricula As Integer = DataRows.Try(stf, "IDAluno", 0)
            Dim ia As IdentAluno = dcAlunos(IDMatricula)
            Dim IDTipoFalta As Integer = 0
            Dim idFalta As Integer = 0
            Dim idDisciplinaFalta As Integer = IDDisciplina
            Dim idSumario As Integer = IDSumarioApoio
            ' Every DTO takes the summary date and the given hours, whatever is stored on the
            ' absence rows.
            Dim data As Date = DataSumario.Date
            Dim horaInicio1 As String = horaInicio
            Dim horaTermo1 As String = horaTermo

            Dim inicio = DataRows.Try(Of Date?)(stf, "DataInicio", Nothing)
            Dim terminoApoio = DataRows.Try(Of Date?)(stf, "DataTermo", Nothing)
            ' Compares dates only, ignoring time. A support that ended on 10 March counts as
            ' terminated for a summary on 10 March, but not for one on 9 March.
            Dim terminado As Boolean = terminoApoio.HasValue AndAlso terminoApoio.Value.Date <= DataSumario.Date

            ' Only when the flag is set are students skipped whose support starts after the
            ' summary day. A missing start date keeps the student, and ended supports are flagged
            ' rather than skipped.
            If SoAlunosEmApoio = True AndAlso inicio.HasValue AndAlso inicio.Value.Date > DataSumario.Date Then
                Continue For
            End If

            ' The situation comes from this row's enrolment key, so when one student has several
            ' rows, the situation of the last row is kept.
            Dim situacao = listaSituacao.Find(Function(x) x.IdMatricula = stf.Item("pkMatricula"))
            Dim idSituacao = situacao.IdSituacao
            Dim abrevSituacao = situacao.AbreviaturaSituacao

            Dim f As New DTOAlunoFaltasApoio(IDMatricula, ia.Nome, idDisciplinaFalta, data, idSumario, idSituacao, abrevSituacao, horaInicio1, horaTermo1, terminado)

            ' Students with no stored absence get an empty list, so their DTO starts with no
            ' absences.
            Dim faltasAluno = dcFaltas.Try(IDMatricula, New List(Of SumarioFaltaApoioIndividual))

            'Preserva as fatas já adicionadas para não perder as fatas (pkFalta) adicionadas anteriormente
            If resultsStrucReady.ContainsKey(IDMatricula) Then
                ' Absences already attached from an earlier row of the same student are carried
                ' over, and already hold this student's absences, so a repeated row neither drops
                ' nor repeats absence keys.
                f.Faltas = resultsStrucReady(IDMatricula).Faltas
            Else
                ' Attaches each stored absence key and type only the first time a student is met.
                For Each sf In faltasAluno
                    f.AddFalta(sf.Pk_SumarioFaltaApoioIndividual, sf.Fk_TipoFalta)
                Next
            End If

            ' Overwrites any earlier entry for the same student, keeping the absences carried over
            ' above.
            resultsStrucReady(IDMatricula) = f
        Next

        Return resultsStrucReady.Values.ToList
    End Function


    ''' <summary>
    ''' Absences are saved one by one. Those flagged for deletion, or with type 0, are removed by
    ''' key, and the rest are written with the date, summary, subject and hours of their student
    ''' DTO.
    ''' </summary>
    Public Sub GravaListaAlunosEmApoioIndividualParaFalta_MultiplasFaltas(ByRef faltas As List(Of DTOAlunoFaltasApoio), user As String, ip As String)

        For Each f In faltas
            For Each fa In f.Faltas
                ' Type 0 marks an absence that was cleared, so its stored row is deleted instead
                ' of saved.
                If (fa.ParaApagar OrElse fa.FK_TipoFalta = 0) Then
                    SumarioFaltaApoioIndividual.Delete(fa.PK_MatriculaFalta)
                Else
                    ' Loads the record by its key so that an existing absence is updated in place.
                    Dim m As New SumarioFaltaApoioIndividual(fa.PK_MatriculaFalta)
                    m.Fk_Aluno = f.FK_Aluno
                    m.Fk_TipoFalta = fa.FK_TipoFalta
                    m.Fk_Disciplina = f.FK_Disciplina
                    m.DataFalta = f.Data
                    m.Fk_SumarioApoio = f.FK_Sumario
                    m.HoraInicio = f.HoraInicio
                    m.HoraTermo = f.HoraTermo
                    m.Save(UtilService.BuildBySubSonic(user, ip, 50))
                    ' The key is copied back into the caller's DTO, so a later save of the same
                    ' list updates this row instead of adding another.
                    fa.PK_MatriculaFalta = m.Pk_SumarioFaltaApoioIndividual
                End If
            Next
        Next

    End Sub

#End Region

#Region "Apoio Individual: Marcação de Faltas (1ª aula) / Até 12/07/2019"

    ''' <summary>
    ''' Obtem Lista de alunos em apoio individual, marcação de faltas (1ª aula)
    ''' </summary>
    Public Function DaListaAlunosEmApoioIndividuaisParaFalta(IDDisciplina As Integer, IDProfessor As Integer, Grupo As String, AnoLectivo As Integer,
                                                                        IDSumarioApoio As Integer) As List(Of DTOSumarioFaltaApoio)

        ' Used only for the enrolment situation lookup below.
        Dim msl As New MatriculasNovoLayoutService

        Dim lst As New List(Of DTOSumarioFaltaApoio)

        ' Same student query as the multi-absence version, but without the support start date.
        Dim dt = DB.Select("DISTINCT" & Matricula.Fk_AlunoColumn.QualifiedName & " IDAluno ", Matricula.Pk_MatriculaColumn.QualifiedName & "pkMatricula" _
                            , FichaApoio.Columns.TerminadoEm & " DataTermo ").
                    From(Turma.Schema).
                    InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                    InnerJoin(FichaApoio.Fk_AlunoColumn, Matricula.Fk_AlunoColumn).
                    Where(FichaApoio.Columns.Fk_ProfessorApoio).IsEqualTo(IDProfessor).
                    And(FichaApoio.Columns.Grupo).IsEqualTo(Grupo).
                    And(FichaApoio.AnoLectivoColumn).IsEqualTo(AnoLectivo).
                    And(Turma.AnoLectivoColumn).IsEqualTo(AnoLectivo).
                    And(FichaApoio.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina).
                    And(Matricula.Columns.Fk_SituacaoDaMatricula).NotIn(2, 3, 4, 5, 7, 10).
                ExecuteDataSet().Tables(0)

        If dt.Rows.Count = 0 Then Return lst
        Dim idsAlunos = DataTables.Distinct(dt, "IDAluno")
        Dim faltas = DB.Select.From(SumarioFaltaApoioIndividual.Schema).Where(SumarioFaltaApoioIndividual.Columns.Fk_Aluno).In(idsAlunos) _
                            .And(SumarioFaltaApoioIndividual.Columns.Fk_SumarioApoio).IsEqualTo(IDSumarioApoio).ExecuteAsCollection(Of SumarioFaltaApoioIndividualCollection)
        ' Keeps a single absence per student; if a student has several on the summary, the last
        ' one read wins.
        Dim dcFaltas As New Dictionary(Of Integer, SumarioFaltaApoioIndividual)
        For Each f In faltas
            dcFaltas(f.Fk_Aluno) = f
        Next
        Dim dcAlunos = UtilService.DaIdentAlunos(idsAlunos)
        Dim listaSituacao = msl.DaListaSituacaoDaMatricula(DataTables.Distinct(dt, "pkMatricula"))

        For Each stf As DataRow In dt.Rows
            Dim pkMatricula As Integer = DataRows.Try(stf, "pkMatricula", 0)
            Dim IDMatricula As Integer = DataRows.Try(stf, "IDAluno", 0)
            Dim ia As IdentAluno = dcAlunos(IDMatricula)
            Dim IDTipoFalta As Integer = 0
            Dim idFalta As Integer = 0
            Dim idDisciplinaFalta As Integer = IDDisciplina
            ' Defaults used when the student has no stored absence: today's date, the given
            ' subject and summary, and empty hours.
            Dim data As Date = Now.Date
            Dim idSumario As Integer = IDSumarioApoio
            Dim horaInicio As String = ""
            Dim horaTermo As String = ""

            ' A stored absence replaces the defaults with its own key, type, subject, date,
            ' summary and hours.
            If dcFaltas.Count > 0 And dcFaltas.ContainsKey(IDMatricula) Then
                Dim fa = dcFaltas(IDMatricula)
                idFalta = fa.Pk_SumarioFaltaApoioIndividual
                IDTipoFalta = fa.Fk_TipoFalta
                idDisciplinaFalta = fa.Fk_Disciplina
                data = fa.DataFalta
                idSumario = fa.Fk_SumarioApoio
                horaInicio = fa.HoraInicio
                horaTermo = fa.HoraTermo
            End If

            Dim terminoApoio = DataRows.Try(Of Date?)(stf, "DataTermo", Nothing)
            ' Here any end date marks the support as terminated, with no comparison against a
            ' summary date.
            Dim terminado As Boolean = terminoApoio.HasValue

            ' Matched by the enrolment key of this row.
            Dim situacao = listaSituacao.Find(Function(x) x.IdMatricula = pkMatricula)
            Dim idSituacao = situacao.IdSituacao
            Dim abrevSituacao = situacao.AbreviaturaSituacao

            Dim f1 As New DTOSumarioFaltaApoio(idFalta, IDMatricula, ia.Nome, IDTipoFalta, idDisciplinaFalta, data, idSumario, idSituacao, abrevSituacao, horaInicio, horaTermo, terminado)
            lst.Add(f1)
        Next

        Return lst
    End Function


    ''' <summary>
    ''' Each DTO maps to at most one absence row. Type 0 deletes it; any other type saves it and
    ''' returns the key to the caller's object.
    ''' </summary>
    Public Sub GravaListaAlunosEmApoioIndividualParaFalta(ByRef faltas As List(Of DTOSumarioFaltaApoio), user As String, ip As String)

        Dim collFaltas As New SumarioFaltaApoioIndividualCollection

        For Each f As DTOSumarioFaltaApoio In faltas

            ' With a key of 0 and type 0 there is no stored row to delete.
            If f.FK_TipoFalta = 0 Then
                SumarioFaltaApoioIndividual.Delete(f.PK_SumarioFaltaApoio)
            Else
                Dim m As New SumarioFaltaApoioIndividual(f.PK_SumarioFaltaApoio)
                m.Fk_Aluno = f.FK_Aluno
                m.Fk_TipoFalta = f.FK_TipoFalta
                m.Fk_Disciplina = f.FK_Disciplina
                m.DataFalta = f.DataFalta
                m.Fk_SumarioApoio = f.FK_SumarioApoio
                m.HoraInicio = f.HoraInicio
                m.HoraTermo = f.HoraTermo
                collFaltas.Add(m)
                m.Save(UtilService.BuildBySubSonic(user, ip, 50))

                ' Copied back so that the caller's list refers to the stored row.
                f.PK_SumarioFaltaApoio = m.Pk_SumarioFaltaApoioIndividual
            End If

        Next

    End Sub

#End Region

#Region "Apoio Individual: Sumario Apoio"

    ''' <summary>
    ''' Saves a support summary and returns its key. A number is assigned when needed, and the
    ''' record of why a summary is unnumbered is kept in step with its numbering flag.
    ''' </summary>
    Public Function GravaSumarioAulaApoioIndividuais(sumario As DtoSumarioApoioIndividual, user As String, ip As String, idMotivo As Integer, numCanceladaAdmin As Boolean) As Integer

        Dim log As New LogService(user, ip)
        Dim m As New SumarioApoioIndividual(sumario.Pk_SumarioApoio)
        ' The existing record is logged before any field is overwritten, so the log holds the
        ' previous values.
        If Not m.IsNew Then log.SetLog(Of SumarioApoioIndividual)("77B9AD16-7ABA-4AA7-9C56-60E1D55B5198", m)

        m.DataSumario = sumario.DataSumario.Date
        m.DescricaoSumario = sumario.DescricaoSumario
        m.Fk_Disciplina = sumario.Fk_Disciplina
        m.Fk_Professor = sumario.Fk_Professor
        m.Fk_ProfessorAulasApoioIndividual = sumario.Fk_ProfessorAulasApoio
        m.HoraInicio = sumario.HoraInicio
        m.HoraTermo = sumario.HoraTermo
        m.Grupo = sumario.Grupo

        Dim numSumario = sumario.NumeroSumario

        ' A new number is taken only when the caller passed 0, the record as loaded is numbered,
        ' and no motive was given. If the highest number for this professor, subject and group is
        ' 14, the summary gets 15.
        If numSumario = 0 AndAlso m.SemNumeracao = False AndAlso idMotivo = 0 Then
            numSumario = DaNumeroMaiorSumarioApoioIndividual(sumario.Fk_Professor, sumario.Fk_Disciplina, sumario.Grupo) + 1
        End If

        m.NumeroSumario = numSumario
        m.DataGravacao = Now
        ' Set after the numbering test above, which therefore used the value read from the stored
        ' record.
        m.SemNumeracao = sumario.sumarioSemNumeracao
        m.NumeracaoCanceladaPelaGestao = numCanceladaAdmin
        m.Save(UtilService.BuildBySubSonic(user, ip, 50))

        ' Unnumbered summaries store a motive when one is given. Numbered summaries have any
        ' motive rows for this summary removed, so switching back to numbered clears them.
        If m.SemNumeracao Then

            If idMotivo > 0 Then
                ' Loads any motive row already linked to this summary, so saving again updates it.
                Dim semNumMotivo As New SumarioApoioIndividualMotivoNaoNumerado(SumarioApoioIndividualMotivoNaoNumerado.Columns.Fk_Sumario, m.Pk_SumarioApoioIndividual)
                semNumMotivo.Fk_Sumario = m.Pk_SumarioApoioIndividual
                semNumMotivo.Fk_Motivo = idMotivo
                semNumMotivo.Save(user)
            End If
        Else
            SumarioApoioIndividualMotivoNaoNumerado.Delete(SumarioApoioIndividualMotivoNaoNumerado.Columns.Fk_Sumario, m.Pk_SumarioApoioIndividual)
        End If

        ' For a new summary this is the key set by Save.
        Return m.Pk_SumarioApoioIndividual
    End Function

    ''' <summary>
    ''' Renumbers the summaries in the range from 1, in order of DataInicio, skipping those marked
    ''' unnumbered by the teacher or by management. Three summaries whose middle one is unnumbered
    ''' get 1, no change, 2.
    ''' </summary>
    Public Sub GravaNumeracaoSumariosApoioindividual(IDProfessor As Integer, IDDisciplina As Integer, Grupo As String, dataInicio As Date, dataFim As Date)

        Dim n As Integer = 0
        For Each sp In DaListaSumariosAulasApoioIndividuais(IDProfessor, IDDisciplina, Grupo, dataInicio, dataFim, 0).OrderBy(Function(x) x.DataInicio)

            If sp.sumarioSemNumeracao OrElse sp.sumarioSemNumeracaoPelaGestao Then Continue For

            n += 1

            Dim u As New SumarioApoioIndividual(sp.Pk_SumarioApoio)
            u.NumeroSumario = n
            ' Saved without user or ip, unlike the other saves here.
            u.Save()
        Next

    End Sub

    Public Function VerificaSeProfessorTemAulasApoioIndividual(pkProfessor As Integer, anoLectivo As Integer) As Boolean
        ' Reads the student key of the first support sheet linking this professor to the year, and
        ' converts it to Boolean.
        Return DB.Select(FichaApoio.Columns.Fk_Aluno).From(FichaApoio.Schema).Where(FichaApoio.Columns.Fk_ProfessorApoio).IsEqualTo(pkProfessor).And(FichaApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
               .ExecuteScalar(Of Boolean)
    End Function

    ''' <summary>
    ''' Marked obsolete with error set, so any call to it fails to compile. The messages name the
    ''' functions to use instead.
    ''' </summary>
    <Obsolete("Usar VerificaJaExisteSumarioApoio ou DaAlunosGrupoApoioSumariadosAMesmaHora", True)>
    Public Function VerificaSePodeGravarSumariosApoioIndividuais(data As Date, horainicio As String, grupo As String, pkProfessor As Integer, pkDisciplina As Integer) As Boolean

        'O aluno tem de estar em apoio individual nesse grupo
        Dim alunosDentroDeApoio = DB.Select(FichaApoio.Columns.Fk_Aluno).From(FichaApoio.Schema) _
                    .Where(FichaApoio.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                    .And(FichaApoio.Columns.Fk_ProfessorApoio).IsEqualTo(pkProfessor) _
                    .And(FichaApoio.Columns.Grupo).IsEqualTo(grupo).ExecuteDataSet.Tables(0)

        ' Students who have a support sheet for this subject, professor and group.
        Dim lstAlunosDentroDeApoio = DataTables.Distinct(alunosDentroDeApoio, FichaApoio.Columns.Fk_Aluno)

        Dim userService = New UtilService

        'Verifica se o aluno já foi sumariado nesse grupo

        Dim alunosJaSumariados = DataTables.Distinct(
            Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
              "SELECT AP." & FichaApoio.Columns.Fk_Aluno & " FROM " & Tables.SumarioApoioIndividual & " SA INNER JOIN " & Tables.FichaApoio & " AP ON SA." & SumarioApoioIndividual.Columns.Fk_Disciplina & " = AP." & FichaApoio.Columns.Fk_Disciplina & " AND SA." & SumarioApoioIndividual.Columns.Fk_Professor & " = AP." & FichaApoio.Columns.Fk_ProfessorApoio & " AND SA." & SumarioApoioIndividual.Columns.Grupo & " = AP." & FichaApoio.Columns.Grupo & " WHERE " & userService.SQLDateEqual(SumarioApoioIndividual.Columns.DataSumario, "@data") & " AND " & SumarioApoioIndividual.Columns.HoraInicio & " = @horainicio AND SA." & SumarioApoioIndividual.Columns.Grupo & " = @grupo AND SA." & SumarioApoioIndividual.Columns.Fk_Professor & " = @pkProfessor AND SA." & SumarioApoioIndividual.Columns.Fk_Disciplina & " = @pkDisciplina",
              Parameter("data", data.Date),
              Parameter("horainicio", horainicio),
              Parameter("grupo", grupo),
              Parameter("pkProfessor", pkProfessor),
              Parameter("pkDisciplina", pkDisciplina)
             ) _
        , FichaApoio.Columns.Fk_Aluno)

        ' Saving is allowed only when none of the group's students already has a summary on that
        ' day at that start time.
        Dim alunosPosAVerificar = lstAlunosDentroDeApoio.Intersect(alunosJaSumariados)

        Return alunosPosAVerificar.Count = 0

    End Function

    ''' <summary>
    ''' Verifica matriculas que não estejam com grupo dentro de periodo de apoio
    ''' </summary>
    Public Function VerificaApoioDentroData(data As Date, grupos As IEnumerable(Of String), pkProfessor As Integer, pkDisciplina As Integer) As Boolean
        ' Returns False for a default date, an empty group list, or a professor or subject of 0.
        If data = Nothing OrElse Not grupos.HasItems() OrElse pkProfessor = Nothing OrElse pkDisciplina = Nothing Then Return False

        ' A sheet counts when it started on or before the date and either has no end or ends on or
        ' after it. A support from 1 to 31 March matches 15 March, but not 1 April.
        Dim dtApoio = DB.Select(FichaApoio.Columns.Fk_Aluno).From(FichaApoio.Schema) _
                    .Where(FichaApoio.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                    .And(FichaApoio.Columns.Fk_ProfessorApoio).IsEqualTo(pkProfessor) _
                    .And(FichaApoio.Columns.Grupo).In(grupos) _
                    .And(FichaApoio.Columns.IniciadoEm).IsLessThanOrEqualTo(data) _
                    .AndExpression(FichaApoio.Columns.TerminadoEm).IsNull.Or(FichaApoio.Columns.TerminadoEm).IsGreaterThanOrEqualTo(data).CloseExpression _
                    .ExecuteDataSet.Tables(0)
        ' True when at least one sheet of the given groups is active on the date.
        Return dtApoio.Rows.Count > 0
    End Function

#End Region

End Class
End Namespace
