Namespace EnsinoBasico
    ''' <summary>
    ''' How many non-teaching summaries a teacher (by id and tax number) wrote in a period.
    ''' </summary>
    Public Class ContagemSumariosNaoLectivos
        Public Property IdProfessor As Integer
        Public Property NIF As String
        Public Property Quantidade As Integer
    End Class
End Namespace
