' Holds one timetable slot: its date, start and end times as text, the keys of the teacher, class,
' subject, room and related records, and their display names. The constructor copies each argument
' into an auto-property. Celula builds a label from subject and room, and DataInicio and DataTermo
' join Dia with the stored time text to give full DateTime values.
Namespace DALDTOs
Public Class DTOHorarioProfij

    Sub New(pkHorario As Integer, dia As Date, horainicio As String, horatermo As String, turno As Integer, grupo As String, _
            fkProfessor As Integer, fkTurma As Integer, fkDisciplina As Integer, fkGrupoOpcaoDisciplinar As Integer, fkActividadeNaoLectiva As Integer, fkSala As Integer, _
            disciplina As String, sala As String, fkOfertaTurno As Integer, fkOfertaCurricular As Integer, professor As String, actividade As String, disciplinaExtenso As String, _
            isModulo As Boolean)
        Me.PK_Horario = pkHorario
        ' .Date drops any time part, so DataInicio and DataTermo always join midnight of this day
        ' with the time text.
        Me.Dia = dia.Date
        Me.HoraInicio = horainicio
        Me.HoraTermo = horatermo
        Me.NumeroTurno = turno
        Me.GrupoApoio = grupo

        Me.FK_Professor = fkProfessor
        Me.FK_Turma = fkTurma
        Me.FK_Disciplina = fkDisciplina
        Me.FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.FK_ActividadeNaoLectiva = fkActividadeNaoLectiva
        Me.FK_Sala = fkSala
        Me.Sala = sala
        Me.Disciplina = disciplina
        Me.FK_OfertaTurno = fkOfertaTurno
        Me.FK_OfertaCurricular = fkOfertaCurricular
        Me.Professor = professor
        Me.Actividade = actividade
        Me.DisciplinaExtenso = disciplinaExtenso
        Me.IsModulo = isModulo
    End Sub

    Public Property PK_Horario() As Int32
    Public Property Dia() As Date
    Public Property HoraInicio() As String
    Public Property HoraTermo() As String
    Public Property NumeroTurno() As Int32
    Public Property GrupoApoio() As String

    Public Property FK_Professor() As Int32
    Public Property FK_Turma() As Int32
    Public Property FK_Disciplina() As Int32
    Public Property FK_GrupoOpcaoDisciplinar() As Int32
    Public Property FK_ActividadeNaoLectiva() As Int32
    Public Property FK_Sala() As Int32

    Public Property Professor() As String
    Public Property Disciplina() As String
    Public Property DisciplinaExtenso() As String
    Public Property Sala() As String

    Public Property FK_OfertaTurno() As Integer
    Public Property FK_OfertaCurricular() As Integer
    Public Property Actividade() As String
    Public Property IsModulo() As Boolean


    ''' <summary>
    ''' Formats as "subject (room)": Disciplina "Mat" with Sala "S1" gives "Mat (S1)", and a Nothing
    ''' value formats as empty text.
    ''' </summary>
    Public Function Celula() As String
        Dim carateristicas As String = "{0} ({1})"

        Return String.Format(carateristicas, Me.Disciplina, Sala)

    End Function

    Public Function DataInicio() As DateTime
        Dim data As String = MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(Me.Dia)
        ' DateTime.Parse reads the joined text with the current culture, so the helper's date text
        ' must match that culture's order. With HoraInicio "08:30" the result is Dia at 08:30, and
        ' text that is not a time throws FormatException.
        Return DateTime.Parse(data & " " & Me.HoraInicio)
    End Function

    Public Function DataTermo() As DateTime
        Dim data As String = MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(Me.Dia)
        Return DateTime.Parse(data & " " & Me.HoraTermo)
    End Function

    ''' <summary>
    ''' Each instance starts with its own empty list, so callers can add to it without a Nothing
    ''' check.
    ''' </summary>
    Public Property Agrupado() As New List(Of DTOHorarioAgrupado)
End Class

End Namespace
