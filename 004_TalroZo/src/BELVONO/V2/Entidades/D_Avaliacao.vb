' Maps a row keyed by IdAvaliacao, pairing Avaliacao, capped at 255 characters, with integer Ordem
' and Valor and the Boolean flags Positiva and QualidadeEnsino.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades
Public Class D_Avaliacao

#Region "Properties"

    <PrimaryKey>
    Public Property IdAvaliacao As Integer

    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property Avaliacao As String

    Public Property Ordem As Integer

    Public Property Valor As Integer

    Public Property Positiva As Boolean

    Public Property QualidadeEnsino As Boolean

#End Region

End Class
End Namespace
