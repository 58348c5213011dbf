' Pairs a domain's previous-year name and ID with its current name and ID.
Namespace Semestres.Criterios
    Public Class MapeadorDeDominio
        Public Property DominioAnoAnterior As String
        Public Property Dominio As String
        Public Property IDDominioAnoAnterior As Integer
        Public Property IDDominio As Integer
    End Class
End Namespace
