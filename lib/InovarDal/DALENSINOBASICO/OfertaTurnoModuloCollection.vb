Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class OfertaTurnoModuloCollection
		Inherits ActiveList(Of OfertaTurnoModulo, OfertaTurnoModuloCollection)
	End Class
End Namespace
