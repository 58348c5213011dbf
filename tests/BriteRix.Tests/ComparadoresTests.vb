Imports BriteRix.DAL
Imports BriteRix.DALDTOs

''' <summary>
''' The orders the lists of students, teachers, subjects, modules, events and corrective measures are
''' sorted in by their comparers.
''' </summary>
Public Class ComparadoresTests

    Private Shared Function Aluno(ordem As Integer, nome As String, processo As Integer) As DTOListaAlunosDirectorTurma
        ' The other constructor arguments derive from ordem (2 gives 20 and 200), so the rows stay
        ' distinct. The first argument is NumOrdem, as the next test shows.
        Return New DTOListaAlunosDirectorTurma(ordem, ordem * 10, nome, 16, processo, ordem * 100)
    End Function

    Private Shared Function Ordenado(Of T)(itens As IEnumerable(Of T), comparador As IComparer(Of T)) As List(Of T)
        ' Copying first leaves the source array in its order. List.Sort is unstable, so each test
        ' asserts only orders that have no ties.
        Dim lista = itens.ToList()
        lista.Sort(comparador)
        Return lista
    End Function

    <Fact>
    Public Sub StudentsGoByNameIgnoringAccentsAndCaseWithNamelessOnesFirst()
        ' Accents and case are ignored: Á reads as A and Ó as O, so "Álvaro" < "ana" < "Bruno" <
        ' "Óscar". The empty name sorts first.
        Dim alunos = {Aluno(1, "Óscar Lima", 300), Aluno(2, "ana Sousa", 100), Aluno(3, "", 0), Aluno(4, "Álvaro Reis", 200), Aluno(5, "Bruno Dias", 0)}

        Dim porNome = Ordenado(alunos, New ComparadorDTOAlunosTurma())

        Assert.Equal({"", "Álvaro Reis", "ana Sousa", "Bruno Dias", "Óscar Lima"}, porNome.Select(Function(a) a.NomeAluno))
        ' Names that differ only in accent and case compare equal.
        Assert.Equal(0, New ComparadorDTOAlunosTurma().Compare(Aluno(1, "JOSÉ", 1), Aluno(2, "jose", 2)))
    End Sub

    <Fact>
    Public Sub StudentsGoByProcessOrByClassNumberWithZeroFirst()
        Dim alunos = {Aluno(3, "C", 300), Aluno(1, "A", 0), Aluno(0, "B", 100), Aluno(2, "D", 200)}

        ' The same four rows sort by Processo and by NumOrdem. A value of 0 is simply the lowest
        ' and comes first.
        Assert.Equal({0, 100, 200, 300}, Ordenado(alunos, New ComparadorDTOAlunosTurmaProcesso()).Select(Function(a) a.Processo))
        Assert.Equal({0, 1, 2, 3}, Ordenado(alunos, New ComparadorDTOAlunosTurmaOrdem()).Select(Function(a) a.NumOrdem))
    End Sub

    <Fact>
    Public Sub TheStudentsOfAnEMailGoByNameAndTeachersByName()
        Dim emails = {New DTOAlunoTurmaParaEmail(1, 1, "Zé Nunes", 1, 15, 1, "", "", "", 1, "", "", ""),
                      New DTOAlunoTurmaParaEmail(2, 2, "Élia Matos", 2, 15, 2, "", "", "", 1, "", "", "")}
        Assert.Equal({"Élia Matos", "Zé Nunes"}, Ordenado(emails, New ComparadorDTOAlunosTurmaEmail()).Select(Function(a) a.NomeAluno))

        Dim profs = {New DTOProfessoresNotificacoes(1, 1, "Rui Costa", "1"), New DTOProfessoresNotificacoes(2, 2, "", "2"), New DTOProfessoresNotificacoes(3, 3, "Ângela Faria", "3")}
        ' The blank teacher name comes first, and "Ângela" sorts as if it began with A.
        Assert.Equal({"", "Ângela Faria", "Rui Costa"}, Ordenado(profs, New ComparadorDTOProfessores()).Select(Function(p) p.NomeProfessor))
    End Sub

    <Fact>
    Public Sub ModulesGoByTheirOrderWithUnorderedOnesFirst()
        ' The first argument is the module's Ordem; 0 marks a module with no order and sorts
        ' first.
        Dim modulo = Function(ordem As Integer) New DTOMatriculaDeAlunoEmModulo(ordem, "M" & ordem, 12, "", ordem, False, False, "Módulo " & ordem, 30, 1, "")
        Dim modulos = {modulo(3), modulo(0), modulo(1), modulo(2)}

        Assert.Equal({0, 1, 2, 3}, Ordenado(modulos, New ComparadorDTOMatriculaDeAlunoEmModulo()).Select(Function(m) m.Ordem))
    End Sub

    <Fact>
    Public Sub SubjectsOfTheSummaryMenuGoByOrderAndASubjectWithoutShiftComesAfterItsShifts()
        Dim disciplina = Function(ordem As Integer, turno As Integer) New DTODisciplinasProfessorMenuSumariosWeb(ordem, "D" & ordem, turno, ordem & "_" & turno, 1, ordem)
        ' The first argument is the order and the second the shift, with 0 meaning no shift. The
        ' key text is "ordem_turno", so the result can be traced.
        Dim lista = {disciplina(2, 0), disciplina(2, 20), disciplina(1, 10), disciplina(0, 5)}

        Dim menu = Ordenado(lista, New ComparadorDTODisciplinasTurmaMenuSumario())

        ' Trace: the order runs 0, 1, 2. Within order 2, shift 20 precedes shift 0, so a subject
        ' without a shift follows its shifts.
        Assert.Equal({"0_5", "1_10", "2_20", "2_0"}, menu.Select(Function(d) d.FKDisciplina_FKOfertaTurno))
    End Sub

    <Fact>
    Public Sub SubjectsOfTheSummaryMenuWithTheSameOrderAndShiftKindCompareEqualBothWays()
        Dim disciplina = Function(ordem As Integer, turno As Integer) New DTODisciplinasProfessorMenuSumariosWeb(ordem, "D" & ordem, turno, ordem & "_" & turno, 1, ordem)
        Dim comparador As New ComparadorDTODisciplinasTurmaMenuSumario()
        Dim semTurno = disciplina(2, 0)

        ' List.Sort may compare an item with itself, so a consistent 0 is needed here.
        Assert.Equal(0, comparador.Compare(semTurno, semTurno))
        Assert.Equal(0, comparador.Compare(semTurno, disciplina(2, 0)))
        ' Shifts 5 and 7 give 0 both ways. Only whether a shift is 0 takes part, not its value.
        Assert.Equal(0, comparador.Compare(disciplina(0, 5), disciplina(0, 7)))
        Assert.Equal(0, comparador.Compare(disciplina(0, 7), disciplina(0, 5)))
    End Sub

    <Fact>
    Public Sub EventsGoFromTheLatestDayAndTimeSlotBack()
        ' Texto "dia/tempo" lets the order be traced.
        Dim evento = Function(dia As Integer, tempo As Integer) New DTOEvento(New Date(2024, 3, dia), tempo, dia & "/" & tempo, UtilService.ClassesEventos.Falta, "")
        Dim eventos = {evento(4, 1), evento(5, 2), evento(5, 3), evento(3, 9)}

        Dim lista = Ordenado(eventos, New ComparadorDTOEventoDecrescenteDataTempo())

        ' Day descending, then time slot descending. Slot 9 of the 3rd still comes after slot 1 of
        ' the 4th.
        Assert.Equal({"5/3", "5/2", "4/1", "3/9"}, lista.Select(Function(e) e.Texto))
    End Sub

    <Fact>
    Public Sub CorrectiveMeasuresGoFromTheLatestDayThenBySubject()
        ' The dates are text in dd-MM-yyyy form, some with a time, so the comparer must read them
        ' as dates.
        Dim medida = Function(data As String, disciplina As String) New DTOMedidasCorretivasRecuperacao(1, 1, 1, True, "", "", data, 1, 1, disciplina, "", "", 0, 0)
        Dim medidas = {medida("02-10-2024", "Português"), medida("15-10-2024 09:00", "Matemática"), medida("02-10-2024 14:00", "Física"), medida("01-09-2024", "Inglês")}

        Dim lista = Ordenado(medidas, New ComparadorDTOMedidasCorretivas())

        ' 15-10 comes first. The two 02-10 entries share a day, and Física precedes Português by
        ' subject. 01-09 comes last.
        Assert.Equal({"Matemática", "Física", "Português", "Inglês"}, lista.Select(Function(m) m.Nome_Disciplina))
    End Sub

End Class
