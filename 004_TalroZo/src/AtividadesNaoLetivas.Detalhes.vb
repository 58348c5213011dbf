Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Partial Public Class AtividadesNaoLetivas

    ''' <summary>
    ''' The student's absences (with their type's name and letter) and presences ("Presença", type 0)
    ''' recorded in the summaries of one teacher's activity, by date and hour.
    ''' </summary>
    Public Function GetDetalhesFaltasPresencasAlunoActividade(idAluno As Integer, idAtividadeProf As Integer) As List(Of DALDTOs.DTOFaltasAluno)
        ' Absences and presences are gathered into this one list and sorted together at the end.
        Dim res As New List(Of DALDTOs.DTOFaltasAluno)

        ' The query keeps absences of the student in summaries of the teacher's activity
        ' idAtividadeProf; the summary table is joined only to filter on that activity. Using
        ' disposes each table once its rows are copied.
        Using dt As DataTable = DB.Select(SumariosActividadesNaoLectivasFalta.Columns.Pk_SumariosActividadesNaoLectivasFaltas & " PK",
                                          SumariosActividadesNaoLectivasFalta.Columns.Fk_TipoFalta & " IdTipo",
                                          SumariosActividadesNaoLectivasFalta.DataColumn.QualifiedName & " Data",
                                          SumariosActividadesNaoLectivasFalta.HoraInicioColumn.QualifiedName & " HoraInicio",
                                          SumariosActividadesNaoLectivasFalta.HoraTermoColumn.QualifiedName & " HoraTermo").
                From(SumariosActividadesNaoLectivasFalta.Schema).
                InnerJoin(SumariosActividadesNaoLectiva.Pk_SumarioActividadeNaoLectivaColumn, SumariosActividadesNaoLectivasFalta.Fk_SumarioActividadeNaoLectivaColumn).
                Where(SumariosActividadesNaoLectivasFalta.Fk_AlunoColumn).IsEqualTo(idAluno).
                And(SumariosActividadesNaoLectiva.Fk_ProfessorActividadeNaoLectiva_NewColumn).IsEqualTo(idAtividadeProf).
                ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                ' A type missing from TiposFalta leaves nomes as Nothing, and the entry then gets
                ' an empty name and letter.
                Dim tipo As Integer = r.Try("IdTipo", 0)
                Dim nomes As Tuple(Of String, String) = Nothing
                TiposFalta.TryGetValue(tipo, nomes)
                ' The second argument is 0, and the type's name (Item2) is passed before its
                ' letter (Item1). A missing Data becomes Date.MinValue, which the final sort puts
                ' first.
                res.Add(New DALDTOs.DTOFaltasAluno(r.Try("PK", 0), 0, tipo, r.Try(Of Date)("Data", Date.MinValue), If(nomes Is Nothing, "", nomes.Item2), If(nomes Is Nothing, "", nomes.Item1),
                                                   r.Try("HoraInicio", ""), r.Try("HoraTermo", ""), 0, 0))
            Next
        End Using

        ' Presences use the same student and activity filter but have no type column.
        Using dt As DataTable = DB.Select(SumariosActividadesNaoLectivasPresenca.Columns.Pk_SumariosActividadesNaoLectivasPresencas & " PK",
                                          SumariosActividadesNaoLectivasPresenca.DataColumn.QualifiedName & " Data",
                                          SumariosActividadesNaoLectivasPresenca.HoraInicioColumn.QualifiedName & " HoraInicio",
                                          SumariosActividadesNaoLectivasPresenca.HoraTermoColumn.QualifiedName & " HoraTermo").
                From(SumariosActividadesNaoLectivasPresenca.Schema).
                InnerJoin(SumariosActividadesNaoLectiva.Pk_SumarioActividadeNaoLectivaColumn, SumariosActividadesNaoLectivasPresenca.Fk_SumarioActividadeNaoLectivaColumn).
                Where(SumariosActividadesNaoLectivasPresenca.Fk_AlunoColumn).IsEqualTo(idAluno).
                And(SumariosActividadesNaoLectiva.Fk_ProfessorActividadeNaoLectiva_NewColumn).IsEqualTo(idAtividadeProf).
                ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                ' Each presence gets type 0, the text "Presença" where absences have their type's
                ' name, and an empty letter.
                res.Add(New DALDTOs.DTOFaltasAluno(r.Try("PK", 0), 0, 0, r.Try(Of Date)("Data", Date.MinValue), "Presença", "",
                                                   r.Try("HoraInicio", ""), r.Try("HoraTermo", ""), 0, 0))
            Next
        End Using

        ' The list is sorted by date, then by start hour, so presences and absences of the same
        ' day interleave by time.
        Return res.OrderBy(Function(x) x.DataFalta).ThenBy(Function(x) x.HoraInicio).ToList()
    End Function

End Class
