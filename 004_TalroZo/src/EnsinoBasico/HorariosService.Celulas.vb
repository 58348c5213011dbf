Imports MilaLia.Core
Namespace EnsinoBasico
    Partial Public Class HorariosService

        ''' <summary>
        ''' Deletes one timetable cell. The cell is logged before the delete, while it still exists.
        ''' Its summaries are not touched.
        ''' </summary>
        Public Sub Del_Cell(pkHorario As Integer, ip As String, user As String)
            Dim log As New LogService(user, ip)
            log.CelulaHorarioApagada(pkHorario)
            InovarDal.DALIDENT.Horario.Delete(pkHorario)
        End Sub

        ''' <summary>
        ''' Whether two timetable hours ("08:30", "8:30") are the same time of day. Hours that do not
        ''' read as a time are compared as trimmed text.
        ''' </summary>
        Public Shared Function MesmaHora(hora1 As String, hora2 As String) As Boolean
            Dim t1, t2 As TimeSpan
            If TimeSpan.TryParse(If(hora1, "").Trim(), t1) AndAlso TimeSpan.TryParse(If(hora2, "").Trim(), t2) Then Return t1 = t2
            Return If(hora1, "").Trim() = If(hora2, "").Trim()
        End Function

        ''' <summary>
        ''' Whether a cell of the given day, starting at hora, starts after momento. A start hour
        ''' that does not read as a time counts as the start of the day.
        ''' </summary>
        Public Shared Function ComecaDepoisDe(dia As Date, hora As String, momento As DateTime) As Boolean
            Dim t As TimeSpan
            If Not TimeSpan.TryParse(If(hora, "").Trim(), t) Then t = TimeSpan.Zero
            Return dia.Date.Add(t) > momento
        End Function

        ''' <summary>
        ''' The days and times (Dia, HoraInicio, HoraTermo, once each, in order) of the class's
        ''' timetable cells between two dates, inclusive, for the subjects and shift numbers of the
        ''' given shift offers.
        ''' </summary>
        Public Function DaListaDatasETempos(pkTurma As Integer, pksOfertaTurno As List(Of Integer), dataInicio As Date, dataTermo As Date) As DataTable
            Dim turnos As DataTable = InovarDal.DALENSINOBASICO.DB.Select(
                    InovarDal.DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina",
                    InovarDal.DALENSINOBASICO.OfertaTurno.NumeroColumn.QualifiedName & " Numero").
                From(InovarDal.DALENSINOBASICO.OfertaTurno.Schema).
                InnerJoin(InovarDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, InovarDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(InovarDal.DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno).In(If(pksOfertaTurno, New List(Of Integer)).DefaultIfEmpty(0).ToList()).
                ExecuteDataSet().Tables(0)
            Dim pares As New List(Of String)
            Dim parametros As New List(Of SqlClient.SqlParameter) From {SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("inicio", dataInicio.Date), SQL.Parameter("termo", dataTermo.Date)}
            For i = 0 To turnos.Rows.Count - 1
                pares.Add($"({InovarDal.DALIDENT.Horario.Columns.Fk_Disciplina} = @d{i} AND {InovarDal.DALIDENT.Horario.Columns.NumeroTurno} = @n{i})")
                parametros.Add(SQL.Parameter("d" & i, turnos.Rows(i).Try("Fk_Disciplina", 0)))
                parametros.Add(SQL.Parameter("n" & i, turnos.Rows(i).Try("Numero", 0)))
            Next
            If Not pares.Any() Then pares.Add("1 = 0")
            Dim squery As String = $"SELECT DISTINCT {InovarDal.DALIDENT.Horario.Columns.Dia} Dia, {InovarDal.DALIDENT.Horario.Columns.HoraInicio} HoraInicio, {InovarDal.DALIDENT.Horario.Columns.HoraTermo} HoraTermo FROM {InovarDal.DALIDENT.Tables.Horario}" &
                $" WHERE {InovarDal.DALIDENT.Horario.Columns.Fk_Turma} = @pkTurma AND {InovarDal.DALIDENT.Horario.Columns.Dia} BETWEEN @inicio AND @termo AND ({String.Join(" OR ", pares)})" &
                $" ORDER BY Dia, HoraInicio"
            Return SQL.Q(MilaLia.Core.[Shared].BdItem.Ident, squery, parametros.ToArray())
        End Function

    End Class
End Namespace
