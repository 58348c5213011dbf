Imports SubSonic

Namespace DALVENC
	<Serializable()> _
	Public Partial Class PessoalCollection
		Inherits ActiveList(Of Pessoal, PessoalCollection)
	End Class
End Namespace
