' Contract of getters over one String x; GetNumBI and GetClassif return Integer, TemClassif a
' Boolean, the rest String.
Namespace EnsinoBasico.Exame
	Public Interface IAluProva
		Function GetNumBI(ByVal x As String) As Integer
		Function GetTipoBI(ByVal x As String) As String
		Function GetProva(ByVal x As String) As String
		Function GetFase(ByVal x As String) As String
		Function GetClassif(ByVal x As String) As Integer
		Function TemClassif(ByVal x As String) As Boolean
	End Interface
End Namespace
