' Director actions whose descriptions hold a {0} placeholder meant to receive the role name
' through String.Format.
Imports System.ComponentModel

Namespace InovarDiretor

	Public Enum Acao

		<Description("definido como {0}")>
		DefinidoComo

		<Description("removido da função de {0}")>
		RemovidoDaFuncaoDe

	End Enum

End Namespace
