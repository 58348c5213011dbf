' Contract for summary checks: ValidaEscritaDeSumario returns a DTOSumariosComValidacao, the type
' ValidaGravacaoDeSumario accepts and returns.
Imports TalroZo.DALDTOs

Namespace GLOBAL_.Helpers.Sumarios
	Public Interface ISumariosHelper

		Function ValidaEscritaDeSumario(horario As DTOHorarioDocenteConjunto) As DTOSumariosComValidacao

		Function ValidaGravacaoDeSumario(sumario As DTOSumariosComValidacao) As DTOSumariosComValidacao

	End Interface
End Namespace
