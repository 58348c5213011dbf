' Identifies a program user by key, name and login, and carries a second integer key, PK_Pessoal;
' the constructor sets all four.
Namespace DALDTOs
Public Class DTOUtilizadorPrograma

    Public Property PK_Utilizador As Integer
    Public Property Nome_Utilizador As String
    Public Property Login_Utilizador As String
    Public Property PK_Pessoal As Integer


    Public Sub New(ByVal PKUtilizador As Integer, ByVal NomeUtilizador As String, ByVal LoginUtilizador As String, ByVal PKPessoal As Integer)

        _PK_Utilizador = PKUtilizador
        _Nome_Utilizador = NomeUtilizador
        _Login_Utilizador = LoginUtilizador
        _PK_Pessoal = PKPessoal

    End Sub

End Class
End Namespace
