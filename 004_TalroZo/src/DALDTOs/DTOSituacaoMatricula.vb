' Plain data holder for a PK_SituacaoMatricula key with its Abreviatura and Descricao.
Namespace DALDTOs
Public Class DTOSituacaoMatricula
    Public Property PK_SituacaoMatricula As Integer
    Public Property Abreviatura As String
    Public Property Descricao As String
End Class
End Namespace
