Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class EstatutoAlunoProvasRecuperacaoModuloCollection
		Inherits ActiveList(Of EstatutoAlunoProvasRecuperacaoModulo, EstatutoAlunoProvasRecuperacaoModuloCollection)
	End Class
End Namespace
