' Carries a key, a type code and a description as a constructor-filled record with no logic of its
' own.
Namespace DALDTOsPESSOAL
Public Class DTOReactEixo
    Public Property _PKReactEixo As Integer
    Public Property _Tipo As String
    Public Property _Descricao As String
    Public Sub New(PKReactEixo As Integer, Tipo As String, Descricao As String)
        _PKReactEixo = PKReactEixo
        _Tipo = Tipo
        _Descricao = Descricao
    End Sub
End Class
End Namespace
