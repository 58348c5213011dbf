Namespace DALDTOsSASE
''' <summary>
''' A student covered by a trip's insurance (DTOSeguroViagem).
''' </summary>
Public Class DTOAlunoSeguroViagem
End Class
End Namespace
