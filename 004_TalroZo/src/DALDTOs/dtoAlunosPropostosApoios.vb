' Represents one enrolled student listed for a support proposal, carrying class order number, age,
' enrolment status, process number, enrolment and enrolment-line keys, class, year and a matrix
' key. The constructor copies each argument into a property, and the matrix key goes straight into
' the private backing field.
Imports System.Web

Namespace DALDTOs
Public Class dtoAlunosPropostosApoios


    Public Property NumOrdem As Integer
    Public Property FK_Aluno As Integer
    Public Property NomeAluno As String
    Public Property Idade As Integer
    Public Property Situacao As String
    Public Property Processo As Integer
    Public Property IDMatricula As Integer
    Public Property IDLinhaMatricula As Integer
    Public Property FK_Turma As Integer
    Public Property FK_Ano As Integer

    Private _pk_Matriz As Integer
    Public Property pk_Matriz As Integer
        Get
            Return 99 'numero magico
        End Get
        Set(value As Integer)
            _pk_Matriz = value
        End Set
    End Property

    ''' <summary>
    ''' Parameter names differ from the properties they fill: NumeroOrdemTurma sets NumOrdem,
    ''' PKMatricula sets IDMatricula and pkAno sets FK_Ano.
    ''' </summary>
    Public Sub New(NumeroOrdemTurma As Integer, FKAluno As Integer, NomeDoAluno As String, IdadeAluno As Integer, SituacaoMatricula As String, NumeroProcesso As Integer, PKMatricula As Integer, PKLinhaMatricula As Integer, FKTurma As Integer, pkAno As Integer, pkMatriz As Integer)

        Me.NumOrdem = NumeroOrdemTurma
        Me.FK_Aluno = FKAluno
        Me.NomeAluno = NomeDoAluno
        Me.Idade = IdadeAluno
        Me.Situacao = SituacaoMatricula
        Me.Processo = NumeroProcesso
        Me.IDMatricula = PKMatricula
        Me.IDLinhaMatricula = PKLinhaMatricula
        Me.FK_Turma = FKTurma
        Me.FK_Ano = pkAno
        Me._pk_Matriz = pkMatriz
    End Sub
End Class
End Namespace
