''' <summary>
''' Immutable value that pairs turma and cargo strings with their integer counterparts plus a Tipo
''' code; the constructor sets every read-only field once.
''' </summary>
Public Structure TuploCargoTurma
    Public ReadOnly TurmaIn As String
    Public ReadOnly CargoIn As String
    Public ReadOnly TurmaOut As Integer
    Public ReadOnly CargoOut As Integer
    Public ReadOnly Tipo As Integer
    Public Sub New(ByVal turmaIn As String, ByVal cargoIn As String, ByVal turmaOut As Integer, ByVal cargoOut As Integer, tipo As Integer)
        Me.Tipo = tipo
        Me.TurmaIn = turmaIn
        Me.CargoIn = cargoIn
        Me.TurmaOut = turmaOut
        Me.CargoOut = cargoOut
    End Sub
End Structure
