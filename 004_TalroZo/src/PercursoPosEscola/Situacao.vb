' Situation after leaving school, numbered 1 to 11, each with a Portuguese display text in its
' Description attribute. Values start at 1, so a default 0 matches no member, which lets unset
' data be told apart from any real situation.
Imports System.ComponentModel

Namespace PercursoPosEscola
	Public Enum Situacao
		<Description("Empregado")> Empregado = 1
		<Description("À procura de emprego")> AProcuraEmprego = 2
		<Description("Trabalhador por conta própria")> TrabalhadorPorContaPropia = 3
		<Description("A frequentar estágio profissional")> AFrequentarEstagioProfissional = 4
		<Description("Em formação de nível pós-secundário")> EmFormacaoNivelPosSecundario = 5
		<Description("A frequentar o ensino superior")> AFrequentarEnsinoSuperior = 6
		<Description("A frequentar o ensino secundário")> AFrequentarEnsinoSecundario = 7
		<Description("A frequentar o ensino profissional/vocacional")> AFrequentarEnsinoProfissionalVocacional = 8
		<Description("Impedido de trabalhar")> ImpedidoTrabalhar = 9
		<Description("Emigrante ou em vias de sê-lo")> EmigranteOuEmVias = 10
		<Description("Dedicado a outro projeto")> DedicadoOutroProjeto = 11

	End Enum
End Namespace
