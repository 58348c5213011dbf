Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class BotoesImpressaoVisiveiCollection
		Inherits ActiveList(Of BotoesImpressaoVisivei, BotoesImpressaoVisiveiCollection)
	End Class
End Namespace
