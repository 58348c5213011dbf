Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class EscolasPrivado_MisiCollection
		Inherits ActiveList(Of EscolasPrivado_Misi, EscolasPrivado_MisiCollection)
	End Class
End Namespace
