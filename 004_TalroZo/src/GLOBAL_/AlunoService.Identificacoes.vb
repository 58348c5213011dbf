Imports InovarDal

Namespace GLOBAL_
Partial Public Class AlunoService

    ''' <summary>A student's identification as lists show it.</summary>
    Public Class IdentificacaoAluno
        Public Property Pk_Aluno As Integer
        Public Property NumeroProcesso As Integer
        Public Property Nome As String
    End Class

    ''' <summary>The identification of each of the students given that exists.</summary>
    Public Function LerIdentificacoes(pksAlunos As List(Of Integer)) As List(Of IdentificacaoAluno)
        ' A Nothing or empty list returns a new empty list without querying.
        If pksAlunos Is Nothing OrElse pksAlunos.Count = 0 Then Return New List(Of IdentificacaoAluno)
        ' Distinct stops repeated ids from repeating in the IN filter, and students with no row
        ' have no entry.
        Return New DALIDENT.IdentAlunoCollection().Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, pksAlunos.Distinct().ToList()).Load().
            Select(Function(a) New IdentificacaoAluno With {.Pk_Aluno = a.Pk_IdentAluno, .NumeroProcesso = a.NumeroProcesso, .Nome = a.Nome}).ToList()
    End Function

End Class
End Namespace
