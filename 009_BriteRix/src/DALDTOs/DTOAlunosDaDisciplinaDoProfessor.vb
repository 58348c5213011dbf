' Holds one student of a teacher's subject with enrolment ids, class, year, absence totals and
' origin app. Every constructor ends in the fourteen-argument one: the thirteen-argument form adds
' AppItem.MilaLia, and the shift form passes zeros and then sets NumeroTurno.
' IdEncarregadoEducacao is set by no constructor.
Imports MilaLia.Core.[Shared]

Namespace DALDTOs
Partial Public Class DTOAlunosDaDisciplinaDoProfessor
    ''' <summary>
    ''' Both names share the As Integer clause, so NumOrdem and FK_Aluno are both Integer fields.
    ''' </summary>
    Public NumOrdem, FK_Aluno As Integer
    Public NomeAluno As String
    Public Idade As Integer
    Public Situacao As String
    Public Processo As Integer
    Public IDMatricula As Integer
    Public IDLinhaMatricula As Integer
    Public FK_Turma As Integer
    Public FK_Ano As Integer

    Public PercentagemFaltas As Double

    Public FK_SituacaoDaMatricula As Integer
    Public TotalFaltas As Double

    Public Property AplicacaoOrigem As AppItem
    Public Property IdEncarregadoEducacao As Integer

    ''' <summary>
    ''' Keeps callers that pass no origin working by defaulting AplicacaoOrigem to
    ''' AppItem.MilaLia.
    ''' </summary>
    Public Sub New(NumeroOrdemTurma As Integer, FKAluno As Integer, NomeDoAluno As String, IdadeAluno As Integer,
                   SituacaoMatricula As String, NumeroProcesso As Integer, PKMatricula As Integer, PKLinhaMatricula As Integer,
                   FKTurma As Integer, pkAno As Integer, percentagemFaltas As Double, fksituacaodamatricula As Integer, totalfaltas As Double)

        ' Me.New has to be the first statement in a constructor.
        Me.New(NumeroOrdemTurma, FKAluno, NomeDoAluno, IdadeAluno, SituacaoMatricula, NumeroProcesso, PKMatricula,
                 PKLinhaMatricula, FKTurma, pkAno, percentagemFaltas, fksituacaodamatricula, totalfaltas, AppItem.MilaLia)

    End Sub


    Public Sub New(NumeroOrdemTurma As Integer, FKAluno As Integer, NomeDoAluno As String, IdadeAluno As Integer, SituacaoMatricula As String,
                   NumeroProcesso As Integer, PKMatricula As Integer, PKLinhaMatricula As Integer, FKTurma As Integer,
                   pkAno As Integer, percentagemFaltas As Double, fksituacaodamatricula As Integer, totalfaltas As Double,
                   aplicacaoOrigem As AppItem)

        NumOrdem = NumeroOrdemTurma
        FK_Aluno = FKAluno
        NomeAluno = NomeDoAluno
        Idade = IdadeAluno
        Situacao = SituacaoMatricula
        Processo = NumeroProcesso
        IDMatricula = PKMatricula
        IDLinhaMatricula = PKLinhaMatricula
        FK_Turma = FKTurma
        FK_Ano = pkAno

        ' Me. is required because the parameters percentagemFaltas, totalfaltas and
        ' aplicacaoOrigem match these members case-insensitively.
        Me.PercentagemFaltas = percentagemFaltas
        FK_SituacaoDaMatricula = fksituacaodamatricula
        Me.TotalFaltas = totalfaltas
        Me.AplicacaoOrigem = aplicacaoOrigem
    End Sub

    ''' <summary>
    ''' Only the shift constructor assigns NumeroTurno; instances built otherwise keep 0.
    ''' </summary>
    Public NumeroTurno As Integer

    ''' <summary>A student of the subject with the shift he attends, as part 009 lists them.</summary>
    Public Sub New(NumeroOrdemTurma As Integer, FKAluno As Integer, NomeDoAluno As String, IdadeAluno As Integer, SituacaoMatricula As String,
                   NumeroProcesso As Integer, PKMatricula As Integer, PKLinhaMatricula As Integer, NumeroDoTurno As Integer)
        ' The five zeros fill FKTurma, pkAno, percentagemFaltas, fksituacaodamatricula and
        ' totalfaltas, and routing through the thirteen-argument form makes AplicacaoOrigem
        ' AppItem.MilaLia.
        Me.New(NumeroOrdemTurma, FKAluno, NomeDoAluno, IdadeAluno, SituacaoMatricula, NumeroProcesso, PKMatricula, PKLinhaMatricula, 0, 0, 0, 0, 0)
        NumeroTurno = NumeroDoTurno
    End Sub
End Class
End Namespace
