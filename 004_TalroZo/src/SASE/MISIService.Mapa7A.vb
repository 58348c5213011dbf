Imports TalroZo.DALDTOsSASE

Namespace SASE
    Partial Public Class MISIService

        ''' <summary>The month's financial analysis (Mapa 7A) in the MISI layout.</summary>
        Public Function GetMISI_Mapa7A(ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal Mes As Integer) As DTOAnaliseFinanceiraMisi
            ' The arguments go in month, economic year, school order, which differs from this
            ' method's own parameter order.
            Dim analise As DTOAnaliseFinanceira = New AnaliseFinanceiraService().GetAnaliseFinaceiraByMesAnoEconomico(Mes, AnoEconomico, IDEscola)
            ' Wraps the analysis in the MISI layout with both constructor flags set to False.
            Return New DTOAnaliseFinanceiraMisi(analise, False, False)
        End Function

    End Class
End Namespace
