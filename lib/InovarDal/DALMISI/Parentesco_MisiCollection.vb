Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class Parentesco_MisiCollection
		Inherits ActiveList(Of Parentesco_Misi, Parentesco_MisiCollection)
	End Class
End Namespace
