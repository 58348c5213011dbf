Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class TipoPratoCollection
		Inherits ActiveList(Of TipoPrato, TipoPratoCollection)
	End Class
End Namespace
