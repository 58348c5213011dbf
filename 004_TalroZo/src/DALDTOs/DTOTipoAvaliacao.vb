' Holds one assessment type: its value text, description, positive-mark flag, sort order and
' active flag.
Namespace DALDTOs
    Public Class DTOTipoAvaliacao

        Public Property PK_TipoAvaliacao As Integer

        Public Property Valor As String
        Public Property Descricao As String
        Public Property NotaPositiva As Boolean

        Public Property Ordem As Integer
        Public Property Activo As Boolean
        Sub New()
            ' Chains to the full constructor with 0, empty strings and False, so a new instance is
            ' inactive, not positive, and at order 0.
            Me.New(0, "", "", False, 0, False)
        End Sub


        Public Sub New(PKTipoAvaliacao As Integer, Avaliacao As String, DescricaoAvaliacao As String, NotaPositiva As Boolean, ordem As Integer, activo As Boolean)
            Me.PK_TipoAvaliacao = PKTipoAvaliacao
            Me.Valor = Avaliacao
            Me.Descricao = DescricaoAvaliacao
            Me.NotaPositiva = NotaPositiva
            Me.Ordem = ordem
            Me.Activo = activo
        End Sub



    End Class

End Namespace
