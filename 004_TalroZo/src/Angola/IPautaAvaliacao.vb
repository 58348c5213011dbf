' Lists and saves per-student rows of PautaAvaliacao.AvaliacaoAluno for a turmaId and periodo.
' Gravar also records the professor, user and ip.
Namespace Angola
    Public Interface IPautaAvaliacao
        Function Listar(turmaId As Integer, periodo As Integer) As List(Of PautaAvaliacao.AvaliacaoAluno)
        Sub Gravar(turmaId As Integer, periodo As Integer, professorId As Integer, notas As List(Of PautaAvaliacao.AvaliacaoAluno), user As String, ip As String)
    End Interface
End Namespace
