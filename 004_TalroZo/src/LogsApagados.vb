' Plain data holders describing removed timetable entries over an Inicio–Termo span: one for a
' class and subject, one for a class's non-teaching activity with a teacher, and one for a
' teacher.
Imports System.Web
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Web.Logging

Public Class LogApagarHorarioTurma
    Public Property PK_Turma As Integer
    Public Property PK_Disciplina As Integer
    Public Property Inicio As Date
    Public Property Termo As Date
    ''' <summary>
    ''' Only the class-and-subject variant records the application.
    ''' </summary>
    Public Property Aplicacao As AppItem
End Class

Public Class LogApagarHorarioTurmaCargo
    Public Property PK_Turma As Integer
    Public Property PK_AtividadeNaoLetiva As Integer
    Public Property PK_Professor As Integer
    Public Property Inicio As Date
    Public Property Termo As Date
End Class

Public Class LogApagarHorarioDocente
    Public Property PK_Professor As Integer
    Public Property Inicio As Date
    Public Property Termo As Date
End Class
