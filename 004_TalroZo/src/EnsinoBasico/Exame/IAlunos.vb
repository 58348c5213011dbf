' Contract for reading a student's identity, birth, family, origin and class fields from a String
' x, one getter per field, plus one setter. Every getter takes only x, so a caller passes the same
' value to each getter to assemble one student.
Namespace EnsinoBasico.Exame
	Public Interface IAlunos

		''' <summary>
		''' GetNumBI returns a String here, while IAluDiscip and IAluProva declare GetNumBI
		''' returning Integer; values moved between them need converting.
		''' </summary>
		Function GetNumBI(ByVal x As String) As String
		Function GetCheckBI(ByVal x As String) As String

		Function GetNumAndCheckBI(ByVal x As String) As String
		Function GetTipoBI(ByVal x As String) As String
		Function GetNome(ByVal x As String) As String
		Function GetDataNasc(ByVal x As String) As String
		Function GetSexo(ByVal x As String) As String
		Function GetTipoAluno(ByVal x As String) As String
		Function GetTurma(ByVal x As String) As String
		Function GetNumProcesso(ByVal x As String) As String
		Function GetNumAluno(ByVal x As String) As Integer
		Function GetNomePai(ByVal x As String) As String
		Function GetNomeMae(ByVal x As String) As String
		Function GetNaturalDistrito(ByVal x As String) As String
		Function GetNaturalConcelho(ByVal x As String) As String
		Function GetNaturalFreguesia(ByVal x As String) As String
		Function GetAcaoSocial(ByVal x As String) As String
		Function GetEscolaOrigem(ByVal x As String) As String
		''' <summary>
		''' SetNumProcesso is the only member taking more than x, and it reports its outcome as a
		''' String.
		''' </summary>
		Function SetNumProcesso(ByVal x As String, processo As String, bi As String) As String
		Function GetIsAlunoExterno(ByVal x As String) As Boolean
	End Interface
End Namespace
