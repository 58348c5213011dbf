' Builds the EB201 vaccine report for a school year, optionally limited to one IdVacina. It reuses
' EB200's row mapping and RGPD logging and exports the report in the requested content type.
Imports MilaLia.Core.Shared
Imports MembershipRolesProfiles
Imports Relatorios.Alunos
Imports Telerik.Reporting

Namespace EnsinoBasico.Impressao
Public Class EB201

    Public Function Print(data As Input, ip As String, modulo As String, vista As String, entUtilizador As RGPD.RGPD_LOG_Entidade) As Telerik.Reporting.Report

        ' Rows are fetched as of today's date, since Input carries no date. A Nothing IdVacina is
        ' passed on unchanged.
        Dim list = GLOBAL_.VacinasService.GetAlunosVacinas(data.AnoLetivo, Date.Today, data.IdVacina)

        ' Empty results return a blank Report, skipping export and logging.
        If (Not list.Any()) Then Return New Telerik.Reporting.Report()

        Dim rows = list
        Dim formulaList = EB200.GetFormulaList(rows)

        Dim info = New Relatorios.Alunos.EB201.Info() With {
            .AnoLetivo = data.AnoLetivoTexto,
            .IdRelatorio = data.Id
        }

        Dim report = New Relatorios.Alunos.EB201(info, formulaList)

        report.Export(data.ContentType)

        '29/08/2023 RGPD LOGS (Relatório EB201)
        EB200.SaveRGPDLog(rows, ip, modulo, vista, entUtilizador)

        Return report

    End Function

    Class Input
        Public Property Id As String
        Public Property ContentType As DownloadContentType
        Public Property AnoLetivo As Integer
        Public Property AnoLetivoTexto As String
        Public Property IdVacina As System.Nullable(Of Integer)
    End Class

End Class
End Namespace
