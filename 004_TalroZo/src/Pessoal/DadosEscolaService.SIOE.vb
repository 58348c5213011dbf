Namespace Pessoal
Partial Public Class DadosEscolaService

    ''' <summary>
    ''' The school's SIOE code (its head office's). No record holds it: read from appSettings
    ''' "CodigoSIOE"; none set gives "", and SIOEService then asks the SIOE service by NIF.
    ''' </summary>
    Public Function GetCodigoSIOE(ByVal IDEscola As Integer) As String
        Return If(System.Configuration.ConfigurationManager.AppSettings("CodigoSIOE"), "").Trim()
    End Function

End Class
End Namespace
