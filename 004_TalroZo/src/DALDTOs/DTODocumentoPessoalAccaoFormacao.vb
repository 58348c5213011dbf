' Carries one attached document: two foreign-key values, FK_Pessoal and FK_PessoalAccaoFormacao,
' plus the file as raw bytes with its name and description, all set by a six-argument constructor
' without validation.
Namespace DALDTOs

    Public Class DTODocumentoPessoalAccaoFormacao

#Region "Propriedades"

        Public Property PK_DocumentoPessoal() As Integer

        Public Property FK_Pessoal() As Integer

        Public Property FK_PessoalAccaoFormacao() As Integer

        Public Property Documento_Anexo() As Byte()

        Public Property Nome_Ficheiro() As String

        Public Property Descricao_Ficheiro() As String

#End Region

#Region "Construtor"
        Public Sub New(ByVal PKDocumentoPessoal As Integer, ByVal FKPessoal As Integer, ByVal FKPessoalAccaoFormacao As Integer, _
                       ByVal DocumentoAnexo As Byte(), ByVal NomeFicheiro As String, ByVal DescricaoFicheiro As String)

            PK_DocumentoPessoal = PKDocumentoPessoal
            FK_Pessoal = FKPessoal
            FK_PessoalAccaoFormacao = FKPessoalAccaoFormacao
            ' The array reference is stored as given, not copied, so later changes to the caller's
            ' array show through Documento_Anexo.
            Documento_Anexo = DocumentoAnexo
            Nome_Ficheiro = NomeFicheiro
            Descricao_Ficheiro = DescricaoFicheiro

        End Sub

#End Region

    End Class

End Namespace
