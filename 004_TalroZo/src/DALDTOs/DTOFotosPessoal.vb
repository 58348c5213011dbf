Namespace DALDTOs
''' <summary>A staff member's photo as the photo lists show it: key of the photo row (0 when none), staff key, name, process number, "D"/"N" and the image.</summary>
Public Class DTOFotosPessoal
    Public Property PK_ImagemPessoal As Integer
    Public Property FK_Pessoal As Integer
    Public Property Nome_Pessoal As String
    Public Property Numero_Processo As Integer
    Public Property Pessoal_Docente As String
    Public Property Foto_Pessoal As System.Drawing.Image

    Public Sub New(pkImagemPessoal As Integer, fkPessoal As Integer, nomePessoal As String, numeroProcesso As Integer, pessoalDocente As String, fotoPessoal As System.Drawing.Image)
        Me.PK_ImagemPessoal = pkImagemPessoal
        Me.FK_Pessoal = fkPessoal
        Me.Nome_Pessoal = nomePessoal
        Me.Numero_Processo = numeroProcesso
        Me.Pessoal_Docente = pessoalDocente
        Me.Foto_Pessoal = fotoPessoal
    End Sub
End Class
End Namespace
