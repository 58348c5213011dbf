Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class ArmazemCollection
		Inherits ActiveList(Of Armazem, ArmazemCollection)
	End Class
End Namespace
