' Contract for a class grade sheet: lists subjects and students with grades per term, computes an
' averbamento result for one student, and saves edited grades with user and IP.
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarDal.DataStructSecundario.Diplomas
Imports TalroZo.DALDTOs
Namespace MenuPauta
	Public Interface IPauta

		Function DaListaDisciplinasTurma(idTurma As Integer) As List(Of DTODisciplinaPauta)

		Function DaListaAlunosComAvaliacoes(idTurma As Integer, periodo As Integer, anoLectivo As Integer) As List(Of DTOAlunosPauta)

		Function CalculoAverbamento(aluno As DTOAlunosPauta) As DTOResultadoAverbamentos

		Sub SaveAlteracoesNotas(alunos As List(Of DTOAlunosPauta), periodo As Integer, user As String, ip As String)

	End Interface
End Namespace
