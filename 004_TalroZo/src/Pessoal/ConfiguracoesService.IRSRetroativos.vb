Namespace Pessoal
Partial Public Class ConfiguracoesService

    ''' <summary>
    ''' How the IRS on back pay is rated (passed on to TabelasIRSService.GetValorIRSParaRetroativoVencimento):
    ''' 0, by the table of the month the back pay refers to, unless the school sets another kind.
    ''' </summary>
    Public Function GetConfigTipoTaxaIRSRetroativos() As Integer
        ' No record holds this setting: it is read from appSettings under its own name; none set gives 0.
        Dim V As String = System.Configuration.ConfigurationManager.AppSettings("TipoTaxaIRSRetroativos")
        Dim Tipo As Integer
        Return If(Integer.TryParse(If(V, "").Trim(), Tipo), Tipo, 0)
    End Function

End Class
End Namespace
