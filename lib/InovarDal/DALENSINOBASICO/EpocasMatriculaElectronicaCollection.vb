Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class EpocasMatriculaElectronicaCollection
		Inherits ActiveList(Of EpocasMatriculaElectronica, EpocasMatriculaElectronicaCollection)
	End Class
End Namespace
