Imports DW.Entities

''' <summary>
''' A school year's data in memory: the students with their enrolments, grades and absences, the
''' classes with their disciplines, the planned and given lessons and the support lessons.
''' </summary>
Public Class WareHouse

    ''' <summary>Planned and given lessons of a discipline of a class in a moment.</summary>
    Public Class AulasPrevistasDadas
        Public Property IDTurma As Integer
        Public Property Disciplina As String
        Public Property Periodo As PeriodsEnum
        Public Property AulasPrevistas As Integer
        Public Property AulasDadas As Integer
        Public Property MaximoFaltas As Integer
        Public Property Modulo As String
        Public Property CodigoModulo As String

        Public Sub New()
        End Sub

        Public Sub New(idTurma As Integer, disciplina As String, periodo As PeriodsEnum, aulasPrevistas As Integer, aulasDadas As Integer,
                       maximoFaltas As Integer, Optional modulo As String = "", Optional codigoModulo As String = "")
            Me.IDTurma = idTurma
            Me.Disciplina = disciplina
            Me.Periodo = periodo
            Me.AulasPrevistas = aulasPrevistas
            Me.AulasDadas = aulasDadas
            Me.MaximoFaltas = maximoFaltas
            Me.Modulo = modulo
            Me.CodigoModulo = codigoModulo
        End Sub
    End Class

    ''' <summary>Support lessons given in a discipline by a teacher to a group.</summary>
    Public Class AulasApoio
        Public Property Total As Integer
        Public Property Disciplina As String
        Public Property Grupo As String
        Public Property IDProfessor As Integer
    End Class

    ''' <summary>The situations of enrolments whose students are evaluated.</summary>
    Public Shared ReadOnly Property AlunosComSituacaoAvaliacao As IEnumerable(Of RegistrationSituationEnum) = {
        RegistrationSituationEnum.Matriculado, RegistrationSituationEnum.FAC, RegistrationSituationEnum.Apuramento,
        RegistrationSituationEnum.PedidoAnulacao, RegistrationSituationEnum.IE, RegistrationSituationEnum.Reclassificado,
        RegistrationSituationEnum.NaoReclassificado}

    Public Property Year As AcademicYear
    Public Property NifAgrupamento As String
    ''' <summary>When the warehouse was built (dd-mm-yyyy hh:mm:ss).</summary>
    Public Property DataRecalculo As String
    Public Property Students As New List(Of Student)
    Public Property Turmas As New List(Of Classe)
    Public Property ListaAulasPrevistasDadas As New List(Of AulasPrevistasDadas)
    Public Property ListaAulasPrevistasDadasProfissional As New List(Of AulasPrevistasDadas)
    Public Property Apoios As ApoiosWareHouse

    Public Sub AddStudent(student As Student)
        Students.Add(student)
    End Sub

    ''' <summary>The first day of a term (P1 to P3) of the year; Date.MinValue when the year has no such period.</summary>
    Public Function DataPeriodoInicio(period As PeriodsEnum) As Date
        Return DataPeriodoInicio(period, TipoOrganizacao.Periodos)
    End Function

    ''' <summary>The first day of a moment under an organisation; Date.MinValue when the year has no such period.</summary>
    Public Function DataPeriodoInicio(period As PeriodsEnum, org As TipoOrganizacao) As Date
        Dim dates = If(Year Is Nothing, Nothing, Year.GetPeriod(period, org))
        Return If(dates Is Nothing, Date.MinValue, dates.Inicio)
    End Function

    Public Function DataPeriodoFim(period As PeriodsEnum) As Date
        Return DataPeriodoFim(period, TipoOrganizacao.Periodos)
    End Function

    ''' <summary>The last day of a moment under an organisation; Date.MinValue when the year has no such period.</summary>
    Public Function DataPeriodoFim(period As PeriodsEnum, org As TipoOrganizacao) As Date
        Dim dates = If(Year Is Nothing, Nothing, Year.GetPeriod(period, org))
        Return If(dates Is Nothing, Date.MinValue, dates.Fim)
    End Function

    ''' <summary>The classes, by school year and then by name.</summary>
    Public Function GetClasses() As List(Of Classe)
        Return Turmas.OrderBy(Function(x) If(LevelEnum.TryGetLevelByID(x.AnoID)?.OrdemDeVisualizacao, Integer.MaxValue)).
                      ThenBy(Function(x) x.Nome).ToList()
    End Function

    ''' <summary>The disciplines of the regular classes, one per name, by name.</summary>
    Public Function GetDisciplinesRegular() As List(Of DisciplinaTurma)
        Return Turmas.Where(Function(x) x.TipoEnsino = TipoEnsino.Regular).
                      SelectMany(Function(x) x.Disciplinas).
                      GroupBy(Function(x) x.Nome).Select(Function(g) g.First()).
                      OrderBy(Function(x) x.Nome).ToList()
    End Function

    ''' <summary>The names of the disciplines of a class of that teaching type, in their order.</summary>
    Public Function GetDisciplines(classID As String, tipo As TipoEnsino) As List(Of String)
        Return Turmas.Where(Function(x) x.ID = classID AndAlso x.TipoEnsino = tipo).
                      SelectMany(Function(x) x.Disciplinas).
                      OrderBy(Function(x) x.Ordem).Select(Function(x) x.Nome).Distinct().ToList()
    End Function

    ''' <summary>The students enrolled in that school year.</summary>
    Public Function GetAlunosDoAno(level As LevelEnum) As List(Of Student)
        Return Students.Where(Function(x) x.Matricula IsNot Nothing AndAlso x.Matricula.LevelID = level.ID).ToList()
    End Function

    ''' <summary>The social support brackets (escalões ASE) of the students of that school year, each once.</summary>
    Public Function GetEscaloesASEAno(level As LevelEnum) As List(Of String)
        Return GetAlunosDoAno(level).Select(Function(x) x.Matricula.EscalaoAse).Distinct().OrderBy(Function(x) x).ToList()
    End Function

End Class

''' <summary>
''' The support lessons of the year (apoios) and their reports.
''' </summary>
Public Class ApoiosWareHouse

    ''' <summary>The support a student has in a discipline, with its reports.</summary>
    Public Class Apoio
        Public Property NumeroProcesso As String
        Public Property Grupo As String
        Public Property Professor As String
        Public Property IDProfessor As Integer
        Public Property Disciplina As String
        Public Property Total As Integer
        Public Property ListaDeRelatorios As New List(Of RelatorioApoio)

        Public Sub New(numeroProcesso As String, grupo As String, professor As String, idProfessor As Integer, disciplina As String, total As Integer)
            Me.NumeroProcesso = numeroProcesso
            Me.Grupo = grupo
            Me.Professor = professor
            Me.IDProfessor = idProfessor
            Me.Disciplina = disciplina
            Me.Total = total
        End Sub
    End Class

    Public Class RelatorioApoio
        Public Property Data As Date
        Public Property Relatorio As String

        Public Sub New(data As Date, relatorio As String)
            Me.Data = data
            Me.Relatorio = relatorio
        End Sub
    End Class

    Public Property Apoios As List(Of Apoio)
    Public Property AulasDadasPorApoio As List(Of WareHouse.AulasApoio)
    Public Property AulasDadasPorApoioProfisional As List(Of WareHouse.AulasApoio)

End Class
