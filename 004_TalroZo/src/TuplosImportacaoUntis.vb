' The pairings and lessons the Untis timetable import (IImportUntisData) keeps, fixed once built as
' TuploCargoTurma is: the In strings are the keys of the imported file, the Out integers the local ids
' they are linked to (the members follow the interface's Associar* parameters).

Public Structure TuploSala
    Public ReadOnly SalaIn As String
    Public ReadOnly SalaOut As Integer
    Public Sub New(ByVal salaIn As String, ByVal salaOut As Integer)
        Me.SalaIn = salaIn
        Me.SalaOut = salaOut
    End Sub
End Structure

Public Structure TuploProfessor
    ''' <summary>The teacher's key in the file, or the NIF.</summary>
    Public ReadOnly ProfessorInOuNif As String
    Public ReadOnly ProfessorOut As Integer
    Public Sub New(ByVal professorInOuNif As String, ByVal professorOut As Integer)
        Me.ProfessorInOuNif = professorInOuNif
        Me.ProfessorOut = professorOut
    End Sub
End Structure

Public Structure TuploTurma
    Public ReadOnly TurmaIn As String
    Public ReadOnly Tipo As Integer
    Public ReadOnly TurmaOut As Integer
    Public Sub New(ByVal turmaIn As String, ByVal tipo As Integer, ByVal turmaOut As Integer)
        Me.TurmaIn = turmaIn
        Me.Tipo = tipo
        Me.TurmaOut = turmaOut
    End Sub
End Structure

Public Structure TuploTurmaDisciplinaTurno
    Public ReadOnly TurmaIn As String
    Public ReadOnly DisciplinaIn As String
    Public ReadOnly DisciplinaOut As Integer
    Public ReadOnly Grupo As Integer
    Public ReadOnly Turno As Integer
    Public ReadOnly Tipo As Integer
    Public ReadOnly TipoTurma As TipoTurma
    Public Sub New(ByVal turmaIn As String, ByVal disciplinaIn As String, ByVal disciplinaOut As Integer, ByVal grupo As Integer, ByVal turno As Integer, ByVal tipo As Integer, ByVal tipoTurma As TipoTurma)
        Me.TurmaIn = turmaIn
        Me.DisciplinaIn = disciplinaIn
        Me.DisciplinaOut = disciplinaOut
        Me.Grupo = grupo
        Me.Turno = turno
        Me.Tipo = tipo
        Me.TipoTurma = tipoTurma
    End Sub
End Structure

''' <summary>An imported lesson: class, subject, teacher and room keys on a weekday's lesson period.</summary>
Public Structure TuploAula
    Public ReadOnly TurmaIn As String
    Public ReadOnly DisciplinaIn As String
    Public ReadOnly ProfessorInOuNif As String
    Public ReadOnly SalaIn As String
    Public ReadOnly DiaSemana As Integer
    Public ReadOnly Tempo As Integer
    Public Sub New(ByVal turmaIn As String, ByVal disciplinaIn As String, ByVal professorInOuNif As String, ByVal salaIn As String, ByVal diaSemana As Integer, ByVal tempo As Integer)
        Me.TurmaIn = turmaIn
        Me.DisciplinaIn = disciplinaIn
        Me.ProfessorInOuNif = professorInOuNif
        Me.SalaIn = salaIn
        Me.DiaSemana = diaSemana
        Me.Tempo = tempo
    End Sub
End Structure

''' <summary>An imported duty lesson: class, duty, teacher and room keys on a weekday's lesson period.</summary>
Public Structure TuploAulaCargo
    Public ReadOnly TurmaIn As String
    Public ReadOnly CargoIn As String
    Public ReadOnly ProfessorInOuNif As String
    Public ReadOnly SalaIn As String
    Public ReadOnly DiaSemana As Integer
    Public ReadOnly Tempo As Integer
    Public Sub New(ByVal turmaIn As String, ByVal cargoIn As String, ByVal professorInOuNif As String, ByVal salaIn As String, ByVal diaSemana As Integer, ByVal tempo As Integer)
        Me.TurmaIn = turmaIn
        Me.CargoIn = cargoIn
        Me.ProfessorInOuNif = professorInOuNif
        Me.SalaIn = salaIn
        Me.DiaSemana = diaSemana
        Me.Tempo = tempo
    End Sub
End Structure

''' <summary>An imported support lesson of a teacher: class, subject and group on a weekday's lesson period.</summary>
Public Structure TuploApoio
    Public ReadOnly ProfessorInOuNif As String
    Public ReadOnly TurmaIn As String
    Public ReadOnly DisciplinaIn As String
    Public ReadOnly Grupo As String
    Public ReadOnly DiaSemana As Integer
    Public ReadOnly Tempo As Integer
    Public Sub New(ByVal professorInOuNif As String, ByVal turmaIn As String, ByVal disciplinaIn As String, ByVal grupo As String, ByVal diaSemana As Integer, ByVal tempo As Integer)
        Me.ProfessorInOuNif = professorInOuNif
        Me.TurmaIn = turmaIn
        Me.DisciplinaIn = disciplinaIn
        Me.Grupo = grupo
        Me.DiaSemana = diaSemana
        Me.Tempo = tempo
    End Sub
End Structure
