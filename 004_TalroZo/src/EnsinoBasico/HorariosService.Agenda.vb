Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class HorariosService

        ''' <summary>
        ''' The class's timetable of the day for its agenda: by start time ("HH:mm"), in time order, the subjects taught
        ''' then (their abbreviations, joined by " / " when several shifts or groups share the time).
        ''' </summary>
        Public Function DaListaNovoHorarioParaAgenda(pkTurma As Integer, dia As Date) As Dictionary(Of String, String)
            Dim resultado As New Dictionary(Of String, String)
            ' The day filter runs from midnight to one tick before the next midnight, so any time
            ' on dia matches, e.g. 10/03 00:00 up to 10/03 23:59:59.9999999.
            Using dt As DataTable = DALIDENT.DB.Select(DALIDENT.Horario.Columns.HoraInicio & " HoraInicio", DALIDENT.Horario.Columns.Fk_Disciplina & " Fk_Disciplina").
                                    From(DALIDENT.Horario.Schema).
                                    Where(DALIDENT.Horario.Columns.Fk_Turma).IsEqualTo(pkTurma).
                                    And(DALIDENT.Horario.DiaColumn).IsBetweenAnd(dia.Date, dia.Date.AddDays(1).AddTicks(-1)).
                                    OrderAsc(DALIDENT.Horario.Columns.HoraInicio).
                                    ExecuteDataSet().Tables(0)
                ' Subjects are fetched once for all distinct ids in the table, not row by row, and
                ' a row whose subject is missing from this map is skipped below.
                Dim disciplinas = UtilService.HashDisciplinas(DataTables.Distinct(dt, "Fk_Disciplina"))
                For Each r As DataRow In dt.Rows
                    Dim hora As String = DataRows.Try(r, "HoraInicio", "")
                    ' A row with no start time has no key to go under, so it is dropped.
                    If hora = "" Then Continue For
                    Dim idDisciplina As Integer = DataRows.Try(r, "Fk_Disciplina", 0)
                    If Not disciplinas.ContainsKey(idDisciplina) Then Continue For
                    Dim d = disciplinas(idDisciplina)
                    ' The full name is used when the abbreviation is blank.
                    Dim nome As String = If(String.IsNullOrWhiteSpace(d.Sigla), d.NomeExtenso, d.Sigla)
                    If Not resultado.ContainsKey(hora) Then
                        resultado(hora) = nome
                    ElseIf Not resultado(hora).Split({" / "}, StringSplitOptions.None).Contains(nome) Then
                        resultado(hora) &= " / " & nome
                    End If
                Next
            End Using
            Return resultado
        End Function

    End Class
End Namespace
