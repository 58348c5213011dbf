Imports SubSonic

Namespace DALIMAGENS
	<Serializable()> _
	Public Partial Class AnexosFichaApoioCollection
		Inherits ActiveList(Of AnexosFichaApoio, AnexosFichaApoioCollection)
	End Class
End Namespace
