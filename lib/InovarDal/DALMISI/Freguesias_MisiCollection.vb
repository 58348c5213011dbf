Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class Freguesias_MisiCollection
		Inherits ActiveList(Of Freguesias_Misi, Freguesias_MisiCollection)
	End Class
End Namespace
