Namespace DALDTOs
    ''' <summary>A subject and group of a teacher's individual support lessons.</summary>
    Public Class DTODisciplinaGrupoApoio
        Public Property idDisciplina As Integer
        Public Property disciplina As String = ""
        Public Property grupo As String = ""
    End Class
End Namespace
