' Summarises a student's accommodations in one discipline: the teacher name, the first signalling
' date, the last change date and the total count of accommodations.
Namespace DL54
    Public Class DL54_AlunoAcomodacoesDisciplina
        Public Property DadosAlunoEDisciplina As DadosAlunoDisciplina
        Public Property DataPrimeiraSinalizacao As Date
        Public Property DataUltimaAlteracao As Date
        Public Property Professor As String
        Public Property TotalAcomodacoes As Integer
        ''' <summary>
        ''' IsEnabled is typed Object and starts as a boxed False, so any value can be stored in it,
        ''' not only a Boolean.
        ''' </summary>
        Public Property IsEnabled As Object = False

        Public Sub New(dadosAlunoEDisciplina As DadosAlunoDisciplina, professor As String, primeiraData As Date, ultimaData As Date, total As Integer)
            Me.DadosAlunoEDisciplina = dadosAlunoEDisciplina
            Me.Professor = professor
            Me.DataPrimeiraSinalizacao = primeiraData
            Me.DataUltimaAlteracao = ultimaData
            Me.TotalAcomodacoes = total
        End Sub
    End Class

End Namespace
