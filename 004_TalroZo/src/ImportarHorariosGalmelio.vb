''' <summary>
''' A vocational class's subject (and shift) as the timetable import lists it, beside
''' DisciplinasGalmelioImportarHorarios: the label is built the same way.
''' </summary>
Public Class DisciplinasGalmelioImportarHorariosProfissional
    Property IDDisciplina As Integer
    Property Disciplina As String
    Property IDGrupo As Integer
    Property Turno As Integer
    Property TemMaisQueUmturno As Boolean
    Property TipoDisciplina As Integer

    Public Sub New(idDisciplina As Integer, disciplina As String, idGrupo As Integer, turno As Integer, temMaisQueUmturno As Boolean, tipoDisciplina As Integer)
        Me.IDDisciplina = idDisciplina
        Me.Disciplina = disciplina
        Me.IDGrupo = idGrupo
        Me.Turno = turno
        Me.TemMaisQueUmturno = temMaisQueUmturno
        Me.TipoDisciplina = tipoDisciplina
    End Sub

    ''' <summary>
    ''' "Subject - (Turno n)", or "- (Todos os turnos)" for shift 0, when the subject has more than
    ''' one shift; the name alone otherwise.
    ''' </summary>
    Public Function AgregaPropriadades() As String
        Dim r = Me.Disciplina & " "
        If Me.TemMaisQueUmturno Then
            r &= If(Me.Turno <> 0, " - (Turno " & Me.Turno & ")", " - (Todos os turnos)")
        End If
        Return r
    End Function
End Class

''' <summary>
''' A teacher's support lessons of one subject and group, as the timetable import lists them.
''' </summary>
Public Class ApoiosGalmelioImportarHorarios
    Property IDProfessor As Integer
    Property IDDisciplina As Integer
    Property Disciplina As String
    Property GrupoApoio As String
    Property TipoTurma As TipoTurma
End Class
