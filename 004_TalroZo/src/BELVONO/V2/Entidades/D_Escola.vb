' Maps a row keyed by IdEscola, holding Escola, capped at 255 characters, Ordem and the IsSede
' flag.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades
Public Class D_Escola

#Region "Properties"

    <PrimaryKey>
    Public Property IdEscola As Integer

    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property Escola As String

    Public Property Ordem As Integer

    ''' <summary>
    ''' Shares its name and type with D_Agrupamento's key, but no attribute here enforces that link.
    ''' </summary>
    Public Property IdAgrupamento As Integer

    Public Property IsSede As Boolean

#End Region

End Class
End Namespace
