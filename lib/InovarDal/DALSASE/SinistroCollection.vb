Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class SinistroCollection
		Inherits ActiveList(Of Sinistro, SinistroCollection)
	End Class
End Namespace
