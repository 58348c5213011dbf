' Holds one row linking an Escola key to its name, NIF and five code Strings; all are public
' auto-properties with underscore names, set together by the nine-argument constructor.
Namespace DALDTOs
Public Class DTOEscolaExerceClassifOrganica

    Public Property _PKEscolaExerceClassifOrg As Integer
    Public Property _FKEscolaExerce As Integer
    Public Property _NomeEscolaExerce As String
    Public Property _NIF As String
    Public Property _CodME As String
    Public Property _CodSE As String
    Public Property _CodCap As String
    Public Property _CodDiv As String
    Public Property _CodSub As String

    ''' <summary>
    ''' There is no parameterless constructor, so every instance carries all nine values; the seven
    ''' Strings are positional, and a call with a swapped pair still compiles.
    ''' </summary>
    Public Sub New(ByVal PKEscolaExerceClassifOrg As Integer, ByVal FKEscolaExerce As Integer, ByVal NomeEscolaExerce As String, ByVal NIF As String,
                   ByVal CodME As String, ByVal CodSE As String, ByVal CodCap As String, ByVal CodDiv As String, ByVal CodSub As String)
        _PKEscolaExerceClassifOrg = PKEscolaExerceClassifOrg
        _FKEscolaExerce = FKEscolaExerce
        _NomeEscolaExerce = NomeEscolaExerce
        _NIF = NIF
        _CodME = CodME
        _CodSE = CodSE
        _CodCap = CodCap
        _CodDiv = CodDiv
        _CodSub = CodSub
    End Sub

End Class
End Namespace
