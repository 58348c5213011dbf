Imports DW
Imports DW.Entities

Public Class WareHouseTests

    ''' <summary>
    ''' Builds a student with one registration in the given level and class and one discipline for
    ''' each grade tuple, each graded in P1; the abbreviation is the first three characters of the
    ''' name, so names need at least three.
    ''' </summary>
    Private Shared Function Aluno(id As Integer, sexo As GenderEnum, turma As Integer, ano As LevelEnum, ParamArray notas As (Disciplina As String, Nota As String, Positiva As Boolean)()) As Student
        Dim s As New Student(id, CStr(id), "Aluno " & id, sexo, "Portuguesa", "", "", "", "", "", 0, 0, 0, CStr(id), New Date(2010, 1, 1), "", "", 3, "", 0, "")
        s.AddRegistration(RegistrationSituationEnum.Matriculado, Date.Today, Date.Today, ano.ID, turma, "A", "Escola", ano.ID, 0, "", True,
                          False, False, "A", TipoEnsino.Regular, False, False, True, False, False, False, False, 0, False, False, id)
        For Each n In notas
            Dim d As New MatriculaDisciplina(n.Disciplina, n.Disciplina.Substring(0, 3), RegistrationSituationEnum.Matriculado, "", Date.Today, turma, False, 1)
            d.SetRate(PeriodsEnum.P1, PeriodsOrgEnum.P1, n.Nota, n.Positiva, "")
            s.AddDiscipline(d)
        Next
        Return s
    End Function

    ''' <summary>
    ''' Three students: 1 (male) and 2 (female) in class 10 of Y7, and 3 (female) in class 11 of Y8;
    ''' the Y7 pair has four grades, one of them negative.
    ''' </summary>
    Private Shared Function Armazem() As WareHouse
        Dim wh As New WareHouse()
        wh.AddStudent(Aluno(1, GenderEnum.Male, 10, LevelEnum.Y7, ("Matemática", "2", False), ("Português", "4", True)))
        wh.AddStudent(Aluno(2, GenderEnum.Female, 10, LevelEnum.Y7, ("Matemática", "5", True), ("Português", "3", True)))
        wh.AddStudent(Aluno(3, GenderEnum.Female, 11, LevelEnum.Y8, ("Matemática", "3", True)))
        Return wh
    End Function

    <Fact>
    Public Sub TheShareOfPositiveGradesIsTakenByYearMomentAndGender()
        Dim dec As New DataWareHouseAnoDec(Armazem())
        ' GetLevels lists only the levels that have students.
        Assert.Equal({LevelEnum.Y7, LevelEnum.Y8}, dec.GetLevels())
        ' Y7 in P1 has four grades, three of them positive, so 3 / 4 = 75% positive and 25%
        ' negative; the male student alone has one positive in two, which is 50%.
        Assert.Equal(75.0, dec.PercentagemPositivasAno(LevelEnum.Y7, PeriodsEnum.P1))
        Assert.Equal(25.0, dec.PercentagemNegativasAno(LevelEnum.Y7, PeriodsEnum.P1))
        Assert.Equal(50.0, dec.PercentagemPositivasAnoGenero(LevelEnum.Y7, PeriodsEnum.P1, GenderEnum.Male))
        ' A moment with no grades gives 0 rather than a division error.
        Assert.Equal(0.0, dec.PercentagemPositivasAno(LevelEnum.Y7, PeriodsEnum.P2))
        ' Both Y7 students have grades, so the count is 2.
        Assert.Equal(2, dec.DaAlunosComNota(LevelEnum.Y7, PeriodsEnum.Period1))
    End Sub

    <Fact>
    Public Sub AClassDisciplineShareCountsOnlyThatClass()
        Dim dec As New DataWareHouseTurmaDec(Armazem())
        ' Class 10 Mathematics has one negative and one positive grade, giving 50%; student 3's
        ' grade in class 11 is left out.
        Assert.Equal(50.0, dec.PercentagemPositivasTurmaDisciplinaNivel("10", "Matemática", PeriodsEnum.P1, TipoEnsino.Basico, LevelEnum.Y7))
        Assert.Equal({"Matemática", "Português"}, dec.GetDisciplinasDoAnoAluno(LevelEnum.Y7, TipoEnsino.Regular, PeriodsEnum.P1))
    End Sub

    <Fact>
    Public Sub AveragesLeaveOutMissingAndQualitativeGrades()
        Dim wh = Armazem()
        wh.AddStudent(Aluno(4, GenderEnum.Male, 10, LevelEnum.Y7, ("Matemática", "Bom", True)))
        ' Student 4 adds the qualitative "Bom", which is skipped, so Y7 Mathematics averages (2 +
        ' 5) / 2 = 3.5; student 3 is in Y8 and does not count.
        Assert.Equal(3.5, wh.GetAlunosDoAno(LevelEnum.Y7).MediaNotasNumericas("Matemática", PeriodsEnum.P1))
        ' Student 1's grades 2 and 4 average 3.0, and the Mathematics 2 marked not positive makes
        ' ComNegativas true.
        Assert.Equal(3.0, wh.Students(0).MediaAluno(PeriodsEnum.P1))
        Assert.True(wh.Students(0).ComNegativas(PeriodsEnum.P1))
        Assert.False(wh.Students(1).ComNegativas(PeriodsEnum.P1))
    End Sub

    <Theory>
    <InlineData(Nothing, True)>
    <InlineData("  ", True)>
    <InlineData("empty", True)>
    <InlineData("--", True)>
    <InlineData("0", False)>
    <InlineData("S", False)>
    Public Sub EmptyRates(rate As String, empty As Boolean)
        ' Nothing, blanks, "empty" and "--" count as no grade, while "0" and a letter grade are
        ' real grades.
        Assert.Equal(empty, Utils.ISEmptyRate(rate))
    End Sub

    <Fact>
    Public Sub ALaterGradeOfTheSameMomentReplacesTheEarlierOne()
        Dim d As New MatriculaDisciplina("Inglês", "ING", RegistrationSituationEnum.Matriculado, "", Date.Today, 1, False, 1)
        ' The second grade for P2 replaces the first, and "14,5" is read with a comma as the
        ' decimal separator, giving 14.5.
        d.SetRate(PeriodsEnum.P2, PeriodsOrgEnum.P2, "3", True, "")
        d.SetRate(PeriodsEnum.P2, PeriodsOrgEnum.P2, "14,5", True, "")
        ' An empty grade stores no evaluation, so P3 reads as Nothing.
        d.SetRate(PeriodsEnum.P3, PeriodsOrgEnum.P3, "", False, "")
        Assert.Equal(14.5, d.GetRate(PeriodsEnum.P2))
        Assert.Null(d.GetEvaluation(PeriodsEnum.P3))
    End Sub

    <Fact>
    Public Sub PeriodDatesFollowTheOrganisationAndAbsencesCountWithinThem()
        Dim periods As New Dictionary(Of PeriodsOrgEnum, AcademicYear.PeriodDate) From {
            {PeriodsOrgEnum.P1, New AcademicYear.PeriodDate(#9/15/2023#, #12/15/2023#)},
            {PeriodsOrgEnum.Semestre1, New AcademicYear.PeriodDate(#9/15/2023#, #1/31/2024#)}}
        Dim wh As New WareHouse With {.Year = New AcademicYear(2023, periods)}
        ' Under periods, P1 ends on 15 December; under semesters the same moment maps to Semestre1
        ' and ends on 31 January.
        Assert.Equal(#12/15/2023#, wh.DataPeriodoFim(PeriodsEnum.P1, TipoOrganizacao.Periodos))
        Assert.Equal(#1/31/2024#, wh.DataPeriodoFim(PeriodsEnum.P1, TipoOrganizacao.Semestres))
        ' A moment with no dates gives Date.MinValue.
        Assert.Equal(Date.MinValue, wh.DataPeriodoInicio(PeriodsEnum.P2))

        Dim s = Aluno(1, GenderEnum.Male, 10, LevelEnum.Y7, ("Matemática", "3", True))
        Dim d = s.Disciplinas(0)
        d.AddAbsence(#1/10/2024#, "08:30", "09:20", AbsenceTypeEnum.NJ)
        d.AddAbsence(#10/10/2023#, "08:30", "09:20", AbsenceTypeEnum.Justified)
        d.AddAbsence(#10/11/2023#, "08:30", "09:20", AbsenceTypeEnum.Injustificada)
        Dim unjustified = {AbsenceTypeEnum.Unjustified}
        ' The test expects the NJ and Injustificada absences to count as unjustified and the
        ' justified one not to: under periods only 11 October falls in P1, and under semesters 10
        ' January also falls inside, making 2.
        Assert.Equal(1, s.ContaFaltas(PeriodsEnum.P1, unjustified, {"Matemática"}, wh.Year, False))
        s.Organizacao = TipoOrganizacao.Semestres
        Assert.Equal(2, s.ContaFaltas(PeriodsEnum.P1, unjustified, {"Matemática"}, wh.Year, False))
        ' Only the listed disciplines are counted, so Inglês, which the student does not have,
        ' gives 0.
        Assert.Equal(0, s.ContaFaltas(PeriodsEnum.P1, unjustified, {"Inglês"}, wh.Year, False))
    End Sub

    <Fact>
    Public Sub LevelsAreFoundByIdAndByTheTracksOrderAndListedBetweenTwo()
        ' Lookups by order work within a track: 15 in the Profissional order gives Y11Pro, and 16
        ' in the Recorrente order gives Y12Rec.
        Assert.Equal(LevelEnum.Y11Pro, LevelEnum.GetLevelByOrderProfissional(15))
        Assert.Equal(LevelEnum.Y12Rec, LevelEnum.GetLevelByOrderRecorrente(16))
        ' An unknown id gives no value from the Try form and an ArgumentException from
        ' GetLevelByID.
        Assert.False(LevelEnum.TryGetLevelByID(9999).HasValue)
        Assert.Throws(Of ArgumentException)(Function() LevelEnum.GetLevelByID(9999))
        ' GetLevelsBetween includes both ends.
        Assert.Equal({LevelEnum.Y1, LevelEnum.Y2, LevelEnum.Y3, LevelEnum.Y4}, LevelEnum.GetLevelsBetween(LevelEnum.Y1, LevelEnum.Y4))
        Assert.Equal(NivelDeEnsino.Secundario, LevelEnum.Y11.NivelDeEnsino)
    End Sub

    <Fact>
    Public Sub AModuleGradeReplacesOnlyThatModulesGrade()
        Dim d As New MatriculaDisciplina("Programação", "PRG", RegistrationSituationEnum.Matriculado, "", Date.Today, 1, False, 1)
        d.SetRate(PeriodsEnum.P1, PeriodsOrgEnum.P1, "8", False, "", "Módulo 1", "M1", 1)
        d.SetRate(PeriodsEnum.P1, PeriodsOrgEnum.P1, "14", True, "", "Módulo 2", "M2", 2)
        ' Grading module 1 again drops its old grade and appends the new one, so it moves after
        ' module 2, and module 2's grade is untouched.
        d.SetRate(PeriodsEnum.P1, PeriodsOrgEnum.P1, "12", True, "", "Módulo 1", "M1", 1)
        Assert.Equal({"M2:14", "M1:12"}, d.Evaluations.Select(Function(n) n.ModuloCodigo & ":" & n.Classification).ToArray())
    End Sub

End Class
