Imports SubSonic

Namespace DALVENC
	<Serializable()> _
	Public Partial Class H_HorarioPessoalCollection
		Inherits ActiveList(Of H_HorarioPessoal, H_HorarioPessoalCollection)
	End Class
End Namespace
