Imports MilaLia.Core.Shared

Namespace GLOBAL_
    Partial Public Class AnoLetivoService

        ''' <summary>
        ''' The active term (PeriodoActivo) of the application's active school year: the professional
        ''' year's for a professional application, the recurrent year's for a recurrent one, else the
        ''' regular year's of the main school (Fk_Escola 1, as the school settings are read).
        ''' </summary>
        Public Shared Function GetPeriodoAtivo(app As AppItem) As Integer
            If IsProfissional(app) Then
                Return Profissional.ProfissionalAnoLectivoService.GetPeriodoAtivoAnoLetivo(Profissional.ProfissionalAnoLectivoService.GetAnoLectivoAtivo(1))
            End If
            If app = AppItem.Recorrente OrElse app = AppItem.EnsinoRecorrente OrElse app = AppItem.GalmelioRecorrente OrElse app = AppItem.InovarRecorrente Then
                Return Recorrente.RecorrenteAnoLetivoService.GetPeriodoAtivo()
            End If
            Return New EnsinoBasico.AnoLectivoService().Get_PeriodoActivo(1)
        End Function

    End Class
End Namespace
