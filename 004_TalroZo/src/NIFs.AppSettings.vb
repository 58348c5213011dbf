Partial Public Class NIFs

    ''' <summary>
    ''' A school's NIF that no file gives: read from appSettings under its own name; when none is set
    ''' it is Nothing and matches no school.
    ''' </summary>
    Public Shared ReadOnly Property AgrupamentoDeEscolasDeAlveviaONovo As String
        Get
            Return System.Configuration.ConfigurationManager.AppSettings("AgrupamentoDeEscolasDeAlveviaONovo")
        End Get
    End Property

End Class
