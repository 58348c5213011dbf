' Holds one alinea row: an integer key, a name and a Pode_Apagar flag, all set by the constructor
' and writable afterwards.
Namespace DALDTOsSASE
Public Class DTOAlinea

    Public Sub New(ByVal PKAlinea As Integer, ByVal NomeAlinea As String, ByVal PodeApagar As Boolean)
        _PK_Alinea = PKAlinea
        _Nome_Alinea = NomeAlinea
        _Pode_Apagar = PodeApagar
    End Sub

    Property PK_Alinea As Integer
    Property Nome_Alinea As String
    Property Pode_Apagar As Boolean

End Class
End Namespace
