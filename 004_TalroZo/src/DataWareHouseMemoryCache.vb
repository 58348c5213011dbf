Imports System.Runtime.Caching

''' <summary>
''' The data warehouse of a school year, built once by DataWareHouseLoaderV2 and kept in memory for
''' the charts that read it (for an hour after its last use).
''' </summary>
Public NotInheritable Class DataWareHouseMemoryCache

    Private Shared ReadOnly Cache As New MemoryCache("DataWareHouse")
    Private Shared ReadOnly Bloqueio As New Object()

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The warehouse of the school year anoLetivo of the school nifEscola (the Azores rules when
    ''' escolaAcores), loading it when it is not in memory.
    ''' </summary>
    Public Shared Function GetWH(anoLetivo As Integer, escolaAcores As Boolean, nifEscola As String) As DW.WareHouse
        Dim chave As String = anoLetivo & "#" & escolaAcores & "#" & nifEscola
        SyncLock Bloqueio
            Dim wh = TryCast(Cache.Get(chave), DW.WareHouse)
            If wh Is Nothing Then
                wh = New DataWareHouseV2.DataWareHouseLoaderV2(anoLetivo, escolaAcores, nifEscola).GetWareHouse()
                Cache.Set(chave, wh, New CacheItemPolicy With {.SlidingExpiration = TimeSpan.FromHours(1)})
            End If
            Return wh
        End SyncLock
    End Function

End Class
