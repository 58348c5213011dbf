''' <summary>
''' Bundles one addendum with its students and summary data. Alunos starts empty.
''' </summary>
Public Class SumarioAdendaComAlunosDTO
    Public Property Adenda As SumarioAdendaDTO
    Public Property Alunos As New List(Of AlunoSumarioAdendaDTO)
    Public Property DadosSumario As DadosSumario

End Class
