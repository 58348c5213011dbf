' Training components numbered 0 to 3; only the last two carry a Description attribute.
Imports System.ComponentModel
Imports i9.Services

Namespace InovarProfij
	Public Enum Componente
		Sociocultural = 0
		Cientifica = 1
		<Description("Tecnológica")> Tecnologica = 2
		<Description("Prática")> Pratica = 3
	End Enum
End Namespace
