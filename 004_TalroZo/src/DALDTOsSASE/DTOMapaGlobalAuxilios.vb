' Groups four auxílios analyses, which DTOMapaGlobal fills from dictionary keys 1 to 4. The
' constructor only stores the given objects.
Namespace DALDTOsSASE
Public Class DTOMapaGlobalAuxilios

	''' <summary>
	''' After construction, DTOMapaGlobal adds keys 12 to 14 onto this entry, so its totals can
	''' exceed key 1 alone.
	''' </summary>
	Public Property CB23_Sec As DTOAnaliseFinanceiraGlobalMisi

	Public Property Deficientes As DTOAnaliseFinanceiraGlobalMisi

	Public Property B_Merito As DTOAnaliseFinanceiraGlobalMisi

	Public Property CB1_Autarquias As DTOAnaliseFinanceiraGlobalMisi

	Public Sub New(ByVal cB23_Sec As DTOAnaliseFinanceiraGlobalMisi, ByVal deficientes As DTOAnaliseFinanceiraGlobalMisi, ByVal b_Merito As DTOAnaliseFinanceiraGlobalMisi, ByVal cB1_Autarquias As DTOAnaliseFinanceiraGlobalMisi)
		_CB23_Sec = cB23_Sec
		_Deficientes = deficientes
		_B_Merito = b_Merito
		_CB1_Autarquias = cB1_Autarquias
	End Sub

End Class
End Namespace
