Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class TurmaAgrupadaParaMISICollection
		Inherits ActiveList(Of TurmaAgrupadaParaMISI, TurmaAgrupadaParaMISICollection)
	End Class
End Namespace
