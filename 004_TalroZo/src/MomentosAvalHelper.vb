' Builds the map from organisation period codes to DW period codes for a school year. P1 to P7 map
' to themselves in both modes. Only the semester mode adds S1, S2, Final and T1 to T3, reading the
' year's organisations and their periods to place S1 and the three terms. Without semesters the
' map has no S, T or Final keys, so reading those keys through the indexer throws
' KeyNotFoundException.
Imports InovarDal.DataAcessFactorys

Public Class MomentosAvalHelper

    Public Shared Function GetEquivalencia(ByVal anoLetivo As Integer, ByVal usaSemestres As Boolean) As Dictionary(Of DW.PeriodsOrgEnum, DW.PeriodsEnum)
        Dim equivalencias As New Dictionary(Of DW.PeriodsOrgEnum, DW.PeriodsEnum)

        If usaSemestres Then
            equivalencias(DW.PeriodsOrgEnum.P1) = DW.PeriodsEnum.P1
            equivalencias(DW.PeriodsOrgEnum.P2) = DW.PeriodsEnum.P2
            equivalencias(DW.PeriodsOrgEnum.P3) = DW.PeriodsEnum.P3
            equivalencias(DW.PeriodsOrgEnum.P7) = DW.PeriodsEnum.P7
            equivalencias(DW.PeriodsOrgEnum.P6) = DW.PeriodsEnum.P6
            equivalencias(DW.PeriodsOrgEnum.P4) = DW.PeriodsEnum.P4
            equivalencias(DW.PeriodsOrgEnum.P5) = DW.PeriodsEnum.P5
            ' S2 and Final are fixed to P3, whatever periods the year defines.
            equivalencias(DW.PeriodsOrgEnum.S2) = DW.PeriodsEnum.P3
            equivalencias(DW.PeriodsOrgEnum.Final) = DW.PeriodsEnum.P3

            Dim organizacoes = OrganizacaoFactory.GetByAnoLetivo(anoLetivo)
            Dim periodos = OrganizacaoFactory.GetAllPeriodos(organizacoes.Select(Function(x) x.Id).ToList())

            ' FirstOrDefault takes the first match across all of the year's organisations. If two
            ' of them define a non-intercalar "1.º S" with different PeriodoClassico, list order
            ' decides which one is used; intercalar periods are never used.
            Dim primeiroSemestre = periodos.FirstOrDefault(Function(x) x.DesignacaoCurta = "1.º S" AndAlso Not x.Intercalar)
            ' A missing period or a PeriodoClassico of 0 falls back to a fixed value: S1 and T1 to 1, T2 to 2, T3
            ' to 8. For example, a "3.º T" with 0 maps T3 to 8.
            equivalencias(DW.PeriodsOrgEnum.S1) = CType(If(primeiroSemestre Is Nothing OrElse primeiroSemestre.PeriodoClassico = 0, 1, primeiroSemestre.PeriodoClassico), DW.PeriodsEnum)

            Dim primeiroTrimestre = periodos.FirstOrDefault(Function(x) x.DesignacaoCurta = "1.º T" AndAlso Not x.Intercalar)
            Dim segundoTrimestre = periodos.FirstOrDefault(Function(x) x.DesignacaoCurta = "2.º T" AndAlso Not x.Intercalar)
            Dim terceiroTrimestre = periodos.FirstOrDefault(Function(x) x.DesignacaoCurta = "3.º T" AndAlso Not x.Intercalar)

            ' A found period's PeriodoClassico is cast straight to the enum. For example,
            ' PeriodoClassico 4 on "1.º T" makes T1 the PeriodsEnum member whose value is 4.
            equivalencias(DW.PeriodsOrgEnum.T1) = CType(If(primeiroTrimestre Is Nothing OrElse primeiroTrimestre.PeriodoClassico = 0, 1, primeiroTrimestre.PeriodoClassico), DW.PeriodsEnum)
            equivalencias(DW.PeriodsOrgEnum.T2) = CType(If(segundoTrimestre Is Nothing OrElse segundoTrimestre.PeriodoClassico = 0, 2, segundoTrimestre.PeriodoClassico), DW.PeriodsEnum)
            equivalencias(DW.PeriodsOrgEnum.T3) = CType(If(terceiroTrimestre Is Nothing OrElse terceiroTrimestre.PeriodoClassico = 0, 8, terceiroTrimestre.PeriodoClassico), DW.PeriodsEnum)
        Else
            equivalencias(DW.PeriodsOrgEnum.P1) = DW.PeriodsEnum.P1
            equivalencias(DW.PeriodsOrgEnum.P2) = DW.PeriodsEnum.P2
            equivalencias(DW.PeriodsOrgEnum.P3) = DW.PeriodsEnum.P3
            equivalencias(DW.PeriodsOrgEnum.P7) = DW.PeriodsEnum.P7
            equivalencias(DW.PeriodsOrgEnum.P6) = DW.PeriodsEnum.P6
            equivalencias(DW.PeriodsOrgEnum.P4) = DW.PeriodsEnum.P4
            equivalencias(DW.PeriodsOrgEnum.P5) = DW.PeriodsEnum.P5
        End If

        Return equivalencias
    End Function

End Class
