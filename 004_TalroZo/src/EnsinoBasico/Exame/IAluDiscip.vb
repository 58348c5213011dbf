' Contract of getters that each take the same String x and return one subject field from it;
' GetNumBI returns an Integer and every other member a String.
Namespace EnsinoBasico.Exame
	Public Interface IAluDiscip
		Function GetNumBI(ByVal x As String) As Integer
		Function GetTipoBI(ByVal x As String) As String
		Function GetDiscip(ByVal x As String) As String
		Function GetFaltasT(ByVal x As String) As String
		Function GetFaltasI(ByVal x As String) As String
		Function GetFreqNivel(ByVal x As String) As String
		Function GetProvaPontos(ByVal x As String) As String
		Function GetProvaNivel(ByVal x As String) As String
		Function GetCFNivel(ByVal x As String) As String
	End Interface
End Namespace
