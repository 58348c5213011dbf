Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class Nacionalidade_MisiCollection
		Inherits ActiveList(Of Nacionalidade_Misi, Nacionalidade_MisiCollection)
	End Class
End Namespace
