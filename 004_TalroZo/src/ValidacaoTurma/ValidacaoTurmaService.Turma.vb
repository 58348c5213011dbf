Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions.Data

Namespace ValidacaoTurma
    Partial Public Class ValidacaoTurmaService

        ''' <summary>
        ''' Every check of a secondary class: its enrolled students (situations Matriculado and Permanencias) and
        ''' their active qualifications are read once, then each check runs over them. The anomalies found, by kind;
        ''' a kind with none is left out.
        ''' </summary>
        Public Function ValidacoesTurma(idTurma As Integer) As Dictionary(Of Anomalias, List(Of RegistoDeValidacao))
            ' The class is loaded once here and its school year, designation and year are passed
            ' to the checks below.
            Dim turma As New DALENSINOBASICO.Turma(idTurma)
            ' Students reach the class through curricular offer, shift offer, enrolment line and
            ' enrolment. Only lines in situation Matriculado or Permanencias count, and DISTINCT
            ' gives each student one row however many lines they have.
            Dim tbl = DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno).From(OfertaCurricular.Schema) _
                      .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                      .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                      .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                      .Where(OfertaCurricular.Fk_TurmaColumn.QualifiedName).IsEqualTo(idTurma) _
                      .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).In({SituacaoMatricula.Matriculado, SituacaoMatricula.Permanencias}) _
                      .ExecuteDataSet().Tables(0)
            ' The student ids as integers; these ids scope every later load.
            Dim idsAlunos = tbl.Distinct(Of Integer)(Matricula.Columns.Fk_Aluno)
            Dim res As New Dictionary(Of Anomalias, List(Of RegistoDeValidacao))
            ' With no enrolled students no check runs, and listaHabilitacoes and
            ' listaHabilitacoesDisc keep whatever an earlier call left in them.
            If idsAlunos.Count = 0 Then Return res

            Dim identificacoes = New IdentAlunoCollection().Where(IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, idsAlunos).Load.GetList
            ' listaHabilitacoes and listaHabilitacoesDisc are fields the checks read, for example
            ' VerificaAlunosComNotaFinalEFaltaDeNotas, so both must be set before the checks run.
            ' Inactive qualifications are dropped here, so no check sees them.
            listaHabilitacoes = New HabilitacoesSecundarioCollection().Where(HabilitacoesSecundario.Columns.Fk_Aluno, SubSonic.Comparison.In, idsAlunos).Load.GetList _
                                .Where(Function(h) h.Activo).ToList
            Dim idsHabilitacoes = listaHabilitacoes.Select(Function(h) h.Pk_HabilitacoesSecundario).ToList
            ' When no active qualification exists, an empty list is used and the grade query is
            ' not run.
            listaHabilitacoesDisc = If(idsHabilitacoes.Count = 0, New List(Of HabilitacoesSecundarioNota),
                                       New HabilitacoesSecundarioNotaCollection().Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, SubSonic.Comparison.In, idsHabilitacoes).Load.GetList)

            Dim encontrados As New List(Of RegistoDeValidacao)
            ' Validacao gets only the class id and school year, not the loaded students.
            encontrados.AddRange(Validacao(idTurma, turma.AnoLectivo))
            encontrados.AddRange(GetTransicoes(turma, identificacoes))
            encontrados.AddRange(AlunosComAvaliacoesExamesEmPontosNasMatriculas(turma, identificacoes))
            encontrados.AddRange(VerificaSeFaltaDisciplinasNaHabilitacao(turma, identificacoes))
            encontrados.AddRange(VerificaDisciplinasRepetidasMatricula(turma, identificacoes))
            encontrados.AddRange(VerificaSituacoesMatriculaCorrectasEmRelacaoHabilitacoes(turma, identificacoes))
            encontrados.AddRange(VerificaSeDisciplinaLEDaMatriculaEstaNasHabilitacoes(turma, identificacoes))
            encontrados.AddRange(VerificaAlunosComTransicoesErradas(turma, identificacoes))
            encontrados.AddRange(VerificaAlunosComNotaFinalEFaltaDeNotas(turma, identificacoes))
            ' The checks' records are merged into one dictionary, so a kind with no record has no
            ' key.
            Return AgrupaPorAnomalia(encontrados)
        End Function

        ''' <summary>
        ''' The records by kind of anomaly, in the order the kinds first appear.
        ''' </summary>
        Public Shared Function AgrupaPorAnomalia(registos As IEnumerable(Of RegistoDeValidacao)) As Dictionary(Of Anomalias, List(Of RegistoDeValidacao))
            Dim res As New Dictionary(Of Anomalias, List(Of RegistoDeValidacao))
            For Each r In registos
                ' A kind's list is created with its first record, so no key ever holds an empty
                ' list.
                If Not res.ContainsKey(r.Anomalia) Then res(r.Anomalia) = New List(Of RegistoDeValidacao)
                res(r.Anomalia).Add(r)
            Next
            Return res
        End Function

    End Class
End Namespace
