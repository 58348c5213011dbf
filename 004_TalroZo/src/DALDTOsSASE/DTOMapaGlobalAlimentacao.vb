' Groups the three food-service analyses Refeitorio, Bufete and Leite. DTOMapaGlobal fills them
' from dictionary keys 5, 6 and 7. The constructor only stores them.
Namespace DALDTOsSASE
Public Class DTOMapaGlobalAlimentacao

	Public Property Refeitorio As DTOAnaliseFinanceiraGlobalMisi

	Public Property Bufete As DTOAnaliseFinanceiraGlobalMisi

	Public Property Leite As DTOAnaliseFinanceiraGlobalMisi

	Public Sub New(ByVal refeitorio As DTOAnaliseFinanceiraGlobalMisi, ByVal bufete As DTOAnaliseFinanceiraGlobalMisi, ByVal leite As DTOAnaliseFinanceiraGlobalMisi)
		_Refeitorio = refeitorio
		_Bufete = bufete
		_Leite = leite
	End Sub

End Class
End Namespace
