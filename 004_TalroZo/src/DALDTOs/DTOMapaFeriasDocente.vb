' Holds one row per IdFuncionario. DiasMeses starts as Nothing until a Dictionary is assigned, and
' Total is not summed from it here.
Namespace DALDTOs
    Public Class DTOMapaFeriasDocente
        Property IdFuncionario As Integer
        Property NumProc As Integer
        Property Nome As String
        Property Grupo As String
        Property CodGrup As String
        Property DiasMeses As Dictionary(Of String, Integer)
        Property Total As Integer
        Property Direito As Integer
    End Class
End Namespace
