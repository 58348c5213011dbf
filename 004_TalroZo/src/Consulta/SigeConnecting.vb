' Fetches a student's user record from the SIGE3 web service. The service URL comes from the
' school's configuration, and which configuration is read depends on the teaching type. Nothing is
' returned when the school doesn't use SIGE3, when no URL is set, or when the call fails.
Imports i9.Services
Imports InovarDal
Imports TalroZo.GLOBAL_.UtilService

Namespace Consulta
Public Class SigeConnecting

    Public Shared Function GetUser(ByVal idAluno As Integer, ByVal idEscola As Integer, ByVal tipo As Enumeracoes.TiposEnsino) As Sige3ws36.WSUtilizador
        Dim webServiceURL = ""
        Dim ws As Sige3ws36.SIGE3WebServiceSoapClient
        ' Profissional reads the BriteRix configuration. Every other teaching type reads the
        ' DALENSINOBASICO one.
        If tipo = Enumeracoes.TiposEnsino.Profissional Then
            Dim config = New BriteRix.DAL.Configuracao(BriteRix.DAL.Configuracao.Columns.Fk_Escola, idEscola)
            If config.UsaProgramaSIGE3 Then
                webServiceURL = config.WebServiceSIGE3
            Else
                Return Nothing
            End If
        Else
            Dim config = New DALENSINOBASICO.Configuracao(DALENSINOBASICO.Configuracao.Columns.Fk_Escola, idEscola)
            If config.UsaSige3 Then
                webServiceURL = config.Sige3WebServiceURL
            Else
                Return Nothing
            End If
        End If
        ' Either branch can leave the URL empty even with SIGE3 enabled.
        If webServiceURL = "" Then
            Return Nothing
        End If
        Try
            Dim conn As New SIGE3WebServiceConn.Sige3Connection
            ws = conn.OpenConnection(webServiceURL)
            ' The student id is sent as the service's external id, in string form.
            Return ws.GetUtilizadorByExternalID(CStr(idAluno))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
End Namespace
