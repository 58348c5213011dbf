Imports SubSonic

Namespace DALDTOs
End Namespace
