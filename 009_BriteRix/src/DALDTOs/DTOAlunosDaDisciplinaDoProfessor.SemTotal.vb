Namespace DALDTOs
    Partial Public Class DTOAlunosDaDisciplinaDoProfessor
        ''' <summary>As the thirteen-argument constructor, for a student whose absences are not totalled (total 0).</summary>
        Public Sub New(NumeroOrdemTurma As Integer, FKAluno As Integer, NomeDoAluno As String, IdadeAluno As Integer,
                       SituacaoMatricula As String, NumeroProcesso As Integer, PKMatricula As Integer, PKLinhaMatricula As Integer,
                       FKTurma As Integer, pkAno As Integer, percentagemFaltas As Double, fksituacaodamatricula As Integer)
            ' Delegates to the thirteen-argument constructor and passes 0 as the final argument,
            ' the absence total. Every other argument is passed through unchanged and in the same
            ' order.
            Me.New(NumeroOrdemTurma, FKAluno, NomeDoAluno, IdadeAluno, SituacaoMatricula, NumeroProcesso, PKMatricula,
                   PKLinhaMatricula, FKTurma, pkAno, percentagemFaltas, fksituacaodamatricula, 0)
        End Sub
    End Class
End Namespace
