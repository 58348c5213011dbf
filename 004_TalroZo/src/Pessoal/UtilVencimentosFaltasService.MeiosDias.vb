Namespace Pessoal
    Partial Public Class UtilVencimentosFaltasService

        ''' <summary>
        ''' The hours a half-day absence of non-teaching staff counts for in the year: 3.5 from 2019
        ''' (half of a 7-hour day), 4 before, as FaltasMBService.GetConversionMeiosDias_ToDias_NaoDocente
        ''' converts a leftover half-day.
        ''' </summary>
        Public Function GetHorasMeiosDias(ByVal Ano As Integer) As Double
            Return If(Ano >= 2019, 3.5, 4)
        End Function

    End Class
End Namespace
