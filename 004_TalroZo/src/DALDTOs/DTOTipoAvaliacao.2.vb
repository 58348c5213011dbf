' Holds one entry of an evaluation scale: its key, displayed value, description, whether it counts
' as positive, its sort order and its active flag.
Namespace DALDTOs
Public Class DTOTipoAvaliacao

    ''' <summary>
    ''' Key 0 with "--" texts is used as an empty first choice.
    ''' </summary>
    Public Sub New(pkTabelaAval As Integer, valor As String, descricao As String, notaPositiva As Boolean, ordem As Integer, activo As Boolean)
        Me.Pk_TabelaAvaliacaoQuantitativaQualitativa = pkTabelaAval
        Me.Valor = valor
        Me.Descricao = descricao
        Me.NotaPositiva = notaPositiva
        Me.Ordem = ordem
        Me.Activo = activo
    End Sub

    Public Property Pk_TabelaAvaliacaoQuantitativaQualitativa As Integer
    Public Property Valor As String
    Public Property Descricao As String
    Public Property NotaPositiva As Boolean
    Public Property Ordem As Integer
    Public Property Activo As Boolean

End Class
End Namespace
