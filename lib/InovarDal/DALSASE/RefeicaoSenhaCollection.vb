Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class RefeicaoSenhaCollection
		Inherits ActiveList(Of RefeicaoSenha, RefeicaoSenhaCollection)
	End Class
End Namespace
