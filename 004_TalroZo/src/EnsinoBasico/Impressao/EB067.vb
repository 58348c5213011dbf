Imports System.Net
Imports TalroZo.DALDTOs

Namespace EnsinoBasico.Impressao

    ''' <summary>
    ''' A class's weekly timetable as EB067_Report prints it, on the grid EB067_Professor builds for a teacher: a column
    ''' of hours ("Horas") and one per weekday (Disciplina_2Feira to Disciplina_6Feira, Disciplina_Sabado); one row per
    ''' lesson period of the week (a gap of 30 minutes or more between periods gets a row of its own), or, in the new
    ''' version, one row per lesson.
    ''' </summary>
    Public Class EB067

        Private Const INTERVALO_MIN_PARA_FAZER_REGISTO_VAZIO_NO_HORARIO As Integer = 30

        ''' <summary>
        ''' The class's lessons in the week of dataHorario (Monday to Saturday) in the modality given; each cell shows the
        ''' lesson (subject, shift, room) and, with incluirNomeReduzidoDocente, the teacher.
        ''' </summary>
        Public Function Listar(idTurma As Integer, dataHorario As Date, modalidade As ModalidadeDeEnsino, incluirNomeReduzidoDocente As Boolean, novaVersaoHorario As Boolean) As DataTable
            Return Grelha(AulasDaSemana(idTurma, dataHorario, modalidade), novaVersaoHorario, incluirNomeReduzidoDocente)
        End Function

        Friend Shared Function AulasDaSemana(idTurma As Integer, dataHorario As Date, modalidade As ModalidadeDeEnsino) As List(Of DTOHorario)
            Dim segunda = dataHorario.Date.AddDays(-((CInt(dataHorario.DayOfWeek) + 6) Mod 7))
            Return New HorariosService().Get_HorarioTurma(idTurma, segunda, segunda.AddDays(5), modalidade).
                Where(Function(x) x.Dia.DayOfWeek <> DayOfWeek.Sunday).ToList()
        End Function

        Friend Shared Function Grelha(aulas As List(Of DTOHorario), novaVersaoHorario As Boolean, comProfessor As Boolean) As DataTable
            Dim horarios As New DataTable()
            horarios.Columns.Add("Horas", GetType(String))
            For i As Integer = 2 To 6
                horarios.Columns.Add("Disciplina_" & i & "Feira", GetType(String))
            Next
            horarios.Columns.Add("Disciplina_Sabado", GetType(String))

            aulas = aulas.Where(Function(x) Not String.IsNullOrWhiteSpace(x.HoraInicio) AndAlso Not String.IsNullOrWhiteSpace(x.HoraTermo)).
                OrderBy(Function(x) x.HoraInicio).ThenBy(Function(x) x.HoraTermo).ToList()
            If novaVersaoHorario Then
                For Each aula In aulas.OrderBy(Function(x) x.Dia.DayOfWeek).ThenBy(Function(x) x.HoraInicio)
                    Dim row = horarios.Rows.Add(aula.HoraInicio & " - " & aula.HoraTermo)
                    row(CInt(aula.Dia.DayOfWeek)) = Texto({aula}, comProfessor, True)
                Next
            Else
                Dim tempos = aulas.Select(Function(x) Tuple.Create(x.HoraInicio.Trim(), x.HoraTermo.Trim())).Distinct().ToList()
                ' a break of 30 minutes or more between two periods gets a row of its own, as the teachers' grid has
                For i As Integer = tempos.Count - 2 To 0 Step -1
                    Dim fim As Date, inicio As Date
                    If Date.TryParse(tempos(i).Item2, fim) AndAlso Date.TryParse(tempos(i + 1).Item1, inicio) AndAlso
                       DateDiff(DateInterval.Minute, fim, inicio) >= INTERVALO_MIN_PARA_FAZER_REGISTO_VAZIO_NO_HORARIO Then
                        tempos.Insert(i + 1, Tuple.Create(tempos(i).Item2, tempos(i + 1).Item1))
                    End If
                Next
                For Each t In tempos
                    Dim row = horarios.Rows.Add(t.Item1 & " - " & t.Item2)
                    For Each g In aulas.Where(Function(x) x.HoraInicio.Trim() = t.Item1 AndAlso x.HoraTermo.Trim() = t.Item2).GroupBy(Function(x) x.Dia.DayOfWeek)
                        row(CInt(g.Key)) = Texto(g, comProfessor, False)
                    Next
                Next
            End If
            horarios.AcceptChanges()
            Return horarios
        End Function

        Private Shared Function Texto(aulas As IEnumerable(Of DTOHorario), comProfessor As Boolean, comHoras As Boolean) As String
            Return String.Join("", aulas.Select(Function(x) "<p align='left'>" &
                                                             If(comHoras, WebUtility.HtmlEncode(x.HoraInicio & " - " & x.HoraTermo) & "<br/>", "") &
                                                             "<b>" & WebUtility.HtmlEncode(x.Celula()) & "</b>" &
                                                             If(comProfessor AndAlso Not String.IsNullOrWhiteSpace(x.Professor), "<br/>" & WebUtility.HtmlEncode(x.Professor), "") &
                                                             "</p>"))
        End Function

    End Class

    ''' <summary>The timetable of a pre-school or first-cycle class (one teacher): the same grid, the lessons without their teacher, in the regular modality.</summary>
    Public Class EB067a

        Public Function Listar(idTurma As Integer, dataHorario As Date, novaVersaoHorario As Boolean) As DataTable
            Return EB067.Grelha(EB067.AulasDaSemana(idTurma, dataHorario, ModalidadeDeEnsino.Regular), novaVersaoHorario, False)
        End Function

    End Class

End Namespace
