' Holds one student's row for an assessment proposal: enrolment and status data, identifiers,
' three yearly grade strings, flags, and a list of DTOPropostaAvaliacaoMomento items in
' Avaliacoes. The two long constructors share one path, with the shorter one forwarding every
' argument to the fuller one plus a fresh empty list. The parameterless constructor leaves every
' property at its default. Copy yields a shallow duplicate whose Avaliacoes list is the same
' object as the original's.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports GalmelioDataClasses
Imports TalroZo.GLOBAL_


Namespace Semestres

    Public Class DTOAlunoPropostaAvaliacao

        Public Property NumeroOrdem As Integer
        Public Property Processo As Integer
        Public Property Nome As String
        Public Property Situacao As String
        ''' <summary>
        ''' This date and DataSituacaoDaMatricula are kept as strings, so this class does no parsing
        ''' or format checking on them.
        ''' </summary>
        Public Property DataSituacao As String
        Public Property FK_LinhaMatricula As Integer
        Public Property FK_TipoAvaliacao As Integer
        Public Property FK_SituacaoDaMatricula As Integer
        Public Property SituacaoDaMatricula As String
        Public Property DataSituacaoDaMatricula As String
        Public Property FK_SituacaoDisciplina As Integer
        Public Property FK_Aluno As Integer
        ''' <summary>
        ''' The three grades are strings rather than numbers, and the full constructor routes each
        ''' one through UtilService.TryGetValue with an empty-string fallback argument before
        ''' storing it.
        ''' </summary>
        Public Property Nota10Ano As String
        Public Property Nota11Ano As String
        Public Property Nota12Ano As String
        Public Property NEE As Boolean
        Public Property FK_Disciplina As Integer
        Public Property FK_Ano As Integer
        Public Property PIEF As Boolean
        Public Property CurriculoAlternativo As Boolean
        Public Property CEI As Boolean
        ''' <summary>
        ''' The initializer runs before any constructor body, so the parameterless constructor ends
        ''' with an empty list. The full constructor replaces that list with its avals argument,
        ''' which leaves Avaliacoes as Nothing if Nothing is passed.
        ''' </summary>
        Public Property Avaliacoes As New List(Of DTOPropostaAvaliacaoMomento)
        Public Property IdMatricula As Integer
        Public Property FK_Turma As Integer
        Public Property Grau As Integer

        ''' <summary>
        ''' MemberwiseClone copies each property value as is. Scalars and strings are independent
        ''' afterwards, but Avaliacoes points to the same list, so adding or removing moments
        ''' through the copy also changes the original.
        ''' </summary>
        Public Function Copy() As DTOAlunoPropostaAvaliacao
            Return CType(Me.MemberwiseClone(), DTOAlunoPropostaAvaliacao)
        End Function

        ''' <summary>
        ''' Arguments are positional. Note that dataSituacaoMatricula comes after cei rather than
        ''' beside situacaoDaMatricula, and idMatricula, fkTurma and grau close the list, so callers
        ''' must follow this order exactly.
        ''' </summary>
        Public Sub New(ByVal numeroOrdem As Integer,
                       ByVal processo As Integer,
                       ByVal nome As String,
                       ByVal situacao As String,
                       ByVal dataSituacao As String,
                       ByVal fkLinhaMatricula As Integer,
                       ByVal fkTipoAvaliacao As Integer,
                       ByVal fkSituacaoDaMatricula As Integer,
                       ByVal situacaoDaMatricula As String,
                       ByVal fkSituacaoDisciplina As Integer,
                       ByVal fkAluno As Integer,
                       ByVal n10 As String,
                       ByVal n11 As String,
                       ByVal n12 As String,
                       ByVal nee As Boolean,
                       ByVal fkDisciplina As Integer,
                       ByVal fkAno As Integer,
                       ByVal pief As Boolean,
                       ByVal curriculoalternativo As Boolean,
                       ByVal cei As Boolean,
                       ByVal dataSituacaoMatricula As String,
                       ByVal idMatricula As Integer,
                       ByVal fkTurma As Integer,
                       ByVal grau As Integer
                       )
            ' Each call supplies its own new list, so instances built through this constructor
            ' never share Avaliacoes with each other.
            Me.New(numeroOrdem,
                   processo,
                   nome,
                   situacao,
                   dataSituacao,
                   fkLinhaMatricula,
                   fkTipoAvaliacao,
                   fkSituacaoDaMatricula,
                   situacaoDaMatricula,
                   fkSituacaoDisciplina,
                   fkAluno,
                   n10,
                   n11,
                   n12,
                   nee,
                   fkDisciplina,
                   fkAno,
                   pief,
                   curriculoalternativo,
                   cei,
                   dataSituacaoMatricula,
                   idMatricula,
                   fkTurma,
                   grau,
                   New List(Of DTOPropostaAvaliacaoMomento))
        End Sub

        Public Sub New(ByVal numeroOrdem As Integer,
                       ByVal processo As Integer,
                       ByVal nome As String,
                       ByVal situacao As String,
                       ByVal dataSituacao As String,
                       ByVal fkLinhaMatricula As Integer,
                       ByVal fkTipoAvaliacao As Integer,
                       ByVal fkSituacaoDaMatricula As Integer,
                       ByVal situacaoDaMatricula As String,
                       ByVal fkSituacaoDisciplina As Integer,
                       ByVal fkAluno As Integer,
                       ByVal n10 As String,
                       ByVal n11 As String,
                       ByVal n12 As String,
                       ByVal nee As Boolean,
                       ByVal fkDisciplina As Integer,
                       ByVal fkAno As Integer,
                       ByVal pief As Boolean,
                       ByVal curriculoalternativo As Boolean,
                       ByVal cei As Boolean,
                       ByVal dataSituacaoMatricula As String,
                       ByVal idMatricula As Integer,
                       ByVal fkTurma As Integer,
                       ByVal grau As Integer,
                       ByVal avals As List(Of DTOPropostaAvaliacaoMomento))

            ' Each property is assigned straight from its parameter, and only the three grades
            ' pass through a helper.
            Me.NumeroOrdem = numeroOrdem
            Me.Processo = processo
            Me.Nome = nome
            Me.Situacao = situacao
            Me.DataSituacao = dataSituacao
            Me.FK_LinhaMatricula = fkLinhaMatricula
            Me.FK_TipoAvaliacao = fkTipoAvaliacao
            Me.FK_SituacaoDaMatricula = fkSituacaoDaMatricula
            Me.SituacaoDaMatricula = situacaoDaMatricula
            Me.FK_SituacaoDisciplina = fkSituacaoDisciplina
            Me.FK_Aluno = fkAluno
            ' A separate UtilService instance is created for each grade, and the stored value is
            ' whatever TryGetValue returns for the input with "" as its fallback.
            Me.Nota10Ano = New UtilService().TryGetValue(Of String)(n10, "")
            Me.Nota11Ano = New UtilService().TryGetValue(Of String)(n11, "")
            Me.Nota12Ano = New UtilService().TryGetValue(Of String)(n12, "")
            Me.NEE = nee
            Me.FK_Disciplina = fkDisciplina
            Me.FK_Ano = fkAno
            Me.PIEF = pief
            Me.CurriculoAlternativo = curriculoalternativo
            Me.CEI = cei
            Me.DataSituacaoDaMatricula = dataSituacaoMatricula
            Me.IdMatricula = idMatricula
            ' The caller's list is stored by reference, not copied, so later changes the caller
            ' makes to avals show up in this object.
            Me.Avaliacoes = avals
            Me.FK_Turma = fkTurma
            Me.Grau = grau
        End Sub

        ''' <summary>
        ''' Leaves integers at 0, strings at Nothing, flags at False, and Avaliacoes as the empty
        ''' list from its initializer.
        ''' </summary>
        Public Sub New()

        End Sub

    End Class

End Namespace
