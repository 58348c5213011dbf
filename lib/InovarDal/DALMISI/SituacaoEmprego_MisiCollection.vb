Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class SituacaoEmprego_MisiCollection
		Inherits ActiveList(Of SituacaoEmprego_Misi, SituacaoEmprego_MisiCollection)
	End Class
End Namespace
