Namespace EnsinoBasico.ParametroAvaliacao
    Partial Public Class DTOParametroAvaliacaoNota
        ''' <summary>The key of the grade given (the grades table keeps the grade as text, so its own row's key); 0 when not graded.</summary>
        Public Property FK_Nota As Integer
    End Class
End Namespace
