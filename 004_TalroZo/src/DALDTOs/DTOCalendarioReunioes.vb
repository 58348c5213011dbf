' Describes one scheduled meeting: the date and times as text, the room, the class, the presiding
' and secretary professors (each as a key plus a name), a moment key and a closed flag. All are
' auto-implemented properties filled by one constructor, so each key travels with its display
' name.
Namespace DALDTOs
    Public Class DTOCalendarioReunioes

        Public Property PK_CalendarioReunioes As Integer

        ''' <summary>
        ''' Date and hours are strings, so comparing them orders text, not times.
        ''' </summary>
        Public Property Data As String

        Public Property HoraInicio As String

        Public Property HoraTermo As String

        Public Property FK_Sala As Integer

        Public Property Sala As String

        Public Property FK_Turma As Integer

        Public Property Turma As String

        Public Property FK_ProfessorPresidente As Integer

        Public Property Nome_ProfessorPresidente As String

        Public Property FK_ProfessorSecretario As Integer

        Public Property Nome_ProfessorSecretario As String

        Public Property FkMomento As Integer

        ''' <summary>
        ''' Closed flag; nothing in this type blocks changes to a meeting once it is set.
        ''' </summary>
        Public Property Encerrada As Boolean

        ''' <summary>
        ''' Fourteen positional arguments in declaration order; the moment key is passed as
        ''' pkMomento and ends up in FkMomento, and neighbouring integer keys (room, class,
        ''' presiding, secretary) can be swapped without a compile error.
        ''' </summary>
        Public Sub New(pkCalendarioReunioes As Integer,
                       data As String,
                       horaInicio As String,
                       horaTermo As String,
                       fkSala As Integer,
                       sala As String,
                       fkTurma As Integer,
                       turma As String,
                       fkProfessorPresidente As Integer,
                       professorPresidente As String,
                       fkProfessorSecretario As Integer,
                       professorSecretario As String,
                       pkMomento As Integer,
                       encerrada As Boolean)
            Me.PK_CalendarioReunioes = pkCalendarioReunioes
            Me.Data = data
            Me.HoraInicio = horaInicio
            Me.HoraTermo = horaTermo
            Me.FK_Sala = fkSala
            Me.Sala() = sala
            Me.FK_Turma = fkTurma
            Me.Turma() = turma
            Me.FK_ProfessorPresidente() = fkProfessorPresidente
            Me.Nome_ProfessorPresidente() = professorPresidente
            Me.FK_ProfessorSecretario() = fkProfessorSecretario
            Me.Nome_ProfessorSecretario() = professorSecretario
            Me.FkMomento = pkMomento
            Me.Encerrada = encerrada
        End Sub

    End Class

End Namespace
