Namespace DALDTOs
''' <summary>
''' The school's name and NIF as the staff application shows them.
''' </summary>
Public Class DTODadosEscolaGalmelioPessoal

    Public Property _NomeEscola As String
    Public Property NIF_Escola As String

End Class

End Namespace
