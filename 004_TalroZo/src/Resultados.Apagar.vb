Partial Public Class InstrumentosDeAvaliacao

    Partial Public Class Resultados

        ''' <summary>
        ''' Deletes the stored grade (its ID in the assessments store, MilaLia.Avaliacoes' Avaliacoes)
        ''' of this result.
        ''' </summary>
        Public Sub Delete(user As String, ip As String)
            If ID = 0 Then Return
            Dim api As New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255), MilaLia.Core.Shared.AppItem.EnsinoBasico)
            api.ApagaAvaliacao(ID)
        End Sub

    End Class

End Class
