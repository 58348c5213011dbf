Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class CursosArtisticos_CodigoMISICollection
		Inherits ActiveList(Of CursosArtisticos_CodigoMISI, CursosArtisticos_CodigoMISICollection)
	End Class
End Namespace
