' Holds report statistics data: a DataTable plus four string lists and a string-keyed dictionary,
' with every collection starting empty so callers can add without creating it.
Namespace EnsinoBasico.Impressao
    Public Class DTOEstatisticaRelatorios

        ''' <summary>
        ''' Unlike the collections below, this starts as Nothing until assigned.
        ''' </summary>
        Public Property DTNiveis As DataTable
        Public Property Negativas As List(Of String) = New List(Of String)
        Public Property Positivas As List(Of String) = New List(Of String)
        Public Property PercNegativas As List(Of String) = New List(Of String)
        Public Property PercPositivas As List(Of String) = New List(Of String)
        Public Property DictionaryPosNeg As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

    End Class
End Namespace
