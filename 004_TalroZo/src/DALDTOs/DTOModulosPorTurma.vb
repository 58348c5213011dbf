' Carries one module entry's identifiers and display values, all supplied at construction, with no
' validation or behaviour beyond storing them.
Namespace DALDTOs
Public Class DTOModulosPorTurma

    Public Property Pk_ModuloTurma As Integer
    Public Property Pk_ProfessorModulo As Integer
    Public Property Fk_Modulo As Integer
    Public Property Modulo As String
    Public Property Turno As Integer
    Public Property Horas As String
    Public Property Tempos As Integer
    Public Property Professor As String
    Public Property Tipo As String
    Public Property FK_Disciplina As Integer

    ''' <summary>
    ''' Arguments are positional, and two are renamed on the way in: TipoModulo fills Tipo and
    ''' idDisciplina fills FK_Disciplina. Horas is kept as text while Tempos is numeric, so callers
    ''' convert as needed.
    ''' </summary>
    Public Sub New(Pk_ModuloTurma As Integer, Pk_ProfessorModulo As Integer, Fk_Modulo As Integer, Modulo As String, Turno As Integer, Horas As String, Tempos As Integer, Professor As String, TipoModulo As String, idDisciplina As Integer)
        FK_Disciplina = idDisciplina
        Me.Pk_ModuloTurma = Pk_ModuloTurma
        Me.Pk_ProfessorModulo = Pk_ProfessorModulo
        Me.Fk_Modulo = Fk_Modulo
        Me.Modulo = Modulo
        Me.Turno = Turno
        Me.Horas = Horas
        Me.Tempos = Tempos
        Me.Professor = Professor
        Tipo = TipoModulo
    End Sub

End Class

End Namespace
