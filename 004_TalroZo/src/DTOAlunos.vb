''' <summary>
''' Plain data holder for one student: keys, a name, a document-type id with a separate string field
''' for each identity document kind, a validity date and a fiscal number.
''' </summary>
Public Class DTOAlunos
#Region " Propriedades "


    Public Property Pk_Aluno As Integer
    Public Property Nome As String
    Public Property Fk_Candidatura As Integer
    Public Property Id_TipoDocIdent As Integer
    Public Property Bi As String
    Public Property Cedula As String
    Public Property Passaporte As String
    Public Property OutroDocIdent As String
    Public Property NumeroProcesso As String
    Public Property ValidadeBI As Date
    Public Property NFiscal As Integer
#End Region
End Class
