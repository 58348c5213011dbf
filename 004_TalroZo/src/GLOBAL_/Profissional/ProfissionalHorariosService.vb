Imports InovarDal.DataStructRegular

Namespace GLOBAL_.Profissional
    ''' <summary>
    ''' Timetable rules of the professional classes.
    ''' </summary>
    Partial Public Class ProfissionalHorariosService

        ''' <summary>
        ''' The window in which a summary of the lesson at data may be written in a professional class, as the regular
        ''' EnsinoBasico.HorariosService.GetDatasMinMaxParaFazerSumarioNormal does, from the class's own settings: past
        ''' the class's end of year (Fim3P) with no allowance after the lesson, the end moves to tomorrow.
        ''' </summary>
        Public Shared Sub GetDatasMinMaxParaFazerSumarioNormal(ByRef inicio As DateTime, ByRef fim As DateTime, data As DateTime, anoLetivo As Integer, edicao As Boolean,
                                                               fkTurma As Integer, pkDisciplina As Integer, usaPontualidade As Boolean, antesDepoisInvertido As Boolean)
            Dim tempo = ProfissionalTurmasConfiguracoesService.ListarDiasEMinutosEstipuladosParaSumarios(edicao, fkTurma, pkDisciplina, usaPontualidade)
            Dim fimAno = New DadosExtraTurmaProfissionalService().Get(Of ConfigTurmaAvaliacao)(fkTurma).Fim3P.Date
            Dim porInicio = If(antesDepoisInvertido, tempo.Depois, tempo.Antes)
            Dim porFim = If(antesDepoisInvertido, tempo.Antes, tempo.Depois)
            If porFim.Minutos = 0 AndAlso porFim.Dias = 0 AndAlso Now.Date > fimAno Then fim = Now.AddDays(1)
            Dim horarios As New EnsinoBasico.HorariosService
            horarios.UpdateDatasMinMaxParaFazerSumario(inicio, fim, data, anoLetivo,
                                                       -porInicio.Minutos, -porInicio.Dias, If(antesDepoisInvertido, Not tempo.UsouPontualidade, True),
                                                       porFim.Minutos, porFim.Dias, If(antesDepoisInvertido, True, Not tempo.UsouPontualidade))
        End Sub

    End Class
End Namespace
