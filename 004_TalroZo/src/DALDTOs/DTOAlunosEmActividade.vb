' A flat record linking a student, a teacher, a class and a non-teaching activity. It adds the
' activity period and two integer counters, and holds data only.
Imports MilaLia.Core.Shared

Namespace DALDTOs
Public Class DTOAlunosEmActividade

    Public Property FK_Aluno As Integer
    Public Property NumProcesso As Integer
    Public Property NomeAluno As String
    Public Property FK_Professor As Integer
    Public Property NomeProfessor As String
    Public Property FK_Turma As Integer
    Public Property FK_Ano As Integer
    Public Property Ano As String
    Public Property NomeTurma As String

    Public Property PK_ActividadeNaoLetiva As Integer
    Public Property NomeActividade As String

    ''' <summary>
    ''' Inicio and Termo are stored as text rather than dates, so sorting or comparing periods needs
    ''' parsing first.
    ''' </summary>
    Public Property Inicio As String
    Public Property Termo As String
    Public Property PK_ActividadeNaoLetivaProfessor As Integer

    Public Property TDadas As Integer

    Public Property TFaltas As Integer

    Public Property Aplicacao As AppItem


End Class
End Namespace
