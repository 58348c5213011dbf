Imports SubSonic

Namespace DALIDENT
	<Serializable()> _
	Public Partial Class PreferenciumCollection
		Inherits ActiveList(Of Preferencium, PreferenciumCollection)
	End Class
End Namespace
