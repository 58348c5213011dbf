' Contract for office letters: builds a DataTable of schools and classes for a year, lists a
' class's students, records a sent letter and loads students and guardians from ID lists.
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsProfissional
Imports InovarDal
Imports InovarDal.DALIDENT

Namespace OFICIOS


	Public Interface IBDConOficios

		Function ConstroiDTEscolaTurma(anoLectivo As Integer) As DataTable
		Function DaListaAlunosTurma(idturma As Integer) As List(Of DTOAlunoOficios)
		Sub GravaRegistoEnvioOficio(registooficio As RegistoOficio)
		Function DaListaIdentCollection(lids As List(Of Integer)) As List(Of IdentAluno)
		Function DaListaEECollection(lids As List(Of Integer)) As List(Of EncarregadoEducacao)
	End Interface

End Namespace
