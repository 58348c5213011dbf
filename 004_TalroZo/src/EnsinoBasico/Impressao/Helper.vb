Namespace EnsinoBasico.Impressao
    ''' <summary>
    ''' What the mark sheets and minutes share: the dates of a term (or semester) and times in words.
    ''' </summary>
    Partial Public Class Helper

        ''' <summary>
        ''' The dates of term periodo for a sheet of the class. A class organised in semesters takes its main period
        ''' mapped to that term; otherwise lDatasPeriodo gives the terms' start and end dates in order (1st start,
        ''' 1st end, 2nd start, ...), and any other periodo takes the whole year. Absences are counted from the
        ''' term's start when faltasPorPeriodo, else from the year's; a final situation is looked at up to the term's end.
        ''' </summary>
        Public Shared Function GetDatasSemestresOuPeriodos(pkTurma As Integer, periodo As Integer, lDatasPeriodo As List(Of Date), faltasPorPeriodo As Boolean) As DadosPeriodoParaPautas
            Dim semestre = Semestres.MomentosAvaliacaoHelper.GetPeriodoFromClassicoSeUsaSemestres(pkTurma, periodo)
            If semestre IsNot Nothing Then
                Dim inicioAno = Semestres.MomentosAvaliacaoHelper.GetPeriodoFromClassicoSeUsaSemestres(pkTurma, 1)
                Dim inicioFaltas = If(faltasPorPeriodo OrElse inicioAno Is Nothing, semestre.Inicio, inicioAno.Inicio)
                Return New DadosPeriodoParaPautas(semestre.Designacao, inicioFaltas, semestre.Fim, semestre.Fim, semestre.Inicio)
            End If
            Return GetDatasPeriodo(periodo, lDatasPeriodo, faltasPorPeriodo)
        End Function

        ''' <summary>
        ''' The dates of term periodo (1 to 3) out of the terms' six dates; any other periodo takes the whole year.
        ''' </summary>
        Public Shared Function GetDatasPeriodo(periodo As Integer, lDatasPeriodo As List(Of Date), faltasPorPeriodo As Boolean) As DadosPeriodoParaPautas
            Dim datas = If(lDatasPeriodo, New List(Of Date))
            Dim data = Function(i As Integer) If(i < datas.Count, datas(i), Date.MinValue)
            If periodo >= 1 AndAlso periodo <= 3 Then
                Dim inicio = data(2 * (periodo - 1)), termo = data(2 * (periodo - 1) + 1)
                Return New DadosPeriodoParaPautas(periodo & ".º Período", If(faltasPorPeriodo, inicio, data(0)), termo, termo, inicio)
            End If
            Return New DadosPeriodoParaPautas("Ano", data(0), data(5), data(5), data(0))
        End Function

        ''' <summary>
        ''' A time of day in words as the minutes write it: 10:00 gives "dez horas", 13:30 "treze horas e trinta
        ''' minutos", 1:01 "uma hora e um minuto".
        ''' </summary>
        Public Shared Function GetHoraEMinutosPorExtenso(hora As Integer, minutos As Integer) As String
            Dim texto = Feminino(BriteRix.DAL.UtilService.PorExtenso2(hora)) & If(hora = 1, " hora", " horas")
            If minutos > 0 Then texto &= " e " & BriteRix.DAL.UtilService.PorExtenso2(minutos) & If(minutos = 1, " minuto", " minutos")
            Return texto
        End Function

        ''' <summary>
        ''' Hours are feminine: "um" and "dois" (alone or at the end) become "uma" and "duas".
        ''' </summary>
        Private Shared Function Feminino(numero As String) As String
            If numero = "um" OrElse numero.EndsWith(" um") Then Return numero.Substring(0, numero.Length - 2) & "uma"
            If numero = "dois" OrElse numero.EndsWith(" dois") Then Return numero.Substring(0, numero.Length - 4) & "duas"
            Return numero
        End Function

    End Class
End Namespace
