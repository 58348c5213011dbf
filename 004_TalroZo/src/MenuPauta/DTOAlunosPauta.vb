' Carries one pauta entry for an aluno: its ids, Nome, Numero and NumOrdem, a set of Boolean
' flags, the averbamento state and a list of DTODisciplinaPautaComAvaliacoes entries. All members
' are plain read-write properties, so the code that builds the object fills them in, and nothing
' is validated or derived here. DTOResultadoAverbamentos is a separate holder that pairs a
' CalculoAverbSecundario.AverbFinalMatricula with a list of
' CalculoAverbSecundario.DTODisciplinaDaHabilitacao.
Imports System.Collections.Generic
Imports System.Web

Namespace MenuPauta
    Public Class DTOAlunosPauta
        Public Property IDAluno As Integer
        Public Property IDTurma As Integer
        Public Property Nome As String

        Public Property Numero As Integer

        Public Property IDAverbamento As Integer

        Public Property Disciplinas As List(Of DTODisciplinaPautaComAvaliacoes)

        Public Property NumOrdem As Integer

        Public Property CEI As Boolean

        Public Property IDMatricula As Integer
        Public Property IDNivel As Integer
        Public Property AnoLetivo As Integer
        Public Property NEE As Boolean
        Public Property PIEF As Boolean
        Public Property UNECA As Boolean
        Public Property CurriculoAlternativo As Boolean
        Public Property AdmitidoExameCasosEspeciais As Boolean
        Public Property Transita As Boolean
        Public Property ReprovacoesNoAnoEscolar As String

        Public Property MostraNotas As Boolean

        Public Property AverbamentosPossiveis As Data.DataTable

        Public Property Averbamento As String

        Public Property AverbamentoComSituacaoIncorreta As Boolean

        Public Property AverbamentoBloqueado As Boolean

        ''' <summary>
        ''' Sets only the eight parameters, and every other property keeps its default (0, False or
        ''' Nothing) until assigned afterwards. Disciplinas keeps the caller's list reference, not a
        ''' copy.
        ''' </summary>
        Public Sub New(IDAluno As Integer, IDTurma As Integer, Nome As String, Numero As Integer, IDAverbamento As Integer, Disciplinas As List(Of DTODisciplinaPautaComAvaliacoes), NumOrdem As Integer, CEI As Boolean)
            Me.IDAverbamento = IDAverbamento
            Me.IDAluno = IDAluno
            Me.IDTurma = IDTurma
            Me.Nome = Nome
            Me.Numero = Numero
            Me.Disciplinas = Disciplinas
            Me.NumOrdem = NumOrdem
            Me.CEI = CEI
        End Sub

        ''' <summary>
        ''' Leaves every property at its default, including Disciplinas as Nothing, so a list must
        ''' be assigned before anything is added to it.
        ''' </summary>
        Public Sub New()
        End Sub

    End Class

    Public Class DTOResultadoAverbamentos
        Public Property AverbamentoFinal As CalculoAverbSecundario.AverbFinalMatricula
        Public Property ListaDisciplinas As List(Of CalculoAverbSecundario.DTODisciplinaDaHabilitacao)

        Public Sub New(AverbamentoFinal As CalculoAverbSecundario.AverbFinalMatricula, ListaDisciplinas As List(Of CalculoAverbSecundario.DTODisciplinaDaHabilitacao))
            Me.AverbamentoFinal = AverbamentoFinal
            Me.ListaDisciplinas = ListaDisciplinas
        End Sub

    End Class
End Namespace
