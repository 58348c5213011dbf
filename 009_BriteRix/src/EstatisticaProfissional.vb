' Refreshes three statistics models for the given anoLetivo one after another, and reports the
' recalculation time by loading GraficoDistribuicaoGeneroProfissional and formatting its
' DataGeracao.
Imports MilaLia.Core.Extensions

Public Class EstatisticaProfissional
    Public Shared Sub ResetAll(anoLetivo As Integer)

        GraficoDistribuicaoGeneroProfissional.Refresh(anoLetivo)
        GraficoAprovacaoFCTProfissional.Refresh(anoLetivo)
        MapaGestaoTurmaProfissional.Refresh(anoLetivo)

    End Sub

    Public Shared Function GetDataRecalculo(anoLetivo) As String
        Dim model As GraficoDistribuicaoGeneroProfissional = _
            GraficoDistribuicaoGeneroProfissional.Load(anoLetivo)

        Return model.DataGeracao.To_ddmmyyyyhhmmss
    End Function
End Class
