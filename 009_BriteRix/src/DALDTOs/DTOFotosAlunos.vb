' Holds one student's photo record: student key, process number, short and full name, an Image and
' the image's own key. System.Drawing is imported for the Image type.
Imports System.Drawing

Namespace DALDTOs
Public Class DTOFotosAlunos
    Public Property PK_Aluno As Integer
    Public Property Processo As Integer
    Public Property Nome As String
    Public Property NomeAluno As String
    Public Property Foto As Image
    Public Property PK_Imagem As Integer

#Region "Construtor"

    Public Sub New(ByVal PKAluno As Integer, ByVal NumeroProcesso As Integer, ByVal NomeReduzido As String, ByVal NomeCompleto As String, ByVal FotoAluno As Image,
                   ByVal PKImagem As Integer)

        _PK_Aluno = PKAluno
        _Processo = NumeroProcesso
        _Nome = NomeReduzido
        _NomeAluno = NomeCompleto
        ' Stores the caller's Image object itself, so disposing it elsewhere also leaves Foto
        ' unusable.
        _Foto = FotoAluno
        _PK_Imagem = PKImagem

    End Sub

#End Region

End Class
End Namespace
