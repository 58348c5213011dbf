Imports RecorrenteService.Services

Public Class ProfessorServiceTests

    ''' <summary>
    ''' Three subject rows, in which Inglês is one subject split into shifts 200 and 201 of offering
    ''' 2000, the offering the test passes in its list.
    ''' </summary>
    Private Shared Function Linhas() As DataTable
        Dim dt As New DataTable
        For Each c In {"IDDisciplina", "IDOfertaTurno", "NumeroTurno", "IDOfertaCurricular"}
            dt.Columns.Add(c, GetType(Integer))
        Next
        dt.Columns.Add("Disciplina", GetType(String))
        dt.Columns.Add("Abreviatura", GetType(String))
        dt.Rows.Add(10, 100, 1, 1000, "Português", "PT")
        dt.Rows.Add(20, 200, 1, 2000, "Inglês", "ING")
        dt.Rows.Add(20, 201, 2, 2000, "Inglês", "ING")
        Return dt
    End Function

    <Fact>
    Public Sub ASubjectSplitIntoShiftsGetsOneEntryPerShiftAndAnAllShiftsEntry()
        Dim turma = ProfessorService.ConstroiMenuSumarios(Linhas(), New List(Of Integer) From {2000}, 7, False)
        Assert.Equal({"Português", "Inglês (T1)", "Inglês (T2)", "<Todos os Turnos (ING)>"}, turma.Select(Function(d) d.Nome_Disciplina))
        ' In the class menu the orders go up by two, and the all-shifts entry takes the last
        ' shift's order.
        Assert.Equal({1, 3, 5, 5}, turma.Select(Function(d) d.Ordem_Disciplina))
        ' Each key is the subject id and the shift id joined by "#", and the all-shifts entry uses
        ' 0 for the shift.
        Assert.Equal({"10#100", "20#200", "20#201", "20#0"}, turma.Select(Function(d) d.FKDisciplina_FKOfertaTurno))

        ' The teacher's menu keeps the query order, with the all-shifts entries last and no order.
        Dim professor = ProfessorService.ConstroiMenuSumarios(Linhas(), New List(Of Integer) From {2000}, 7, True)
        Assert.Equal({"Português", "Inglês (T1)", "Inglês (T2)", "<Todos os Turnos (ING)>"}, professor.Select(Function(d) d.Nome_Disciplina))
        ' The teacher's menu leaves every order at 0.
        Assert.Equal({0, 0, 0, 0}, professor.Select(Function(d) d.Ordem_Disciplina))
    End Sub

End Class
