Imports DW.Entities

''' <summary>
''' The statistics of a warehouse by school year: counts of students and the share of positive and
''' negative grades, by moment and gender. Percentages run from 0 to 100 and are 0 when nothing counts.
''' </summary>
Public Class DataWareHouseAnoDec

    Private ReadOnly _wh As WareHouse

    Public Sub New(wh As WareHouse)
        _wh = wh
    End Sub

    ''' <summary>The school years the students are enrolled in, in display order.</summary>
    Public Function GetLevels() As List(Of LevelEnum)
        Return _wh.Students.Where(Function(s) s.Matricula IsNot Nothing).
                            Select(Function(s) LevelEnum.TryGetLevelByID(s.Matricula.LevelID)).
                            Where(Function(l) l.HasValue).Select(Function(l) l.Value).
                            Distinct().OrderBy(Function(l) l.OrdemDeVisualizacao).ToList()
    End Function

    Private Function Alunos(ano As LevelEnum) As IEnumerable(Of Student)
        Return _wh.Students.Where(Function(s) s.Matricula IsNot Nothing AndAlso s.Matricula.LevelID = ano.ID)
    End Function

    Private Shared Function NotasDe(students As IEnumerable(Of Student), periodo As PeriodsEnum) As List(Of Nota)
        Return students.SelectMany(Function(s) s.Disciplinas).
                        Select(Function(d) d.GetEvaluation(periodo)).
                        Where(Function(n) n IsNot Nothing).ToList()
    End Function

    Private Shared Function Percent(part As Integer, total As Integer) As Double
        Return If(total = 0, 0, part * 100.0 / total)
    End Function

    Public Function ContaAlunosAnoGenero(ano As LevelEnum, genero As GenderEnum) As Integer
        Return Alunos(ano).Count(Function(s) s.Sexo = genero)
    End Function

    ''' <summary>The number of students of the year with at least one grade in the moment.</summary>
    Public Function DaAlunosComNota(ano As LevelEnum, periodo As PeriodsEnum) As Integer
        Return Alunos(ano).Count(Function(s) s.Disciplinas.Any(Function(d) d.GetEvaluation(periodo) IsNot Nothing))
    End Function

    ''' <summary>Every grade given to the students of the year in the moment, as written.</summary>
    Public Function MergeNotasAno(ano As LevelEnum, periodo As PeriodsEnum) As List(Of String)
        Return NotasDe(Alunos(ano), periodo).Select(Function(n) If(n.Classification, "").Trim()).ToList()
    End Function

    ''' <summary>The share of positive grades among the grades of the year in the moment.</summary>
    Public Function PercentagemPositivasAno(ano As LevelEnum, periodo As PeriodsEnum) As Double
        Dim grades = NotasDe(Alunos(ano), periodo)
        Return Percent(grades.Where(Function(n) n.Positive).Count(), grades.Count)
    End Function

    ''' <summary>The share of grades that are not positive among the grades of the year in the moment.</summary>
    Public Function PercentagemNegativasAno(ano As LevelEnum, periodo As PeriodsEnum) As Double
        Dim grades = NotasDe(Alunos(ano), periodo)
        Return Percent(grades.Where(Function(n) Not n.Positive).Count(), grades.Count)
    End Function

    Public Function PercentagemPositivasAnoGenero(ano As LevelEnum, periodo As PeriodsEnum, genero As GenderEnum) As Double
        Dim grades = NotasDe(Alunos(ano).Where(Function(s) s.Sexo = genero), periodo)
        Return Percent(grades.Where(Function(n) n.Positive).Count(), grades.Count)
    End Function

    ''' <summary>
    ''' Of the students of the year with a grade in the moment, the share that are in the social support
    ''' bracket (escalão ASE) given and have a grade among those given.
    ''' </summary>
    Public Function PercentAlunosComNotaComAseAno(ano As LevelEnum, periodo As PeriodsEnum, notas As String(), ase As String) As Double
        Dim comNota = Alunos(ano).Where(Function(s) s.Disciplinas.Any(Function(d) d.GetEvaluation(periodo) IsNot Nothing)).ToList()
        Dim bands = New HashSet(Of String)(notas.Select(Function(x) If(x, "").Trim()), StringComparer.OrdinalIgnoreCase)
        Dim count = comNota.Where(Function(s) s.Matricula.EscalaoAse = ase AndAlso
                                              NotasDe({s}, periodo).Any(Function(n) bands.Contains(If(n.Classification, "").Trim()))).Count()
        Return Percent(count, comNota.Count)
    End Function

End Class
