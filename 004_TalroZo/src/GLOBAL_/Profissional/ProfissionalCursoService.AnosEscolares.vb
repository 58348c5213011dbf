Imports MilaLia.Core.Extensions.Data
Imports BriteRix

Namespace GLOBAL_.Profissional

    Partial Public Class ProfissionalCursoService

        ''' <summary>
        ''' The school years of the course that the class's cohort (its course offer number) runs
        ''' through: one entry per class of the course with that number, its year (Turma.Fk_Ano) as
        ''' PK and named as UtilService.GetDescricaoAnoCurricular names it, with the class in IdTurma;
        ''' a class with no offer number gives only its own entry. Ordered by year.
        ''' </summary>
        Public Shared Function GetNomesAnosEscolaresByCursoTurma(idCurso As Integer, idTurma As Integer, anoCurricular123 As Boolean) As List(Of TalroZo.DALDTOs.DTONomeAnoEscolar)
            Dim turma As New DAL.Turma(idTurma)
            Dim q = DAL.DB.Select("DISTINCT " & DAL.Turma.Pk_TurmaColumn.QualifiedName & " AS IdTurma", DAL.Turma.Fk_AnoColumn.QualifiedName & " AS IdAno") _
                        .From(DAL.Turma.Schema) _
                        .InnerJoin(DAL.OfertaCurricular.Fk_TurmaColumn, DAL.Turma.Pk_TurmaColumn) _
                        .InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn, DAL.OfertaCurricular.Fk_MatrizCurricularColumn) _
                        .Where(DAL.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso)
            If turma.NumeroOfertaCurso <> 0 Then
                q = q.And(DAL.Turma.Columns.NumeroOfertaCurso).IsEqualTo(turma.NumeroOfertaCurso)
            Else
                q = q.And(DAL.Turma.Columns.Pk_Turma).IsEqualTo(idTurma)
            End If

            Dim lista As New List(Of TalroZo.DALDTOs.DTONomeAnoEscolar)
            For Each r As DataRow In q.ExecuteDataSet.Tables(0).Rows
                Dim idAno = r.Try("IdAno", 0)
                Dim nome = DAL.UtilService.GetDescricaoAnoCurricular(idAno, anoCurricular123)
                lista.Add(New TalroZo.DALDTOs.DTONomeAnoEscolar(idAno, nome, idAno, 0, nome) With {.IdTurma = r.Try("IdTurma", 0)})
            Next
            Return lista.OrderBy(Function(x) x.OrdemNoNivel).ToList
        End Function

    End Class

End Namespace
