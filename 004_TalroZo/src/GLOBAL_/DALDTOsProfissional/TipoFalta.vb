Namespace GLOBAL_.DALDTOsProfissional
	''' <summary>
	''' The values do not follow declaration order: J is 4 and M is 2.
	''' </summary>
	Public Enum TipoFalta

		''' <summary>
		''' Injustificada
		''' </summary>
		I = 1

		''' <summary>
		''' Justificada
		''' </summary>
		J = 4

		''' <summary>
		''' Material
		''' </summary>
		M = 2

		''' <summary>
		''' Disciplinar
		''' </summary>
		D = 3

		''' <summary>
		''' Presença
		''' </summary>
		P = 5
	End Enum
End Namespace
