Imports SubSonic

Namespace DALPESSOAL
	<Serializable()> _
	Public Partial Class TabelaSubsidioFamiliarCollection
		Inherits ActiveList(Of TabelaSubsidioFamiliar, TabelaSubsidioFamiliarCollection)
	End Class
End Namespace
