Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico

    Partial Public Class UtilService

        ''' <summary>
        ''' The year's regular enrolments that are current (no transfer out recorded in M_MatriculaTransferida), each with
        ''' its class, course and guardian; fkEscola and fkCurso filter when given.
        ''' </summary>
        Friend Shared Function DaListaAlunosMatriculadosECurso(anoLectivo As Integer, AnoCurricular123 As Boolean, fkEscola As Integer?, fkCurso As Integer?) As List(Of UtilzadoresService.MatriculaTurmaCursoEE)
            ' Passing transferidas False keeps only enrolments with no row in
            ' M_MatriculaTransferida.
            Return DaListaMatriculasTurmaCursoEE(anoLectivo, AnoCurricular123, fkEscola, fkCurso, transferidas:=False)
        End Function

        ''' <summary>
        ''' The year's regular enrolments that are history (the student was transferred out: M_MatriculaTransferida),
        ''' each with its class, course and guardian; fkEscola and fkCurso filter when given.
        ''' </summary>
        Friend Shared Function DaListaAlunosMatriculadosHistoricoECurso(anoLectivo As Integer, AnoCurricular123 As Boolean, fkEscola As Integer?, fkCurso As Integer?) As List(Of UtilzadoresService.MatriculaTurmaCursoEE)
            ' Passing transferidas True keeps only enrolments that do have a
            ' M_MatriculaTransferida row, so with the same arguments this list and the current
            ' list never share an enrolment.
            Return DaListaMatriculasTurmaCursoEE(anoLectivo, AnoCurricular123, fkEscola, fkCurso, transferidas:=True)
        End Function

        ' The course of a class is that of its curricular offers' matrix, as CurriculosService.DaCursoDaTurma reads it.
        Private Shared Function DaListaMatriculasTurmaCursoEE(anoLectivo As Integer, AnoCurricular123 As Boolean, fkEscola As Integer?, fkCurso As Integer?, transferidas As Boolean) As List(Of UtilzadoresService.MatriculaTurmaCursoEE)
            ' The guardian table is in another database, so its name is read here and used to
            ' qualify the LEFT JOIN below.
            Dim Alunobd As String = MilaLia.Core.SQL.GetBdName(MilaLia.Core.Shared.BdItem.I_IdentAluno)
            ' Fk_Curso is computed by a subquery, so the filter on it sits in an outer query over
            ' the derived table x. TOP 1 has no ORDER BY, so a class whose offers span several
            ' courses gets any one of them. The LEFT JOIN keeps enrolments with no guardian.
            Dim sql As String =
                "SELECT * FROM (SELECT m.Pk_Matricula, m.Fk_Aluno, m.DataMatricula, t.Pk_Turma, t.Designacao, t.Fk_Ano, t.Fk_Escola, " &
                "(SELECT TOP 1 mc.Fk_Curso FROM M_OfertaCurricular oc JOIN M_MatrizCurricular mc ON oc.Fk_MatrizCurricular = mc.Pk_MatrizCurricular " &
                "WHERE oc.Fk_Turma = t.Pk_Turma) AS Fk_Curso, " &
                "d.Pk_EncarregadoEducacao, d.Email, d.EmailInstitucional, d.Nif, d.DocIdent, d.Tipo " &
                "FROM M_Matricula m JOIN M_Turma t ON t.Pk_Turma = m.Fk_Turma " &
                String.Format("LEFT JOIN {0}.dbo.D_EncarregadoEducacao d ON d.Pk_EncarregadoEducacao = m.Fk_EncarregadoEducacao ", Alunobd) &
                "WHERE t.AnoLectivo = @anoLectivo AND (@escola = 0 OR t.Fk_Escola = @escola) AND " &
                If(transferidas, "", "NOT ") & "EXISTS (SELECT 1 FROM M_MatriculaTransferida mt WHERE mt.Fk_Matricula = m.Pk_Matricula)) x " &
                "WHERE (@curso = 0 OR x.Fk_Curso = @curso)"
            ' GetValueOrDefault turns Nothing into 0, and the SQL treats 0 as no filter. For
            ' example, fkEscola Nothing sends @escola = 0, so every school of the year is
            ' returned; an explicit 0 behaves the same way.
            Dim dt = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.Bd.Galmelio, sql,
                                        MilaLia.Core.SQL.Parameter("anoLectivo", anoLectivo),
                                        {MilaLia.Core.SQL.Parameter("escola", fkEscola.GetValueOrDefault()),
                                         MilaLia.Core.SQL.Parameter("curso", fkCurso.GetValueOrDefault())})
            Dim result As New List(Of UtilzadoresService.MatriculaTurmaCursoEE)
            ' Each result row gives one item, in the order the query returns them.
            For Each r As DataRow In dt.Rows
                Dim fkAno As Integer = r.Try("Fk_Ano", 0)
                ' If this text is empty, NomeTurmaExtenso is just the class Designacao. Otherwise
                ' the two are joined with " - ", so ano "X" and designacao "Y" give "X - Y".
                Dim ano As String = GetDescricaoAnoCurricular(fkAno, AnoCurricular123)
                Dim designacao As String = r.Try("Designacao", "")
                ' Guardian columns are null when the LEFT JOIN found no guardian, so Try falls
                ' back to 0, "" or Date.MinValue. Modalidade is Regular for every item.
                result.Add(New UtilzadoresService.MatriculaTurmaCursoEE With {
                    .FK_Matricula = r.Try("Pk_Matricula", 0),
                    .FK_Aluno = r.Try("Fk_Aluno", 0),
                    .FK_Curso = r.Try("Fk_Curso", 0),
                    .FK_Ano = fkAno,
                    .FK_Turma = r.Try("Pk_Turma", 0),
                    .NomeTurmaExtenso = If(ano = "", designacao, ano & " - " & designacao),
                    .FK_Escola = r.Try("Fk_Escola", 0),
                    .DataMatricula = r.Try("DataMatricula", Date.MinValue),
                    .FK_EncarregadoEducacao = r.Try("Pk_EncarregadoEducacao", 0),
                    .EmailEE = r.Try("Email", ""),
                    .EmailInstEE = r.Try("EmailInstitucional", ""),
                    .NIFEE = r.Try("Nif", 0),
                    .OutroDocIdentEE = r.Try("DocIdent", ""),
                    .ParentescoMisiEE = r.Try("Tipo", 0),
                    .Modalidade = ModalidadeDeEnsino.Regular})
            Next
            Return result
        End Function

    End Class

End Namespace
