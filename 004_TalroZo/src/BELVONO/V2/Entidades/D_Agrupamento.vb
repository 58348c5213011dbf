' Maps a row keyed by the ServiceStack PrimaryKey IdAgrupamento, with Agrupamento capped at 255
' characters and an integer Ordem.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades
Public Class D_Agrupamento

#Region "Properties"

    <PrimaryKey>
    Public Property IdAgrupamento As Integer

    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property Agrupamento As String

    Public Property Ordem As Integer

#End Region

End Class
End Namespace
