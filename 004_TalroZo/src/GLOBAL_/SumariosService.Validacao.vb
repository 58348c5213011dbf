Imports MilaLia.Core
Imports MilaLia.Core.Extensions

Namespace GLOBAL_

    ''' <summary>
    ''' The summary look-ups and date checks that the summary helpers (GLOBAL_.Helpers.Sumarios) call:
    ''' the look-ups are the regular ones (EnsinoBasico.SumariosService); the checks are worked out
    ''' on the same windows that HorariosService gives the timetable screens.
    ''' </summary>
    Partial Public Class SumariosService

        Public Function Get_SumarioNormal(pkDisciplina As Integer, pkOfertaTurno As Integer, pkTurma As Integer, data As Date, horaInicio As String, horaTermo As String) As DALDTOs.DTOSumarios
            Return New EnsinoBasico.SumariosService().Get_SumarioNormal(pkDisciplina, pkOfertaTurno, pkTurma, data, horaInicio, horaTermo)
        End Function

        Public Function Get_SumarioApoioIndividual(pkProfessor As Integer, pkDisciplina As Integer, grupo As String, dia As Date, horaInicio As String) As DALDTOs.DtoSumarioApoioIndividual
            Return New EnsinoBasico.SumariosService().Get_SumarioApoioIndividual(pkProfessor, pkDisciplina, grupo, dia, horaInicio)
        End Function

        Public Function Get_SumarioCargo(pkProfessor As Integer, pkActividadeNaoLectiva As Integer, pkTurma As Integer, dia As Date, horaInicio As String, pkProfessorActividadeNaoLectiva As Integer) As DALDTOs.DTOSumariosActividadesNaoLectivas
            Return New EnsinoBasico.SumariosService().Get_SumarioCargo(pkProfessor, pkActividadeNaoLectiva, pkTurma, dia, horaInicio, pkProfessorActividadeNaoLectiva)
        End Function

        Public Function DaNumeroSeguinteParaSumario(ofertaTurnoIds As IEnumerable(Of Integer), data As DateTime, hora As String) As Integer
            Return New EnsinoBasico.SumariosService().DaNumeroSeguinteParaSumario(ofertaTurnoIds, data, hora)
        End Function

        ''' <summary>
        ''' Vocational lessons: the Profissional check with the given minute and day limits.
        ''' </summary>
        Public Shared Function VerificaDataValidadeSumario(data As Date, dataMinima As Date, dataMaxima As Date, pkTurma As Integer, pkDisciplina As Integer, edicao As Boolean, anoLectivo As Integer, configLimiteMaximoMinutosSumarios As Integer, configLimiteMaximoDiasSumarios As Integer) As ValidationResult
            Return TalroZo.Profissional.SumariosService.VerificaDataValidadeSumario(data, dataMinima, dataMaxima, pkTurma, pkDisciplina, edicao, anoLectivo, configLimiteMaximoMinutosSumarios, configLimiteMaximoDiasSumarios)
        End Function

        ''' <summary>
        ''' Regular lessons: data must lie within dataMinima..dataMaxima and Now within the window
        ''' that the class's summary configuration allows around data (as the Profissional check
        ''' does it, on HorariosService.GetDatasMinMaxParaFazerSumarioNormal).
        ''' </summary>
        Public Shared Function VerificaDataValidadeSumario(data As Date, dataMinima As Date, dataMaxima As Date, pkTurma As Integer, pkDisciplina As Integer, edicao As Boolean, anoLectivo As Integer, usaPontualidade As Boolean) As ValidationResult
            If Not Dates.IsBetween(data.Date, dataMinima.Date, dataMaxima.Date) Then Return ValidationResult.NotValidResult("Data inválida.")

            Dim dataMin As Date = dataMinima
            Dim dataMax As Date = dataMaxima.AddDays(1)
            Call New EnsinoBasico.HorariosService().GetDatasMinMaxParaFazerSumarioNormal(dataMin, dataMax, data, anoLectivo, edicao, pkTurma, pkDisciplina, usaPontualidade, False)

            Return ResultadoJanela(data, dataMin, dataMax, edicao)
        End Function

        ''' <summary>
        ''' Non-teaching activities and support lessons: data must lie within
        ''' dataMinima..dataMaxima and Now within the given minutes and working days around data (as
        ''' HorariosService.GetDatasMinMaxParaFazerSumarioNaoLetivo counts them).
        ''' </summary>
        Public Shared Function VerificaDataValidadeSumarioNaoLectivo(data As Date, dataMinima As Date, dataMaxima As Date, edicao As Boolean, numeroMaximoDias As Integer, numeroMaximoMinutos As Integer, anoLectivo As Integer) As ValidationResult
            If Not Dates.IsBetween(data.Date, dataMinima.Date, dataMaxima.Date) Then Return ValidationResult.NotValidResult("Data inválida.")

            Dim dataMin As Date = dataMinima
            Dim dataMax As Date = dataMaxima.AddDays(1)
            Call New EnsinoBasico.HorariosService().UpdateDatasMinMaxParaFazerSumarioSoDiasUteis(dataMin, dataMax, data, anoLectivo, -numeroMaximoMinutos, -numeroMaximoDias, numeroMaximoMinutos, numeroMaximoDias)

            Return ResultadoJanela(data, dataMin, dataMax, edicao)
        End Function

        ''' <summary>
        ''' Whether a stored regular summary may still be edited now: the class's edit window around
        ''' data; with no window configured it may.
        ''' </summary>
        Public Shared Function VerificaPodeEditarSumario(data As Date, pkTurma As Integer, pkDisciplina As Integer, anoLectivo As Integer) As ValidationResult
            Dim dataMin As Date = Date.MinValue
            Dim dataMax As Date = Date.MaxValue
            Call New EnsinoBasico.HorariosService().GetDatasMinMaxParaFazerSumarioNormal(dataMin, dataMax, data, anoLectivo, True, pkTurma, pkDisciplina, False, False)

            Return ResultadoJanela(data, dataMin, dataMax, True)
        End Function

        ''' <summary>
        ''' Not valid when a summary of the same subject, in one of the given shift offers (and
        ''' classes, where given), already starts within the lesson's hours: its students are
        ''' already summarised at that time.
        ''' </summary>
        Public Shared Function VerificaSeAlunoJaTemSumario(dia As Date, horaInicio As String, horaTermo As String, pkDisciplina As Integer, pkGrupoOpcaoDisciplinar As Integer, pkTipoDisciplina As Integer, pksOfertaTurno As IEnumerable(Of Integer), pksTurma As IEnumerable(Of Integer)) As ValidationResult
            Dim sumariados = New EnsinoBasico.SumariosService().GetAlunosSumariadosAMesmaAlturaNoIntervalo(dia.Date.AddTime(horaInicio), dia.Date.AddTime(horaTermo), pkDisciplina, pkGrupoOpcaoDisciplinar, pkTipoDisciplina, pksOfertaTurno, Nothing)
            If pksTurma IsNot Nothing AndAlso pksTurma.Any() Then sumariados = sumariados.Where(Function(s) pksTurma.Contains(s.PK_Turma))

            Dim primeiro = sumariados.FirstOrDefault()
            If primeiro Is Nothing Then Return ValidationResult.ValidResult()
            Return ValidationResult.NotValidResult(String.Format("Já existe um sumário desta disciplina para estes alunos às {0} ({1} - {2}).", primeiro.Dia.To_ddmmyyyy_ZeroPadded, primeiro.HoraInicio, primeiro.HoraTermo))
        End Function

        ''' <summary>
        ''' The messages of the Profissional check, for the window dataMin..dataMax.
        ''' </summary>
        Private Shared Function ResultadoJanela(data As Date, dataMin As Date, dataMax As Date, edicao As Boolean) As ValidationResult
            If Dates.IsBetween(Now, dataMin, dataMax) Then Return ValidationResult.ValidResult()

            If edicao Then
                Return ValidationResult.NotValidResult(String.Format("Este sumário pode ser editado de {0} a {1}.{2}Em caso de dúvida contacte o supervisor.", dataMin.To_ddmmyyyyhhmmss(), dataMax.To_ddmmyyyyhhmmss(), vbNewLine))
            End If
            If data > Now Then
                Return ValidationResult.NotValidResult(String.Format("Este sumário pode ser criado desde {0} até {1}.", dataMin.To_ddmmyyyyhhmmss(), dataMax.To_ddmmyyyyhhmmss()))
            End If
            Return ValidationResult.NotValidResult(String.Format("Este sumário podia ser criado até {0} pelas {1} horas.", dataMax.To_ddmmyyyy_ZeroPadded, dataMax.ToShortTimeString))
        End Function

    End Class

End Namespace
