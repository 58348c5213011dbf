Imports SubSonic

Namespace DALMISI
	<Serializable()> _
	Public Partial Class TipoContratoME_MisiCollection
		Inherits ActiveList(Of TipoContratoME_Misi, TipoContratoME_MisiCollection)
	End Class
End Namespace
