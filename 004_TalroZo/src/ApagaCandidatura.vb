''' <summary>
''' Holds the agrupamento, ano letivo, processo, ano curricular and login values as settable
''' properties.
''' </summary>
Public Class ApagaCandidatura
    Public Property CodigoAgrupamento As Integer
    Public Property AnoLetivo As Integer
    Public Property Processo As Integer
    Public Property AnoCurricular As Integer
    Public Property LoginGalmelio As String

End Class
