Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class ProfessorService

        ''' <summary>
        ''' The application each of the teacher's non-teaching activities was launched from (ProfessorActividadesNaoLectiva.
        ''' AplicacaoOrigem), for the activities and classes given; keyed "activity_class" as HorariosService builds it.
        ''' </summary>
        Public Function Get_AppItem_ActividadesNaoLectivas(pkDocente As Integer, idsActividades As IEnumerable(Of Integer), idsTurmas As IEnumerable(Of Integer)) As Dictionary(Of String, Integer)
            ' Returns an empty dictionary when no activity ids are given, so the query below never
            ' runs with an empty IN list.
            Dim resultado As New Dictionary(Of String, Integer)
            If idsActividades Is Nothing OrElse Not idsActividades.Any() Then Return resultado
            Dim q = DB.Select(ProfessorActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva & " Fk_ActividadeNaoLectiva",
                              ProfessorActividadesNaoLectiva.Columns.Fk_Turma & " Fk_Turma",
                              ProfessorActividadesNaoLectiva.Columns.AplicacaoOrigem & " AplicacaoOrigem").
                    From(ProfessorActividadesNaoLectiva.Schema).
                    Where(ProfessorActividadesNaoLectiva.Columns.Fk_Professor).IsEqualTo(pkDocente).
                    And(ProfessorActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva).In(idsActividades.ToList())
            ' The class filter is optional: without class ids, rows of the given activities in
            ' every class of the teacher are returned.
            If idsTurmas IsNot Nothing AndAlso idsTurmas.Any() Then q = q.And(ProfessorActividadesNaoLectiva.Columns.Fk_Turma).In(idsTurmas.ToList())
            Using dt As DataTable = q.ExecuteDataSet().Tables(0)
                For Each r As DataRow In dt.Rows
                    ' The key is the activity id and class id joined by an underscore, e.g.
                    ' activity 12 in class 3 gives "12_3", with 0 as the fallback for either part.
                    Dim chave As String = DataRows.Try(r, "Fk_ActividadeNaoLectiva", 0) & "_" & DataRows.Try(r, "Fk_Turma", 0)
                    ' Assignment through the indexer rather than Add means a repeated key does not
                    ' throw: the row read last wins.
                    resultado(chave) = DataRows.Try(r, "AplicacaoOrigem", 0)
                Next
            End Using
            Return resultado
        End Function

    End Class
End Namespace
