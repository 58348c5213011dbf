Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class IvaCollection
		Inherits ActiveList(Of Iva, IvaCollection)
	End Class
End Namespace
