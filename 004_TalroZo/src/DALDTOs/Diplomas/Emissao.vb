' Holds the place and the day, month and year of an issue, each kept as text set by the
' constructor.
Namespace DALDTOs.Diplomas
Public Class Emissao

    Public Sub New(local As String, dia As String, mes As String, ano As String)
        Me.Local = local
        Me.Dia = dia
        Me.Mes = mes
        Me.Ano = ano
    End Sub

    Public Property Local As String

    Public Property Dia As String
    Public Property Mes As String
    Public Property Ano As String
End Class
End Namespace
