Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class CandidaturaCollection
		Inherits ActiveList(Of Candidatura, CandidaturaCollection)
	End Class
End Namespace
