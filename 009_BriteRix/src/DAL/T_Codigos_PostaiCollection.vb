Imports SubSonic

Namespace DAL
	<Serializable()> _
	Public Partial Class T_Codigos_PostaiCollection
		Inherits ActiveList(Of T_Codigos_Postai, T_Codigos_PostaiCollection)
	End Class
End Namespace
