Imports SubSonic

Namespace DAL
Partial Public Class HorariosService

    ''' <summary>
    ''' Deletes, for each cell given, the cells of the same recurring event inside the range: the same
    ''' class, offer and shift, on the same weekday and in the same slot (lesson period and times),
    ''' with their teachers. Summaries are not touched.
    ''' </summary>
    Public Sub DeleteEventoEntreDatas(ByVal pksHorarioDatas As List(Of Integer), ByVal inicio As Date, ByVal termo As Date, ByVal user As String, ByVal ip As String)
        If pksHorarioDatas Is Nothing OrElse pksHorarioDatas.Count = 0 Then Exit Sub
        Dim apagar As New List(Of Integer)
        For Each pk In pksHorarioDatas
            Dim modelo As New HorarioData(pk)
            If modelo.IsNew Then Continue For
            Dim celulas = DB.Select().From(HorarioData.Schema) _
                .Where(HorarioData.Columns.Fk_Turma).IsEqualTo(modelo.Fk_Turma) _
                .And(HorarioData.Columns.Fk_OfertaTurno).IsEqualTo(modelo.Fk_OfertaTurno) _
                .And(HorarioData.Columns.Data).IsBetweenAnd(inicio.Date, termo.Date.AddDays(1).AddTicks(-1)) _
                .ExecuteAsCollection(Of HorarioDataCollection)()
            apagar.AddRange(celulas.Where(Function(c) MesmoEvento(modelo, c)).Select(Function(c) c.Pk_HorarioDatas))
        Next
        ' ApagaDoHorario logs the cells (user and IP as the cell deletions of this service record them: the user).
        ApagaDoHorario(apagar.Distinct().ToList(), user, True)
    End Sub

    ''' <summary>Whether a cell repeats the event of the model cell: the same weekday and the same lesson period and times.</summary>
    Public Shared Function MesmoEvento(modelo As HorarioData, celula As HorarioData) As Boolean
        Return celula.Data.DayOfWeek = modelo.Data.DayOfWeek AndAlso
               celula.TempoLectivo = modelo.TempoLectivo AndAlso
               String.Equals(If(celula.HoraInicio, "").Trim(), If(modelo.HoraInicio, "").Trim()) AndAlso
               String.Equals(If(celula.HoraTermo, "").Trim(), If(modelo.HoraTermo, "").Trim())
    End Function

End Class
End Namespace
