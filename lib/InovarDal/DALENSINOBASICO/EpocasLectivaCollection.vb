Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class EpocasLectivaCollection
		Inherits ActiveList(Of EpocasLectiva, EpocasLectivaCollection)
	End Class
End Namespace
