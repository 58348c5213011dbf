' Pairs a DTOAlunosPauta with a DTODisciplinaPautaComAvaliacoes and two integers, rIndex and
' cIndex, all stored by the constructor as given, with no checks, so Nothing is accepted for
' either object.
Imports System.Web

Namespace MenuPauta
    Public Class DTOAlunoPautaEDisciplina
        Public Property AlunoPauta As DTOAlunosPauta
        Public Property Disciplina As DTODisciplinaPautaComAvaliacoes
        Public Property rIndex As Integer
        Public Property cIndex As Integer

        Public Sub New(AlunoPauta As DTOAlunosPauta, Disciplina As DTODisciplinaPautaComAvaliacoes, rIndex As Integer, cIndex As Integer)
            Me.AlunoPauta = AlunoPauta
            Me.Disciplina = Disciplina
            Me.rIndex = rIndex
            Me.cIndex = cIndex
        End Sub
    End Class

End Namespace
