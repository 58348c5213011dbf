Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class AvaliacaoQualitativaNivelEnsinoCollection
		Inherits ActiveList(Of AvaliacaoQualitativaNivelEnsino, AvaliacaoQualitativaNivelEnsinoCollection)
	End Class
End Namespace
