Namespace CentralCandidaturas
    ''' <summary>
    ''' The central enrolment service's settings, kept on the school record (Escola 1): its address
    ''' (EndpointCentralMatriculas), the application key (AppKey), the grouping code (CodigoEscola)
    ''' and the municipality code (CodigoMunicipio).
    ''' </summary>
    Public NotInheritable Class SharedFunctions
        Private Sub New()
        End Sub

        Private Shared Function Escola() As InovarDal.DALIDENT.Escola
            Return New InovarDal.DALIDENT.Escola(1)
        End Function

        ''' <summary>Whether the school lacks the address, the key or the municipality code of the central service.</summary>
        Public Shared Function CentralNaoConfigurada() As Boolean
            Dim reg = Escola()
            Return reg.IsNew OrElse String.IsNullOrWhiteSpace(reg.EndpointCentralMatriculas) OrElse String.IsNullOrWhiteSpace(reg.AppKey) OrElse String.IsNullOrWhiteSpace(reg.CodigoMunicipio)
        End Function

        Public Shared Function GetUrlCentral() As String
            Return Escola().EndpointCentralMatriculas.TrimEnd("/"c)
        End Function

        Public Shared Function GetApiKeyCentral() As String
            Return Escola().AppKey
        End Function

        Public Shared Function GetCodAgrupamento() As Integer
            Return CInt(Escola().CodigoEscola)
        End Function

        Public Shared Function GetCodMunicipio() As Integer
            Return CInt(Escola().CodigoMunicipio)
        End Function
    End Class
End Namespace
