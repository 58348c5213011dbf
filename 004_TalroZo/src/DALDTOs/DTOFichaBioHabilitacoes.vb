' A data holder with only auto-implemented properties and no constructor, so callers set values
' through an object initializer. DataConclusaoFormatada is a separate String and is not derived
' from DataConclusao here.
Namespace DALDTOs
    Public Class DTOFichaBioHabilitacoes
        Property Processo As Int32

        Property Habilitacao As String

        Property TipoEnsino As String

        Property Instituicao As String

        Property NomeInstituicao As String

        Property InstituicaoOutra As String

        Property Curso As String

        Property NomeCurso As String

        Property CursoOutro As String

        Property Classificacao As String

        Property DataConclusao As DateTime

        Property DataConclusaoFormatada As String
    End Class
End Namespace
