' Holds one row as plain auto-implemented properties. Each DateTime sits beside a String twin, and
' nothing in this class fills the String from the date.
Namespace DALDTOs
    Public Class DTOFichaBioEstagios
        Property Processo As Int32

        Property TipoEstagio As String

        Property Designacao As String

        Property Classificacao As String

        Property DataConclusao As DateTime

        Property DataConclusaoFormatada As String

        Property Entidade As String

        Property DataDR As DateTime

        Property DataDRFormatada As String
    End Class
End Namespace
