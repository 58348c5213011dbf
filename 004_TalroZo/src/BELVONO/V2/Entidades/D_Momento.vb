' Maps a row keyed by IdMomento, holding Momento, capped at 255 characters, an integer Ordem and a
' Sigla capped at 50.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades
Public Class D_Momento

#Region "Properties"

    <PrimaryKey>
    Public Property IdMomento As Integer

    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property Momento As String

    Public Property Ordem As Integer

    <System.ComponentModel.DataAnnotations.StringLength(50)>
    Public Property Sigla As String

#End Region

End Class
End Namespace
