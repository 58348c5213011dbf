Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class HabilitacoesArtisticoCollection
		Inherits ActiveList(Of HabilitacoesArtistico, HabilitacoesArtisticoCollection)
	End Class
End Namespace
