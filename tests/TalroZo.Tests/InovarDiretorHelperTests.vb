Imports System.Collections.Specialized
Imports Gizmox.WebGUI.Common.Interfaces

Public Class InovarDiretorHelperTests

    Private Class Contexto
        Implements IContext
        Public Destino As String
        Public ReadOnly Property Session As ISessionHandle Implements IContext.Session
        Public ReadOnly Property HttpContext As System.Web.HttpContext Implements IContext.HttpContext
        Public ReadOnly Property Server As System.Web.HttpServerUtility Implements IContext.Server
        Public ReadOnly Property Arguments As New NameValueCollection Implements IContext.Arguments
        Public Sub Redirect(url As String) Implements IContext.Redirect
            Destino = url
        End Sub
    End Class

    <Fact>
    Public Sub AnAddressOnAnotherHostIsNotFollowed()
        Dim context As New Contexto()
        TalroZo.InovarDiretorHelper.RedirectToDiretor(context, "https://outro.example.org/diretor")
        Assert.Null(context.Destino)
    End Sub

End Class
