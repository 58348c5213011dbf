' Contract kinds 1 to 4: without or with term, each full-time or part-time, with display texts in
' their Description attributes.
Imports System.ComponentModel

Namespace PercursoPosEscola
	Public Enum Vinculo
		<Description("Contrato sem termo (tempo completo)")> ContratoSemTermoCompleto = 1
		<Description("Contrato sem termo (tempo parcial)")> ContratoSemTermoParcial = 2
		<Description("Contrato a termo (tempo completo)")> ContratoATermoCompleto = 3
		<Description("Contrato a termo (tempo parcial)")> ContratoATermoParcial = 4
	End Enum
End Namespace
