Namespace EnsinoBasico.ParametroAvaliacao
    ''' <summary>A global assessment parameter with the enrolment's grade in it for a term (ParametroAvaliacaoNota), if any.</summary>
    Partial Public Class DTOParametroAvaliacaoNota
        Public Property PK_ParametroAvaliacaoNota As Integer
        Public Property FK_ParametroAvaliacao As Integer
        Public Property Parametro As String
        Public Property Nota As String
        Public Property NotaDescricao As String
        Public Property NotaPositiva As Boolean
    End Class
End Namespace
