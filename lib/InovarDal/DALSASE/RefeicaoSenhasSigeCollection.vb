Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class RefeicaoSenhasSigeCollection
		Inherits ActiveList(Of RefeicaoSenhasSige, RefeicaoSenhasSigeCollection)
	End Class
End Namespace
