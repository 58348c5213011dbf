' Holds one university row: a key, a String code, a name and an integer Tipo. The only constructor
' requires all four values and stores them as given, so a university cannot be created empty.
Namespace DALDTOs
Public Class DTOUniversidades
    Public Property PK_Universidade As Integer
    Public Property Codigo As String
    Public Property Universidade As String
    Public Property Tipo As Integer

    Sub New(PKUniversidade As Integer,
               CodigoUniversidade As String,
               NomeUniversidade As String,
               TipoUniversidade As Integer)
        Me._PK_Universidade = PKUniversidade
        Me._Codigo = CodigoUniversidade
        Me._Universidade = NomeUniversidade
        Me._Tipo = TipoUniversidade
    End Sub
End Class
End Namespace
