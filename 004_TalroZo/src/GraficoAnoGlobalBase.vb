''' <summary>
''' Abstract base that holds one school year's chart data and its school settings, and leaves each
''' subclass to implement the IResetable Init, Reset and UpdateSource steps.
''' </summary>
Public MustInherit Class GraficoAnoGlobalBase
    Implements IResetable

    Public Property AnoLetivo As Integer
    Public Property DataGeracao As Date
    ''' <summary>
    ''' Each instance starts with its own empty list.
    ''' </summary>
    Public Property Dados As New List(Of GraficoAnoGlobal.AnoAproveitamento)
    Public Property EscolaAcores As Boolean
    Public Property NIFEscola As String

    Public MustOverride Sub Init(anoLetivo As Integer, escolaAcores As Boolean, nifEscola As String) Implements IResetable.Init
    Public MustOverride Sub Reset() Implements IResetable.Reset
    Public MustOverride Sub UpdateSource() Implements IResetable.UpdateSource

End Class
