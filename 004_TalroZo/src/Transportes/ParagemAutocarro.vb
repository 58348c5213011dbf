' A transport subtype that adds nothing to its base and passes key, code and designation straight
' through.
Namespace Transportes
    Public Class ParagemAutocarro : Inherits Transporte

#Region "Class ParagemAutocarro"

        Sub New(pk As Integer, codigo As String, designacao As String)
            MyBase.New(pk, codigo, designacao)
        End Sub

#End Region

    End Class
End Namespace
