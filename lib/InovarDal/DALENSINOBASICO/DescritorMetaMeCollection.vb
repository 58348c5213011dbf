Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class DescritorMetaMeCollection
		Inherits ActiveList(Of DescritorMetaMe, DescritorMetaMeCollection)
	End Class
End Namespace
