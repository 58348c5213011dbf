Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class CurriculosService

        ''' <summary>
        ''' The foreign languages I and II of the course's plan, as (subject key, subject name): LE I is the subject
        ''' of option group 21, 22 or 25, LE II of 23, 24 or 26 (the groups MatriculaService.GetLinguasEstrangeiras
        ''' reads them by). Both or none: a plan that lacks one of them gives an empty list.
        ''' </summary>
        Public Function Get_LEIeLEII(pkCurso As Integer) As List(Of KeyValuePair(Of Integer, String))
            Dim res As New List(Of KeyValuePair(Of Integer, String))
            Using dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn.QualifiedName & " Pk_Disciplina",
                                                 DALENSINOBASICO.Disciplina.NomeExtensoColumn.QualifiedName & " NomeExtenso",
                                                 DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Grupo") _
                    .From(DALENSINOBASICO.MatrizCurricular.Schema) _
                    .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                    .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso) _
                    .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsBetweenAnd(21, 26) _
                    .OrderAsc(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName) _
                    .ExecuteDataSet().Tables(0)
                Dim rows = dt.Rows.Cast(Of DataRow)()
                Dim lei = rows.FirstOrDefault(Function(r) {21, 22, 25}.Contains(r.Try("Grupo", 0)))
                Dim leii = rows.FirstOrDefault(Function(r) {23, 24, 26}.Contains(r.Try("Grupo", 0)))
                If lei Is Nothing OrElse leii Is Nothing Then Return res
                res.Add(New KeyValuePair(Of Integer, String)(lei.Try("Pk_Disciplina", 0), lei.Try("NomeExtenso", "")))
                res.Add(New KeyValuePair(Of Integer, String)(leii.Try("Pk_Disciplina", 0), leii.Try("NomeExtenso", "")))
            End Using
            Return res
        End Function

    End Class
End Namespace
