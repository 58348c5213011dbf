Imports MilaLia.Core
Imports MilaLia.Core.Shared

Namespace EnsinoBasico
    Partial Public Class HorariosService

        ''' <summary>
        ''' The seven days (Monday to Sunday) of the first week, from the week of dia onwards and
        ''' within inicio..termo, whose Monday to Saturday hold no stored holiday of the school year
        ''' (FeriadosService) and that has timetable cells; the week of dia when none has.
        ''' </summary>
        Public Function DaDatasSemanaPosteriorMaisProximaSemFeriadosEComHorarios(dia As Date, inicio As Date, termo As Date) As List(Of Date)
            Dim segunda As Date = dia.Date.AddDays(-((CInt(dia.DayOfWeek) + 6) Mod 7))
            Dim feriados As New Dictionary(Of DateTime, String)
            Dim anosCarregados As New HashSet(Of Integer)

            Dim semana As Date = segunda
            While semana <= termo.Date
                Dim dias = Enumerable.Range(0, 7).Select(Function(i) semana.AddDays(i)).ToList()
                If dias(5) >= inicio.Date Then
                    For Each d In dias.Take(6)
                        Dim ano As Integer = UtilService.DaAnoLetivo(d)
                        If anosCarregados.Add(ano) Then
                            For Each f In GLOBAL_.FeriadosService.DaFeriadosAnoLetivoGuardadosAsDictionary(ano)
                                feriados(f.Key) = f.Value
                            Next
                        End If
                    Next
                    Dim semFeriados As Boolean = Not dias.Take(6).Any(Function(d) feriados.ContainsKey(d))
                    If semFeriados AndAlso SQL.S(Of Integer)(BdItem.Ident,
                            "SELECT COUNT(*) FROM " & InovarDal.DALIDENT.Tables.Horario & " WHERE " & InovarDal.DALIDENT.Horario.Columns.Dia & " BETWEEN @de AND @ate",
                            SQL.Parameter("de", dias(0)), SQL.Parameter("ate", dias(6))) > 0 Then
                        Return dias
                    End If
                End If
                semana = semana.AddDays(7)
            End While

            Return Enumerable.Range(0, 7).Select(Function(i) segunda.AddDays(i)).ToList()
        End Function

    End Class
End Namespace
