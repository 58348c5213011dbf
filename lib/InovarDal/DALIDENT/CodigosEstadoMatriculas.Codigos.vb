Namespace DALIDENT
	Partial Public Class CodigosEstadoMatriculas

		' The enrolment state codes that MatriculaServiceNew.VerificaAnoParaMatricula returns (0: none applies);
		' valued in the order its checks list them, as no file gives the table's rows.
		Public Const AlunoNaoTemMedia As Integer = 1
		Public Const AlunoNaoPodeTransitarAoAno10 As Integer = 2
		Public Const AlunoNaoPodeTransitarAoAno11 As Integer = 3
		Public Const AlunoNaoPodeTransitarAoAno12 As Integer = 4

	End Class
End Namespace
