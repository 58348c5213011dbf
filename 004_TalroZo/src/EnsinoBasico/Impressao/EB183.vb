Namespace EnsinoBasico.Impressao

    ''' <summary>The names the vocational class prints give their years.</summary>
    Public Class EB183

        ''' <summary>
        ''' A vocational year as its curricular-distribution year gives it ("1" to "3" or "10" to "12"), named as the
        ''' course's year (1º to 3º Ano) with anoCurricular123, else as the school year (10º to 12º Ano); any other
        ''' text is kept as it is.
        ''' </summary>
        Public Shared Function GetNomeAnoProfissional(ano As String, anoCurricular123 As Boolean) As String
            Dim n As Integer
            If Not Integer.TryParse(If(ano, "").Trim(), n) Then Return If(ano, "")
            If n >= 10 AndAlso n <= 12 Then n -= 9
            If n < 1 OrElse n > 3 Then Return ano
            Return If(anoCurricular123, n, n + 9) & "º Ano"
        End Function

    End Class

End Namespace
