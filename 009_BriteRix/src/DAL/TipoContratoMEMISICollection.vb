Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class TipoContratoMEMISICollection
		Inherits ActiveList(Of TipoContratoMEMISI, TipoContratoMEMISICollection)
	End Class
End Namespace
