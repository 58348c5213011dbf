Namespace SIGE3WebServiceConn
    ''' <summary>
    ''' The "token" header of the SIGE3 web service's calls. The scheme that builds it from the service user and
    ''' password is the SIGE3 maker's and is not in the source, so no token is made: GenerateToken throws, and
    ''' Sige3Connection then opens its client without the header (its own fallback).
    ''' </summary>
    Public NotInheritable Class SigeAutentication
        Private Sub New()
        End Sub

        Public Shared Function GenerateToken(utilizador As String, passe As String) As String
            Throw New NotSupportedException("The SIGE3 token scheme is not available here; the client goes without the token header.")
        End Function
    End Class
End Namespace
