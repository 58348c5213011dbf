' Email attachment record holding its own key, the sent email's key, a file name and the file
' contents as bytes.
Namespace DALDTOs
Public Class DTOAnexoEmail
    Public Property PK_AnexoEmail As Integer
    Public Property FK_EmailEnviado As Integer
    Public Property Nome_Anexo As String
    Public Property Ficheiro_Anexo As Byte()

    ''' <summary>
    ''' Leaves every property at its default, for callers that set properties one by one.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(PKAnexoEmail As Integer, FKEmailEnviado As Integer, NomeAnexo As String, FicheiroAnexo As Byte())
        PK_AnexoEmail = PKAnexoEmail
        FK_EmailEnviado = FKEmailEnviado
        Nome_Anexo = NomeAnexo
        Ficheiro_Anexo = FicheiroAnexo
    End Sub
End Class
End Namespace
