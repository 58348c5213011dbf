' Assessment kinds where MesmoQueOCurso is 0 and Niveis to Qualitativa are 1 to 5.
Namespace EnsinoBasico.MatrizCurricularCurso
	Public Enum TipoAvaliacao
		MesmoQueOCurso
		Niveis
		Valores
		Percentagem
		Pontos
		Qualitativa
	End Enum
End Namespace
