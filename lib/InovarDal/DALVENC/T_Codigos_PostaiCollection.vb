Imports SubSonic

Namespace DALVENC
	<Serializable()> _
	Public Partial Class T_Codigos_PostaiCollection
		Inherits ActiveList(Of T_Codigos_Postai, T_Codigos_PostaiCollection)
	End Class
End Namespace
