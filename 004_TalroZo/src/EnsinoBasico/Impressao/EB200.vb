' Builds the EB200 student-vaccine report from VacinasService rows for a school year and date,
' exports it in the requested content type, then records an RGPD access log for the students
' shown. EB201 reuses GetFormulaList and SaveRGPDLog because they are Shared and Friend.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports MembershipRolesProfiles
Imports Relatorios.Alunos
Imports Telerik.Reporting

Namespace EnsinoBasico.Impressao
Public Class EB200

    Public Function Print(data As Input, ip As String, modulo As String, vista As String, entUtilizador As RGPD.RGPD_LOG_Entidade) As Telerik.Reporting.Report

        '31/08/2023
        Dim list = GLOBAL_.VacinasService.GetAlunosVacinasCaducadas(data.AnoLetivo, data.Data)

        ' With no rows, an empty Report is returned and neither export nor RGPD logging happens.
        If (Not list.Any()) Then Return New Telerik.Reporting.Report()

        Dim rows = list
        Dim formulaList = GetFormulaList(rows)

        '30/11/2023
        Dim info = New Relatorios.Alunos.EB200.Info() With
            {
                .AnoLetivo = data.AnoLetivoTexto,
                .Data = data.Data.To_ddmmyyyy_ZeroPadded(),
                .IdRelatorio = data.Id
            }

        Dim report = New Relatorios.Alunos.EB200(info, formulaList)

        ' Export runs before the log is saved, so if it throws, no RGPD entry is written.
        report.Export(data.ContentType)

        '29/08/2023 RGPD LOGS (Relatório EB200)
        SaveRGPDLog(rows, ip, modulo, vista, entUtilizador)

        Return report

    End Function

    Class Input
        Public Property Id As String
        Public Property ContentType As DownloadContentType
        Public Property AnoLetivo As Integer
        Public Property AnoLetivoTexto As String
        Public Property Data As Date
    End Class

    ''' <summary>
    ''' Writes one RGPD log under the "Vacinas" category. Rows are first deduplicated by IdAluno, so
    ''' a student with several vaccines is logged once.
    ''' </summary>
    Friend Shared Sub SaveRGPDLog(
            source As List(Of GLOBAL_.VacinasService.AlunoVacina),
            ip As String, modulo As String, vista As String, entUtilizador As RGPD.RGPD_LOG_Entidade
        )
        Dim idsAlunos = source _
            .Distinct(Function(x) x.IdAluno) _
            .ToList()

        RGPD_Helper.SaveRGPDLogAlunos(idsAlunos, ip, modulo, vista, entUtilizador, {"Vacinas"}.ToList())
    End Sub

    ''' <summary>
    ''' Produces one Formula per input row, in the same order; Nothing or empty input gives an empty
    ''' list.
    ''' </summary>
    Friend Shared Function GetFormulaList(source As List(Of GLOBAL_.VacinasService.AlunoVacina)) As List(Of Relatorios.Alunos.EB200.Formula)
        Dim list As New List(Of Relatorios.Alunos.EB200.Formula)
        If source Is Nothing OrElse Not source.Any() Then Return list

        Dim utilsService As New GLOBAL_.UtilService
        ' Rows are grouped by Processo, keeping the first row's Nome for each, and UtilService
        ' turns that map into the display names used below.
        Dim mapNome = utilsService.ReduzNomesMantendoDiferencasEntreEles(source.GroupBy(Function(x) x.Processo) _
                                                                         .ToDictionary(Function(k) k.Key,
                                                                                       Function(v) v.First.Nome))

        For Each formula In source
            ' Missing doses become empty strings. Turma joins Ano and Turma with a space, e.g. Ano
            ' 5 and Turma A give "5 A". The name is looked up by Processo, with the row's own Nome
            ' passed as the fallback.
            list.Add(New Relatorios.Alunos.EB200.Formula() With {
                     .NumProcesso = formula.Processo.ToString,
                     .NomeAluno = mapNome.Try(formula.Processo, formula.Nome),
                     .DescricaoVacina = formula.Vacina,
                     .ProximaDose = If(formula.ProximaDose.HasValue, formula.ProximaDose.To_ddmmyyyy_ZeroPadded(""), ""),
                     .UltimaDose = If(formula.UltimaDose.HasValue, formula.UltimaDose.To_ddmmyyyy_ZeroPadded(""), ""),
                     .Turma = $"{formula.Ano} {formula.Turma}",
                     .IdAno = formula.IdAno
                     })
        Next

        Return list
    End Function
End Class
End Namespace
