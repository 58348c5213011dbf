Imports SubSonic
Imports BriteRix.DALSubSonic


Namespace DALDTOs

#Region "DTOs"

#End Region

End Namespace
