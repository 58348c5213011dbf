' Runs the update routine for one school in web mode and returns the shared error list collected
' during that run.
Imports BriteRix.webConfig
Imports MilaLia.Core
Namespace DAL
    Partial Public Class ActualizacaoService

        Public Function FazActualizacoesWeb(IDEscola As Integer, Versao As String, CaminhoSite As String) As List(Of String)
            ' A fresh list is created before each run, so errors from an earlier call are not
            ' returned again.
            ListaErrosActualizacaoWeb = New List(Of String)
            FazActualizacoes(IDEscola, Versao, True, CaminhoSite)
            Return ListaErrosActualizacaoWeb
        End Function

    End Class
End Namespace
