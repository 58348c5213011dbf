Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class Escolas_MisiCollection
		Inherits ActiveList(Of Escolas_Misi, Escolas_MisiCollection)
	End Class
End Namespace
