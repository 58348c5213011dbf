Namespace EnsinoBasico
    Partial Public Class SumariosService

        ''' <summary>
        ''' Whether absences of the lesson at data may still be edited: a class whose summary
        ''' configuration sets no minutes (or that has none) has no limit; otherwise data must lie
        ''' within that many minutes, counted on working days, around Now (as the professional
        ''' subsystem checks it).
        ''' </summary>
        Public Shared Function VerificaPodeEditarFalta(data As Date, pkTurma As Integer, pkDisciplina As Integer, anoLectivo As Integer) As ValidationResult
            Dim dadosExtraServ As New DadosExtraTurmaService
            If Not dadosExtraServ.Exists(pkTurma, IDadosExtraTurmaService.Key.SUMARIOS) Then Return ValidationResult.ValidResult
            Dim numMinutos As Integer = dadosExtraServ.Get(Of InovarDal.DataStructRegular.ConfigTurmaSumario)(pkTurma).NumMinutosFaltas
            If numMinutos = 0 Then Return ValidationResult.ValidResult

            Dim dataMinima As Date = data
            Dim dataMaxima As Date = data
            Call New HorariosService().UpdateDatasMinMaxParaFazerSumarioSoDiasUteis(dataMinima, dataMaxima, Now, anoLectivo, -numMinutos, 0, numMinutos, 0)
            If data >= dataMinima AndAlso data <= dataMaxima Then Return ValidationResult.ValidResult

            Dim msgMinutosDias As String = If(numMinutos > 1440, CStr(CInt(numMinutos / 1440)) & " dias.", CStr(numMinutos) & " minutos.")
            Return ValidationResult.NotValidResult("Não pode editar sumários nem faltas cuja data de gravação diste mais de " & msgMinutosDias)
        End Function

    End Class
End Namespace
