' Holds the evaluation data attached to one DTODisciplinaPauta. The constructor fills the integer
' and string fields, while the exam notes, the NotasPossiveis dictionary and several flags get
' values only when set afterwards. Nothing here computes or validates values.
Imports System.Collections.Generic
Imports System.Web

Namespace MenuPauta
    Public Class DTODisciplinaPautaComAvaliacoes
        Public Property Disciplina As DTODisciplinaPauta
        Public Property FJ As Integer
        Public Property FI As Integer
        Public Property CF As String
        Public Property CIF As Integer
        Public Property EX As Integer
        Public Property NF As Integer
        Public Property AV As String
        Public Property IDAval As Integer
        Public Property IDSituacao As Integer
        Public Property ExameExterno As Boolean

        ''' <summary>
        ''' Both constructors start this at False and nothing in this class sets it to True, so any
        ''' change tracking depends on callers setting it.
        ''' </summary>
        Public Property IsDirty As Boolean

        Public Property NotaExame1 As String
        Public Property NotaExame2 As String

        Public Property NotasPossiveis As Dictionary(Of String, String)

        Public Property ExcluidaDeAvaliacao As Boolean

        Public Property CFMomentoAnterior1 As String

        Public Property CFMomentoAnterior2 As String

        Public Property NotaBloqueada As Boolean

        Public Property IdLMN As Integer

        ''' <summary>
        ''' The IdLinhaMatriculaNota argument is stored in IdLMN, while NotaExame1, NotaExame2,
        ''' NotasPossiveis and the remaining flags stay at their defaults.
        ''' </summary>
        Public Sub New(Disciplina As DTODisciplinaPauta, FJ As Integer, FI As Integer, CF As String, CIF As Integer, EX As Integer, NF As Integer, AV As String, IDAval As Integer, IDSituacao As Integer, ExameExterno As Boolean, IdLinhaMatriculaNota As Integer)
            Me.IsDirty = False
            Me.IdLMN = IdLinhaMatriculaNota
            Me.ExameExterno = ExameExterno
            Me.Disciplina = Disciplina
            Me.FJ = FJ
            Me.FI = FI
            Me.CF = CF
            Me.CIF = CIF
            Me.EX = EX
            Me.NF = NF
            Me.AV = AV
            Me.IDAval = IDAval
            Me.IDSituacao = IDSituacao
        End Sub

        Public Sub New()
            Me.IsDirty = False
        End Sub

    End Class
End Namespace
