' Grouped timetable entry for a professor. The constructor sets only the keys and the name, so
' Inicio and Termo stay at their default Date value until PreencheProf or PreencheProfProfissional
' fills them. Each of those methods replaces a different key and leaves the other one as it was.
' Eliminar is never set here, so it stays False unless a caller changes it.
Namespace DALDTOs
Public Class DTOHorarioAgrupado

    Public Property PK_Horario As Integer
    Public Property FK_Professor As Integer
    Public Property Professor As String
    Public Property FK_OfertaProfessor As Integer
    Public Property PK_ProfessorTurno As Integer
    Public Property Inicio As Date
    Public Property Termo As Date
    Public Property Eliminar As Boolean

    ''' <summary>
    ''' When pkProfessorTurno is left out it stays 0, until PreencheProfProfissional supplies a
    ''' value.
    ''' </summary>
    Public Sub New(pkHorario As Integer, fkProfessor As Integer, fkOfertaProfessor As Integer, professor As String, Optional pkProfessorTurno As Integer = 0)
        PK_Horario = pkHorario
        FK_Professor = fkProfessor
        FK_OfertaProfessor = fkOfertaProfessor
        Me.Professor = professor
        PK_ProfessorTurno = pkProfessorTurno
    End Sub

    ''' <summary>
    ''' Overwrites the FK_OfertaProfessor value given to the constructor.
    ''' </summary>
    Public Sub PreencheProf(fkOfertaProfessor As Integer, inicio As Date, termo As Date)
        FK_OfertaProfessor = fkOfertaProfessor
        Me.Inicio = inicio
        Me.Termo = termo
    End Sub

    Public Sub PreencheProfProfissional(pkProfessorTurno As Integer, inicio As Date, termo As Date)
        PK_ProfessorTurno = pkProfessorTurno
        Me.Inicio = inicio
        Me.Termo = termo
    End Sub
End Class
End Namespace
