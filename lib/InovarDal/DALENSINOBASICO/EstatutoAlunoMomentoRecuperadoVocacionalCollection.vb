Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class EstatutoAlunoMomentoRecuperadoVocacionalCollection
		Inherits ActiveList(Of EstatutoAlunoMomentoRecuperadoVocacional, EstatutoAlunoMomentoRecuperadoVocacionalCollection)
	End Class
End Namespace
