' Carries one email attachment as an integer key, a file name and its raw bytes, all set together
' by the constructor.
Namespace DALDTOs
Public Class DTOEmailGuiaVencimentoAnexos

    Property _PKAnexo As Integer
    Property _NomeAnexo As String
    Property _Anexo As Byte()

    Public Sub New(ByVal PKAnexo As Integer, ByVal NomeAnexo As String, ByVal Anexo As Byte())
        _PKAnexo = PKAnexo
        _NomeAnexo = NomeAnexo
        _Anexo = Anexo
    End Sub
End Class
End Namespace
