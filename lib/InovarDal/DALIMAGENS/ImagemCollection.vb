Imports SubSonic

Namespace DALIMAGENS
	<Serializable()> _
	Public Partial Class ImagemCollection
		Inherits ActiveList(Of Imagem, ImagemCollection)
	End Class
End Namespace
