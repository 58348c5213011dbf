Imports DW.Entities

''' <summary>
''' The statistics of a warehouse by class: its classes, disciplines and the share of positive grades
''' of a class's discipline.
''' </summary>
Public Class DataWareHouseTurmaDec

    Private ReadOnly _wh As WareHouse

    Public Sub New(wh As WareHouse)
        _wh = wh
    End Sub

    ''' <summary>The classes of the school years given, by year and name.</summary>
    Public Function GetClasses(levels As IEnumerable(Of LevelEnum)) As List(Of Classe)
        Dim ids = New HashSet(Of Integer)(levels.Select(Function(l) l.ID))
        Return _wh.GetClasses().Where(Function(c) ids.Contains(c.AnoID)).ToList()
    End Function

    ''' <summary>The school years of the classes, in display order.</summary>
    Public Function GetLevelsByNivel() As List(Of LevelEnum)
        Return _wh.Turmas.Select(Function(c) LevelEnum.TryGetLevelByID(c.AnoID)).
                          Where(Function(l) l.HasValue).Select(Function(l) l.Value).
                          Distinct().OrderBy(Function(l) l.OrdemDeVisualizacao).ToList()
    End Function

    Private Function Alunos(ano As LevelEnum, tipo As TipoEnsino) As IEnumerable(Of Student)
        Return _wh.Students.Where(Function(s) s.Matricula IsNot Nothing AndAlso s.Matricula.LevelID = ano.ID AndAlso s.Matricula.Tipo = tipo)
    End Function

    ''' <summary>The disciplines in which students of the year and teaching type have a grade in the moment, by name.</summary>
    Public Function GetDisciplinasDoAnoAluno(ano As LevelEnum, tipo As TipoEnsino, periodo As PeriodsEnum) As List(Of String)
        Return Alunos(ano, tipo).SelectMany(Function(s) s.Disciplinas).
                                 Where(Function(d) d.GetEvaluation(periodo) IsNot Nothing).
                                 Select(Function(d) d.Nome).Distinct().OrderBy(Function(x) x).ToList()
    End Function

    ''' <summary>The classes of the students of the year and teaching type who have a grade in the moment.</summary>
    Public Function GetTurmaDoAnoAluno(ano As LevelEnum, tipo As TipoEnsino, periodo As PeriodsEnum) As List(Of Classe)
        Dim ids = New HashSet(Of String)(Alunos(ano, tipo).
                                         Where(Function(s) s.Disciplinas.Any(Function(d) d.GetEvaluation(periodo) IsNot Nothing)).
                                         Select(Function(s) s.Matricula.IDClasse))
        Return _wh.GetClasses().Where(Function(c) c.TipoEnsino = tipo AndAlso ids.Contains(c.ID)).ToList()
    End Function

    ''' <summary>
    ''' Of the grades that the class's students of the year got in the discipline in the moment, the share
    ''' that are positive (0 to 100; 0 when there are none).
    ''' </summary>
    Public Function PercentagemPositivasTurmaDisciplinaNivel(turmaID As String, disciplina As String, periodo As PeriodsEnum, tipo As TipoEnsino, ano As LevelEnum) As Double
        Dim grades = Alunos(ano, tipo).Where(Function(s) s.Matricula.IDClasse = turmaID).
                                       SelectMany(Function(s) s.Disciplinas).
                                       Where(Function(d) d.Nome = disciplina).
                                       Select(Function(d) d.GetEvaluation(periodo)).
                                       Where(Function(n) n IsNot Nothing).ToList()
        Return If(grades.Count = 0, 0, grades.Where(Function(n) n.Positive).Count() * 100.0 / grades.Count)
    End Function

End Class
