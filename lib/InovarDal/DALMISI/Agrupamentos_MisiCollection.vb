Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class Agrupamentos_MisiCollection
		Inherits ActiveList(Of Agrupamentos_Misi, Agrupamentos_MisiCollection)
	End Class
End Namespace
