' MISI assessment scales 1 to 5, matching EnsinoBasico.TipoAvaliacao in values and descriptions.
Imports System.ComponentModel

Namespace GLOBAL_.MISI
	Public Enum TipoAvaliacao

		<Description("Níveis (0-5)")>
		Niveis = 1

		<Description("Valores (0-20)")>
		Valores = 2

		<Description("Percentagem")>
		Percentagem = 3

		<Description("Pontos (0-200)")>
		Pontos = 4

		<Description("Qualitativa")>
		Qualitativa = 5

	End Enum
End Namespace
