' Maps a row keyed by the PrimaryKey IdTipologiaEnsino, with TipologiaEnsino capped at 255
' characters and an integer Ordem.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades
Public Class D_TipologiaEnsino

#Region "Properties"

    <PrimaryKey>
    Public Property IdTipologiaEnsino As Integer

    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property TipologiaEnsino As String

    Public Property Ordem As Integer

#End Region

End Class
End Namespace
