' Holds a student count for one Ciclo and Escalao pair, both as integer ids. DTORefeicoesEscola
' keeps a list of these.
Namespace DALDTOsSASE
Public Class DTONumAlunos

	Public Property PorCicloEscalao As Integer
	Public Property Ciclo As Integer
	Public Property Escalao As Integer

	Public Sub New(ByVal nPorCicloEscalao As Integer, ByVal idCiclo As Integer, ByVal idEscalao As Integer)
		_PorCicloEscalao = nPorCicloEscalao
		_Ciclo = idCiclo
		_Escalao = idEscalao
	End Sub

End Class
End Namespace
