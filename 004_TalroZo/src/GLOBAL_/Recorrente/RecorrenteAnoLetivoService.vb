' Reads the active school year of the Recorrente subsystem and returns either its active period or
' its date limits. Date limits come from one AnoLectivo record, found either by primary key or by
' year value. Both lookups return an empty AnoLectivoComLimites when no record matches, and use
' Date.MinValue for a missing start or end date.
Imports TalroZo.EnsinoBasico.AnoLectivoService
Imports InovarRecorrenteDAL.DAL
Imports RecorrenteService.Services

Namespace GLOBAL_.Recorrente
    Public Class RecorrenteAnoLetivoService
        Public Shared Function GetPeriodoAtivo() As Integer
            Dim service As AnoLectivoService = New AnoLectivoService()
            ' The active year's key comes from AnoLectivoService for the Recorrente subsystem, and
            ' the record is then loaded by that key to read its active period.
            Dim pkAP = service.DaPKAnoLectivoActivo(SubSistema.Recorrente)

            Dim ano As New AnoLectivo(pkAP)
            Return ano.PeriodoActivo
        End Function

        Public Shared Function GetDatasLimitesDoAnoLectivoAtivo() As AnoLectivoComLimites
            Dim service As AnoLectivoService = New AnoLectivoService()
            Return GetDatasLimitesDoAnoLectivo(service.DaPKAnoLectivoActivo(SubSistema.Recorrente))
        End Function

        Public Shared Function GetDatasLimitesDoAnoLectivoInteiro(ByVal anoLectivo As Integer) As AnoLectivoComLimites
            ' Unlike GetDatasLimitesDoAnoLectivo, the record is found by the value in its Ano
            ' column, not by its primary key.
            Dim ano As New AnoLectivo(InovarRecorrenteDAL.DAL.AnoLectivo.Columns.Ano, anoLectivo)

            If ano.IsNew Then Return New AnoLectivoComLimites

            ' The range runs from the start of period 1 to the end of period 3.
            Return New AnoLectivoComLimites(ano.Ano, If(ano.P1DataInicioHasValue, ano.P1DataInicio, Date.MinValue), If(ano.P3DataFimHasValue, ano.P3DataFim, Date.MinValue))
        End Function

        Public Shared Function GetDatasLimitesDoAnoLectivo(ByVal idAnoLectivo As Integer) As AnoLectivoComLimites
            Dim ano As New AnoLectivo(idAnoLectivo)

            If ano.IsNew Then Return New AnoLectivoComLimites

            Return New AnoLectivoComLimites(ano.Ano, If(ano.P1DataInicioHasValue, ano.P1DataInicio, Date.MinValue), If(ano.P3DataFimHasValue, ano.P3DataFim, Date.MinValue))
        End Function
    End Class
End Namespace
