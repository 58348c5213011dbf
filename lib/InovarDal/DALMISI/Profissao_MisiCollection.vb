Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class Profissao_MisiCollection
		Inherits ActiveList(Of Profissao_Misi, Profissao_MisiCollection)
	End Class
End Namespace
