Namespace EB223
    ''' <summary>
    ''' The receipt of a guardian's appointment with the class director.
    ''' </summary>
    Public Class Relatorio
        ''' <summary>
        ''' When and where the appointment is, the notes, and the QR code that identifies it.
        ''' </summary>
        Public Class Dados
            Public Property Data As Date
            Public Property Sala As String
            Public Property ReuniaoSolicitada As String
            Public Property Observacao As String
            Public Property ObservacaoDT As String
            Public Property QRCode As Byte()
        End Class
    End Class
End Namespace
