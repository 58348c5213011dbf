' Partial class part giving ValidadorVencService an empty public parameterless constructor.
Imports InovarDal
Imports System.Web
Imports Ionic.Zip

Namespace Pessoal
    Partial Public Class ValidadorVencService

        Public Sub New()
        End Sub

    End Class

End Namespace
