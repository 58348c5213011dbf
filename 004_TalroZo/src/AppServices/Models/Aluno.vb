' Plain data models for students, holding no logic. Aluno carries identity and personal data.
' AlunoMatricula adds enrolment, status, level, year-in-class and absence data, and can be used
' wherever an Aluno is expected.
Imports System.ComponentModel.DataAnnotations
Imports TalroZo.Models
Imports TalroZo.DALDTOs

Namespace AppServices.Models

    Public Class Aluno
        Public Property IdAluno As Integer

        Public Property Nome As String

        Public Property NomeReduzido As String
        ''' <summary>
        ''' Idade is stored separately from DataNascimento, and nothing here recomputes one from the
        ''' other.
        ''' </summary>
        Public Property DataNascimento As Date
        Public Property NumeroProcesso As Integer
        Public Property Idade As Integer
    End Class

    Public Class AlunoMatricula
        Inherits Aluno
        Public Property IdMatricula As Integer
        Public Property NumeroOrdem As Integer
        Public Property DataMatricula As String
        Public Property IdSituacao As Integer
        Public Property Situacao As String
        Public Property DataSituacao As String
        Public Property IdNivel As Integer
        Public Property Nivel As String
        Public Property IdAnoNaTurma As Integer
        Public Property AnoNaTurma As String
        ''' <summary>
        ''' PercentagemFaltas, TotalFaltas and TipoPercentagemFaltas are set independently; the
        ''' model does not derive or check one against another.
        ''' </summary>
        Public Property PercentagemFaltas As Double
        Public Property TotalFaltas As Integer
        ''' <summary>
        ''' MaiorDeIdade is its own flag and is not computed from Idade in this class.
        ''' </summary>
        Public Property MaiorDeIdade As Boolean
        Public Property TipoPercentagemFaltas As TipoPercentagemFaltas

        Public Property Foto As String

    End Class


End Namespace
