Namespace DALDTOs

''' <summary>
''' A student of an adult-education (EFA) class in the initial assessment: the enrolment and the
''' subjects the student has modules in (the technological training is subject -1).
''' </summary>
Public Class DTOAlunoInicial
    Public Property IdAluno As Integer
    Public Property Aluno As String
    Public Property Processo As Integer
    Public Property IdMatricula As Integer
    Public Property IdTurma As Integer
    Public Property Ordem As Integer
    Public Property IdSituacao As Integer
    Public Property Situacao As String
    Public Property Disciplinas As List(Of DTODisciplinaAlunoInicial)
End Class

''' <summary>A subject of a student with its modules; Carga is the sum of the modules' hours.</summary>
Public Class DTODisciplinaAlunoInicial
    Public Property Pk_Disciplina As Integer
    Public Property Disciplina As String
    Public Property Profissional As Boolean
    Public Property Carga As Integer
    Public Property Modulos As List(Of DTOModuloAlunoInicial)
End Class

''' <summary>A module of a student (IdModulo: the class's module) with its hours and absences.</summary>
Public Class DTOModuloAlunoInicial
    Public Property IdModulo As Integer
    Public Property CodModulo As String
    Public Property Modulo As String
    Public Property Carga As Integer
    Public Property Faltas As List(Of DTOFaltaAlunoInicial)
End Class

''' <summary>
''' A student's absence in a lesson of the class: the time missed (Ausencia, "hh:mm") of the
''' lesson's length (Duracao), its subject and module, and whether it was justified or made up.
''' </summary>
Public Class DTOFaltaAlunoInicial
    Public Property IdAusencia As Integer
    Public Property IdAluno As Integer
    Public Property IdDisciplina As Integer
    Public Property IdModulo As Integer
    Public Property Data As Date
    Public Property Hora As String
    Public Property Duracao As String
    Public Property DuracaoTS As TimeSpan
    Public Property Ausencia As String
    Public Property AusenciaTS As TimeSpan
    Public Property Justificada As Boolean
    Public Property Recuperada As Boolean
End Class

''' <summary>A student of the initial assessment by subject: the enrolment and its subjects.</summary>
Public Class DTOAlunoInicialPorDisciplina
    Public Property IdAluno As Integer
    Public Property Aluno As String
    Public Property Processo As Integer
    Public Property IdMatricula As Integer
    Public Property IdTurma As Integer
    Public Property Ordem As Integer
    Public Property IdSituacao As Integer
    Public Property Situacao As String
    Public Property Disciplinas As List(Of DTODisciplinaAlunoInicialPorDisciplina)
End Class

''' <summary>A subject of a student with its hours (Carga) and the student's absences in it.</summary>
Public Class DTODisciplinaAlunoInicialPorDisciplina
    Public Property Pk_Disciplina As Integer
    Public Property Disciplina As String
    Public Property Profissional As Boolean
    Public Property Carga As Double
    Public Property Faltas As List(Of DTOFaltaAlunoInicial)
End Class

End Namespace
