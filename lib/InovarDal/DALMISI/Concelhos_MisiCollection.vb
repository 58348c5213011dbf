Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class Concelhos_MisiCollection
		Inherits ActiveList(Of Concelhos_Misi, Concelhos_MisiCollection)
	End Class
End Namespace
