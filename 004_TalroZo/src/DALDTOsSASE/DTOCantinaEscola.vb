' Carries one school's canteen figures: the school name, integer canteen type and operating-day
' count, staff and per-meal cost averages as Double, and a DTORefeicoesEscola holding the meal
' lists. The constructor stores each argument as given.
Namespace DALDTOsSASE
Public Class DTOCantinaEscola

	Public Property Escola As String
	Public Property TipoCantina As Integer
	Public Property DiasFuncionamento As Integer
	Public Property MediaFuncionarios As Double
	Public Property CustoMedioRefeicao As Double
	Public Property RefeicoesEscola As DTORefeicoesEscola

	Public Sub New(ByVal nomeEscola As String, ByVal tipoDaCantina As Integer, ByVal nDiasFuncionamento As Integer, ByVal mediaFuncionarios As Double, ByVal custoDaRefeicao As Double, ByVal listaRefeicoes As DTORefeicoesEscola)
		_Escola = nomeEscola
		_TipoCantina = tipoDaCantina
		_DiasFuncionamento = nDiasFuncionamento
		_MediaFuncionarios = mediaFuncionarios
		_CustoMedioRefeicao = custoDaRefeicao
		' Only the reference is stored, so later changes to the caller's DTORefeicoesEscola show
		' through this object.
		_RefeicoesEscola = listaRefeicoes
	End Sub

End Class
End Namespace
