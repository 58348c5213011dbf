Imports MilaLia.Core.Extensions.Data

Namespace DAL
Partial Public Class HorariosService

    ''' <summary>
    ''' The teachers of each timetable cell given (H_HorarioProfessores), by cell: a cell with no
    ''' teacher has no entry, so a copy leaves it out.
    ''' </summary>
    Public Function GetFKsProfessoresDasCelulasHorario(pksHorarioDatas As IEnumerable(Of Integer)) As Dictionary(Of Integer, List(Of Integer))
        Dim res As New Dictionary(Of Integer, List(Of Integer))
        Dim pks = pksHorarioDatas.Distinct().ToList()
        If pks.Count = 0 Then Return res
        Dim dt As DataTable = DB.Select(HorarioProfessore.Columns.Fk_HorarioDatas, HorarioProfessore.Columns.Fk_Professor) _
            .From(HorarioProfessore.Schema) _
            .Where(HorarioProfessore.Columns.Fk_HorarioDatas).In(pks) _
            .ExecuteDataSet.Tables(0)
        For Each r As DataRow In dt.Rows
            Dim pk As Integer = r.Try(Of Integer)(HorarioProfessore.Columns.Fk_HorarioDatas, 0)
            Dim prof As Integer = r.Try(Of Integer)(HorarioProfessore.Columns.Fk_Professor, 0)
            If Not res.ContainsKey(pk) Then res(pk) = New List(Of Integer)
            If Not res(pk).Contains(prof) Then res(pk).Add(prof)
        Next
        Return res
    End Function

End Class
End Namespace
