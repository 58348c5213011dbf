Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class FormacaoAcademica_MisiCollection
		Inherits ActiveList(Of FormacaoAcademica_Misi, FormacaoAcademica_MisiCollection)
	End Class
End Namespace
