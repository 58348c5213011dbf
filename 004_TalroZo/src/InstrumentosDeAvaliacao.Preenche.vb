Partial Public Class InstrumentosDeAvaliacao

    ''' <summary>
    ''' Attaches to each instrument its students' grades (AvaliacoesInstrumentoInstrumento, as
    ''' Marcacao does for one instrument) for the given subject offers.
    ''' </summary>
    Private Shared Sub PreencheAvaliacoesInstrumentos(marcacoes As IEnumerable(Of InstrumentoParaAvaliar), idsOfertaTurno As IEnumerable(Of Integer))
        For Each m In marcacoes
            m.Notas = AvaliacoesInstrumentoInstrumento(m, idsOfertaTurno)
        Next
    End Sub

End Class
