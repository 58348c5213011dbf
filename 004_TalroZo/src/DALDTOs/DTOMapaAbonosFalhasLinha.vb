' Holds three plain properties for one line keyed by IDFuncionario.
Namespace DALDTOs

    Public Class DTOMapaAbonosFalhasLinha

        Property Tipo As String
        Property IDFuncionario As Integer
        Property Nome As String

    End Class

End Namespace
