Namespace DALDTOs
    ''' <summary>
    ''' A subject a school gives exams in (DWH.ExamesService.GetDisciplinasEscola): its name and id, as the query names them.
    ''' </summary>
    Public Class DTODisciplinaEscola
        Public Property Disciplina As String
        Public Property ID_Disciplina As Integer
    End Class
End Namespace
