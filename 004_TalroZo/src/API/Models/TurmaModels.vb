Imports MilaLia.Core.Shared
Namespace API.Models
    Public Class DisciplinaBase
        Public Property Id As Integer
        Public Property Nome As String
        Public Property Abreviatura As String
    End Class
    ''' <summary>
    ''' Adds to the Id, Nome and Abreviatura inherited from DisciplinaBase the integer keys and
    ''' ordering fields that place the record within a class; being a subclass, it can be passed
    ''' wherever a DisciplinaBase is expected.
    ''' </summary>
    Public Class DisciplinaTurma
        Inherits DisciplinaBase
        Public Property Turno As Integer
        Public Property IdOfertaTurno As Integer
        Public Property Ordem As Integer
        Public Property IdGrupoOpcao As Integer
        Public Property IdTipo As Integer
    End Class
    ''' <summary>
    ''' Inicio and Fim are plain DateTime values and nothing here checks their order, so an entry
    ''' whose Fim precedes Inicio is not rejected by this type.
    ''' </summary>
    Public Class EventoHorario
        Public Property Id As Integer
        Public Property Descricao As String
        Public Property Info As String
        Public Property Inicio As DateTime
        Public Property Fim As DateTime
        Public Property CreatedOn As DateTime
    End Class
    ''' <summary>
    ''' Extends EventoHorario with integer links to a turma, a professor and a disciplina, and keeps
    ''' the disciplina name as text next to its id.
    ''' </summary>
    Public Class EventoAgenda
        Inherits EventoHorario
        Public Property IdTurma As Integer
        Public Property IdProfessor As Integer
        Public Property IdDisciplina As Integer
        Public Property Disciplina As String
    End Class
    ''' <summary>
    ''' Aplicacao and Permissoes are reference properties that stay Nothing unless whoever fills the
    ''' object sets them, so readers must check before using them.
    ''' </summary>
    Public Class TurmaSimples
        Public Property Id As Integer
        Public Property Turma As String
        Public Property Nome As String
        Public Property IdAno As Integer
        Public Property IdDiretorTurma As Integer
        Public Property IsDT As Boolean
        Public Property Aplicacao As AppItem
        Public Property NomeDT As String
        Public Property EmailDT As String
        Public Property AnoLetivo As Integer
        Public Property Permissoes As TurmaPermissoes
        Public Property NomeAno As String
    End Class
    ''' <summary>
    ''' Each flag is an independent Boolean that defaults to False, so a newly constructed instance
    ''' grants nothing until the values are assigned.
    ''' </summary>
    Public Class TurmaPermissoes
        Public Property Comportamentos As Boolean
        Public Property AcoesDisciplinares As Boolean
        Public Property MedidasCorretivas As Boolean
        Public Property PlanosRecuperacao As Boolean
        Public Property Atividades As Boolean
        Public Property RegistosDT As Boolean
        Public Property JustificarFaltas As Boolean
        Public Property ConsultarFaltas As Boolean
        Public Property HorarioTurma As Boolean
    End Class
End Namespace
