' Holds one school-situation row with its key, code and name, and the only constructor requires
' all three.
Namespace DALDTOs
Public Class DTOSituacaoNaEscola
    Public Property PK_Situacao As Integer
    Public Property CodSit As String
    Public Property Situacao As String
    Sub New(PKSituacao As Integer, CodigoSituacao As String, NomeSituacao As String)
        Me._PK_Situacao = PKSituacao
        Me._CodSit = CodigoSituacao
        Me._Situacao = NomeSituacao
    End Sub
End Class
End Namespace
