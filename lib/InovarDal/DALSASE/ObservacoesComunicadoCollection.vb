Imports SubSonic

Namespace DALSASE
	<Serializable()> _
	Public Partial Class ObservacoesComunicadoCollection
		Inherits ActiveList(Of ObservacoesComunicado, ObservacoesComunicadoCollection)
	End Class
End Namespace
