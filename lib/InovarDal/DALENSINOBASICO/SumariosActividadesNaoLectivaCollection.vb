Imports SubSonic

Namespace DALENSINOBASICO
	<Serializable()> _
	Public Partial Class SumariosActividadesNaoLectivaCollection
		Inherits ActiveList(Of SumariosActividadesNaoLectiva, SumariosActividadesNaoLectivaCollection)
	End Class
End Namespace
