Imports ServiceStack

Namespace Importacao.MatriculaElectronica
    ''' <summary>
    ''' What the imports of electronic enrolments share: the log of the students an import created or updated, and
    ''' whether it also set their family allowance and support levels.
    ''' </summary>
    Public Class ServiceBase

        Public Shared Sub SetLogImportacaoEscalao(dados As LogImportacaoComAbonoEscalao, user As String, ip As String)
            Dim log As New EnsinoBasico.LogService(user, ip)
            log.SetLog("5B0E2C71-8F3A-4D6E-A1C9-7E4B2D9F6A35", dados.ToJson, Nothing, "")
        End Sub

    End Class
End Namespace
