Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class DescritorMetaDiumCollection
		Inherits ActiveList(Of DescritorMetaDium, DescritorMetaDiumCollection)
	End Class
End Namespace
