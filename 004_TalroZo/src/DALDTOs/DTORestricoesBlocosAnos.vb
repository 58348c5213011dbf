' Holds one row linking a block restriction to a year, with the year's designation and an active
' flag; the constructor sets all four properties.
Namespace DALDTOs
Public Class DTORestricoesBlocosAnos

    Public Property PK_RestricoesBlocosAnos As Int32
    Public Property FK_Ano As Integer
    Public Property DesignacaoAno As String
    Public Property Ativo As Boolean

    Public Sub New(pk_RestricoesBlocosAnos As Integer, _
                   fk_Ano As Integer, _
                   designacaoAno As String, _
                   ativo As Boolean)

        Me.PK_RestricoesBlocosAnos = pk_RestricoesBlocosAnos
        Me.FK_Ano = fk_Ano
        Me.DesignacaoAno = designacaoAno
        Me.Ativo = ativo
    End Sub

End Class
End Namespace
