Imports MilaLia.Core.Shared
Imports TalroZo.API.Recorrente

Public Class ApiTests

    <Fact>
    Public Sub RecurrentSubjectNamesAreOnlyLookedUpWhereTheRecurrentSubsystemIs()
        Assert.Empty(RecorrenteDisciplinasService.GetNomesDisciplinas(New Integer() {}))

        ' This machine has no recurrent-education database, which is what the subsystem check finds here.
        SubSistema.SetForcedValue(AppItem.Recorrente, False)
        Assert.Empty(RecorrenteDisciplinasService.GetNomesDisciplinas({3, 3, 8}))
    End Sub

End Class
