Namespace SubDisciplinaModulos
    ''' <summary>
    ''' A subject and the text that lists its modules.
    ''' </summary>
    Public Class Formula
        Public Property Disciplina As String
        Public Property Modulos As String
    End Class
End Namespace
