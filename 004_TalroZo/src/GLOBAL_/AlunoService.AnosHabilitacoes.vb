Imports InovarDal

Namespace GLOBAL_
    Partial Public Class AlunoService

        ''' <summary>
        ''' Sets each grade row's Fk_Ano through the student's enrolment lines: the line's subject
        ''' offer (OfertaTurno, OfertaCurricular) points at the curricular distribution whose Fk_Ano
        ''' is the year; a subject taken in several years keeps the earliest.
        ''' </summary>
        Private Shared Sub PreencheAnosDasNotas(idAluno As Integer, notas As List(Of DALDTOs.DTOHabilitacoesSecundarioNotasComCores))
            ' An empty list returns before the query, so no database call is made when there are
            ' no grades to fill.
            If notas.Count = 0 Then Return
            ' Every enrolment line of the student is read, from every enrolment and with no
            ' school-year filter. Each line is joined up to the subject of its curriculum matrix
            ' and the Fk_Ano of its curricular distribution.
            Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano) _
                .From(DALENSINOBASICO.LinhaMatricula.Schema) _
                .InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn) _
                .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(DALENSINOBASICO.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .ExecuteDataSet().Tables(0)

            ' Maps a subject id to the smallest Fk_Ano found for it. For example, rows (subject
            ' 12, year 11) and (subject 12, year 10) leave 12 → 10.
            Dim anos As New Dictionary(Of Integer, Integer)
            For Each r As DataRow In dt.Rows
                Dim idDisciplina = r.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, 0)
                Dim idAno = r.Try(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano, 0)
                ' A missing or null year reads as 0 through Try. It is skipped so that 0 cannot
                ' win as the smallest year.
                If idAno = 0 Then Continue For
                If Not anos.ContainsKey(idDisciplina) OrElse idAno < anos(idDisciplina) Then anos(idDisciplina) = idAno
            Next

            For Each n In notas
                ' A grade whose subject has no enrolment line gets 0, which overwrites any Fk_Ano
                ' it already held.
                n.Fk_Ano = If(anos.ContainsKey(n.FK_Disciplina), anos(n.FK_Disciplina), 0)
            Next
        End Sub

    End Class
End Namespace
