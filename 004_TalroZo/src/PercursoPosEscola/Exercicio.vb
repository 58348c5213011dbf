' Employment relation to the completed course: 1 related, 2 not related.
Imports System.ComponentModel

Namespace PercursoPosEscola
	Public Enum Exercicio
		<Description("Relacionada com o curso/área de educação e formação concluído")> Relacionado = 1
		<Description("Não relacionada com o curso/área de educação e formação concluído")> NaoRelacionado = 2
	End Enum
End Namespace
