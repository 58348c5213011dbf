' Carries one document attached to a student record, including its file contents, between the data
' layer and its callers. The constructor fills every property at once, and since no parameterless
' constructor is declared, every instance is created with all seven values.
Imports SubSonic
Imports BriteRix.DALSubSonic

Namespace DALDTOs

    Public Class DTODocumentoAluno
        Property PK_DocumentoAluno As Integer
        Property FK_Aluno As Integer
        Property Data_Documento As String
        Property Entidade_Documento As String
        Property Assunto_Documento As String
        Property Nome_Ficheiro As String
        Property Documento_Aluno As Byte()

        ''' <summary>
        ''' Writes straight to the auto-property backing fields. The byte array is kept by
        ''' reference, so later changes to the caller's array show through Documento_Aluno.
        ''' </summary>
        Sub New(ByVal PKDocumentoAluno As Integer, ByVal FKAluno As Integer, ByVal DataDocumento As String, ByVal EntidadeDocumento As String, ByVal AssuntoDocumento As String, ByVal NomeFicheiro As String, ByVal DocumentoAluno As Byte())
            _PK_DocumentoAluno = PKDocumentoAluno
            _FK_Aluno = FKAluno
            _Data_Documento = DataDocumento
            _Entidade_Documento = EntidadeDocumento
            _Assunto_Documento = AssuntoDocumento
            _Nome_Ficheiro = NomeFicheiro
            _Documento_Aluno = DocumentoAluno
        End Sub
    End Class

End Namespace
