Namespace DALIDENT
	''' <summary>
	''' The secondary years' ids (Fk_Ano) as the curriculum tables key them: 14, 15 and 16 are the 10º, 11º and 12º,
	''' as SecundarioService.AnosSecundario lists them.
	''' </summary>
	Public Enum Anos
		CódigoDoAno10 = 14
		CódigoDoAno11 = 15
		CódigoDoAno12 = 16
	End Enum
End Namespace
