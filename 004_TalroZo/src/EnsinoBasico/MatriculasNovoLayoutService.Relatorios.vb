Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace EnsinoBasico

Partial Public Class MatriculasNovoLayoutService

    ''' <summary>
    ''' The student's grade of the subject (option group) in the period, as
    ''' DaNotasAlineasSinteseDoAlunoEDisciplinas reads it: the grade's alinea, value, description
    ''' and its grade line (LinhaMatriculaNota, which the domain lookups take); 0 and "" when none.
    ''' </summary>
    Public Function DaNotaAlineaDoAlunoEDisciplina(pkMatricula As Integer, pkDisciplina As Integer, periodo As Integer, pkGrupoOpcaoDisciplinar As Integer) As Tuple(Of Integer, String, String, Integer)
        ' The single (subject, option group) pair is wrapped as a one-element array, and only the
        ' first result is kept by TuploNota.
        Return TuploNota(DaNotasAlineasSinteseDoAlunoEDisciplinas(pkMatricula, {Tuple.Create(pkDisciplina, pkGrupoOpcaoDisciplinar)}, periodo, False))
    End Function

    ''' <summary>The same for the interim grade of the period (the enrolment's class).</summary>
    Public Function DaNotaAlineaDoAlunoEDisciplinaIntercalar(pkMatricula As Integer, pkDisciplina As Integer, periodo As Integer, pkGrupoOpcaoDisciplinar As Integer) As Tuple(Of Integer, String, String, Integer)
        ' The interim lookup is keyed by class as well, so the class is read from the enrolment
        ' record.
        Dim pkTurma = New Matricula(pkMatricula).Fk_Turma
        Return TuploNota(DaNotasAlineasSinteseDoAlunoEDisciplinasIntercalar(pkTurma, pkMatricula, {Tuple.Create(pkDisciplina, pkGrupoOpcaoDisciplinar)}, periodo, False))
    End Function

    ''' <summary>
    ''' Null and empty lists both give (0, "", "", 0), and null value or description texts become
    ''' "". When the lookup returns more than one item, only the first is used.
    ''' </summary>
    Private Shared Function TuploNota(notas As List(Of DTONotaAlineaSinteseAlunoDisciplina)) As Tuple(Of Integer, String, String, Integer)
        Dim n = If(notas, New List(Of DTONotaAlineaSinteseAlunoDisciplina)).FirstOrDefault()
        If n Is Nothing Then Return Tuple.Create(0, "", "", 0)
        Return Tuple.Create(n.FK_Alinea, If(n.Valor, ""), If(n.Descricao, ""), n.PK_LinhaMatriculaNota)
    End Function

    ''' <summary>
    ''' The enrolment's subjects with their grades of the three periods (LinhaMatriculaNota), their
    ''' lessons and absences in each period of the dates given (start/end pairs of periods 1 to 3,
    ''' as PDAsService counts them) and the school year's exams of the subject (RegistoExame);
    ''' with comAdicoesCurriculares, the subjects added to the student's curriculum follow, with
    ''' what their record holds.
    ''' </summary>
    Public Function DaDadosDisciplinasMatriculaAluno(pkMatricula As Integer, anoLectivo As Integer, datasPeriodos As List(Of Date), comAdicoesCurriculares As Boolean) As List(Of DTOMatriculaAluno)
        ' An enrolment that does not exist returns an empty list before any other query runs.
        Dim res As New List(Of DTOMatriculaAluno)
        Dim matricula As New Matricula(pkMatricula)
        If matricula.IsNew Then Return res

        ' One row per enrolment line, with its subject and option group reached through shift
        ' offer, curricular offer and matrix. Rows are sorted by matrix order, so subjects follow
        ' the curriculum. The inner joins drop lines whose chain is incomplete.
        Dim linhas = DB.Select(LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " Pk_LinhaMatricula", LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " Fk_SituacaoMatricula",
                               LinhaMatricula.DataSituacaoColumn.QualifiedName & " DataSituacao", LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " Fk_OfertaTurno",
                               MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina", MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar").
            From(LinhaMatricula.Schema).
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
            Where(LinhaMatricula.Fk_MatriculaColumn).IsEqualTo(pkMatricula).
            OrderAsc(MatrizCurricular.OrdemColumn.QualifiedName).
            ExecuteDataSet().Tables(0)
        ' All grade rows are loaded in one IN query rather than one per line. The query is skipped
        ' when there are no lines, so the IN list is never empty.
        Dim idsLinhas = linhas.Distinct(Of Integer)("Pk_LinhaMatricula").ToList()
        Dim notas As New Dictionary(Of Integer, LinhaMatriculaNota)
        If idsLinhas.Count > 0 Then
            For Each n As LinhaMatriculaNota In New LinhaMatriculaNotaCollection().Where(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, SubSonic.Comparison.In, idsLinhas).Load()
                ' If an enrolment line has more than one grade row, the first one loaded is kept.
                If Not notas.ContainsKey(n.Fk_LinhaMatricula) Then notas(n.Fk_LinhaMatricula) = n
            Next
        End If
        ' Exams are loaded once, by student and school year rather than by enrolment. Each subject
        ' later takes the first exam that matches it.
        Dim exames = New RegistoExameCollection().Where(RegistoExame.Columns.Fk_Aluno, matricula.Fk_Aluno).Where(RegistoExame.Columns.AnoLectivo, anoLectivo).Load().ToList()

        ' Lessons and absences of each period of the dates given, per shift offer and subject.
        Dim pdas As New Dictionary(Of Integer, List(Of DTOPDAFaltasAluno))
        Dim servicoPDAs As New PDAsService
        For p As Integer = 1 To 3
            ' The dates are read as start/end pairs, so period p uses indices 2p-2 and 2p-1. For
            ' example, four dates load periods 1 and 2 (indices 0–1 and 2–3); period 3 would need
            ' six dates, so the loop stops. A null list loads no period.
            If datasPeriodos Is Nothing OrElse datasPeriodos.Count < p * 2 Then Exit For
            pdas(p) = servicoPDAs.DaPDAsMatriculaEntreDatas(matricula.Fk_Turma, pkMatricula, p, datasPeriodos(p * 2 - 2), datasPeriodos(p * 2 - 1))
        Next
        ' The lookup returns a new empty DTO when a period was not loaded or has no entry for the
        ' shift offer and subject. This keeps p1, p2 and p3 non-null.
        Dim pda = Function(p As Integer, idOferta As Integer, idDisciplina As Integer) As DTOPDAFaltasAluno
                      If Not pdas.ContainsKey(p) Then Return New DTOPDAFaltasAluno()
                      Return If(pdas(p).FirstOrDefault(Function(x) x.PK_OfertaTurno = idOferta AndAlso x.PK_Disciplina = idDisciplina), New DTOPDAFaltasAluno())
                  End Function

        For Each r As DataRow In linhas.Rows
            Dim idDisciplina = r.Try("Fk_Disciplina", 0)
            ' Null keys become 0, so a line with no grade row leaves nota as Nothing.
            Dim idOferta = r.Try("Fk_OfertaTurno", 0)
            Dim nota As LinhaMatriculaNota = Nothing
            notas.TryGetValue(r.Try("Pk_LinhaMatricula", 0), nota)
            Dim exame = exames.FirstOrDefault(Function(x) x.Fk_Disciplina = idDisciplina)
            Dim p1 = pda(1, idOferta, idDisciplina), p2 = pda(2, idOferta, idDisciplina), p3 = pda(3, idOferta, idDisciplina)

            ' A null situation date becomes "". Without an exam, Aluno_Externo is False and both
            ' exam grades are "". A phase with no value also gives "".
            Dim dto As New DTOMatriculaAluno With {
                .FK_Matricula = pkMatricula, .FK_Aluno = matricula.Fk_Aluno, .FK_Disciplina = idDisciplina,
                .FK_GrupoOpcaoDisciplinar = r.Try("Fk_GrupoOpcaoDisciplinar", 0), .FK_Situacao = r.Try("Fk_SituacaoMatricula", 0),
                .DataSituacao = If(r.IsNull("DataSituacao"), "", CDate(r("DataSituacao")).ToShortDateString()),
                .Aluno_Externo = exame IsNot Nothing AndAlso exame.AlunoExterno,
                .NotaExame = If(exame IsNot Nothing AndAlso exame.NotaExame1FaseHasValue, CStr(exame.NotaExame1Fase), ""),
                .NotaExame2Fase = If(exame IsNot Nothing AndAlso exame.NotaExame2FaseHasValue, CStr(exame.NotaExame2Fase), ""),
                .FaltasJust1Periodo = p1.FaltasJustificadas, .FaltasInj1Periodo = p1.FaltasInjustificadasEDisciplinares, .AulasAssistidas1P = p1.AulasAssistidas, .AulasDadas1P = p1.AulasDadas, .AulasPrevistas1P = p1.AulasPrevistas,
                .FaltasJust2Periodo = p2.FaltasJustificadas, .FaltasInj2Periodo = p2.FaltasInjustificadasEDisciplinares, .AulasAssistidas2P = p2.AulasAssistidas, .AulasDadas2P = p2.AulasDadas, .AulasPrevistas2P = p2.AulasPrevistas,
                .FaltasJust3Periodo = p3.FaltasJustificadas, .FaltasInj3Periodo = p3.FaltasInjustificadasEDisciplinares, .AulasAssistidas3P = p3.AulasAssistidas, .AulasDadas3P = p3.AulasDadas, .AulasPrevistas3P = p3.AulasPrevistas}
            ' The grade fields are set only when a grade row exists; otherwise they keep the DTO's
            ' defaults.
            If nota IsNot Nothing Then
                dto.Nota1P_Abreviatura = nota.Nota1P : dto.Nota1P_Descricao = nota.Nota1PDescricao : dto.NotaPositiva1P = nota.Nota1PPositiva : dto.FK_Alinea1P = nota.Fk_Alinea1Periodo
                dto.Nota2P_Abreviatura = nota.Nota2P : dto.Nota2P_Descricao = nota.Nota2PDescricao : dto.NotaPositiva2P = nota.Nota2PPositiva : dto.FK_Alinea2P = nota.Fk_Alinea2Periodo
                dto.Nota3P_Abreviatura = nota.Nota3P : dto.Nota3P_Descricao = nota.Nota3PDescricao : dto.NotaPositiva3P = nota.Nota3PPositiva : dto.FK_Alinea3P = nota.Fk_Alinea3Periodo
            End If
            res.Add(dto)
        Next

        ' Curriculum additions are appended after the regular subjects, sorted by Ordem in memory.
        ' Their grades and lesson counts come from the addition record itself, not from
        ' LinhaMatriculaNota or the PDA lookup, so their absences and option group are not set.
        If comAdicoesCurriculares Then
            For Each a As AdicaoCurriculoAluno In New AdicaoCurriculoAlunoCollection().Where(AdicaoCurriculoAluno.Columns.Fk_Matricula, pkMatricula).Load().OrderBy(Function(x) x.Ordem)
                Dim idDisciplina = a.Fk_Disciplina
                Dim exame = exames.FirstOrDefault(Function(x) x.Fk_Disciplina = idDisciplina)
                res.Add(New DTOMatriculaAluno With {
                    .PK_AdicaoCurriculoAluno = a.Pk_AdicaoCurriculoAluno, .FK_Matricula = pkMatricula, .FK_Aluno = matricula.Fk_Aluno,
                    .FK_Disciplina = idDisciplina, .FK_Situacao = a.Fk_SituacaoMatricula, .FK_TipoAvaliacao = a.Fk_TipoAvaliacao,
                    .DataSituacao = If(a.DataSituacaoHasValue, a.DataSituacao.ToShortDateString(), ""),
                    .Aluno_Externo = exame IsNot Nothing AndAlso exame.AlunoExterno,
                    .NotaExame = If(exame IsNot Nothing AndAlso exame.NotaExame1FaseHasValue, CStr(exame.NotaExame1Fase), ""),
                    .NotaExame2Fase = If(exame IsNot Nothing AndAlso exame.NotaExame2FaseHasValue, CStr(exame.NotaExame2Fase), ""),
                    .Nota1P_Abreviatura = a.Nota1P, .Nota1P_Descricao = a.Nota1PDescricao, .NotaPositiva1P = a.Nota1PPositiva, .FK_Alinea1P = a.Fk_Alinea1Periodo,
                    .Nota2P_Abreviatura = a.Nota2P, .Nota2P_Descricao = a.Nota2PDescricao, .NotaPositiva2P = a.Nota2PPositiva, .FK_Alinea2P = a.Fk_Alinea2Periodo,
                    .Nota3P_Abreviatura = a.Nota3P, .Nota3P_Descricao = a.Nota3PDescricao, .NotaPositiva3P = a.Nota3PPositiva, .FK_Alinea3P = a.Fk_Alinea3Periodo,
                    .AulasPrevistas1P = a.AulasPrevistas1P, .AulasDadas1P = a.AulasDadas1P, .AulasAssistidas1P = a.AulasAssistidas1P,
                    .AulasPrevistas2P = a.AulasPrevistas2P, .AulasDadas2P = a.AulasDadas2P, .AulasAssistidas2P = a.AulasAssistidas2P,
                    .AulasPrevistas3P = a.AulasPrevistas3P, .AulasDadas3P = a.AulasDadas3P, .AulasAssistidas3P = a.AulasAssistidas3P})
            Next
        End If
        ' Regular subjects come first in matrix order, followed by any additions.
        Return res
    End Function

End Class

End Namespace
