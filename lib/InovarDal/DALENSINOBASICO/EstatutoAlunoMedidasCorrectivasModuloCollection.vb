Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class EstatutoAlunoMedidasCorrectivasModuloCollection
		Inherits ActiveList(Of EstatutoAlunoMedidasCorrectivasModulo, EstatutoAlunoMedidasCorrectivasModuloCollection)
	End Class
End Namespace
