' Id and description pair. Its only constructor needs both values, so it cannot be created without
' arguments.
Namespace DALDTOs
Public Class DTOTipoContratoME
    Public Property Id As Integer
    Public Property Descricao As String

    Public Sub New(ByVal Id As Integer, ByVal Descricao As String)
        Me.Id = Id
        Me.Descricao = Descricao
    End Sub

End Class
End Namespace
