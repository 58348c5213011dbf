Namespace PAA_001
    ''' <summary>
    ''' The header and footer of an activity proposal (relatorio): the school's contacts, the
    ''' proposal's state, the report's id and title, the header logo, and whether the approval-date
    ''' line shows.
    ''' </summary>
    Public Class Construtor
        Public Property EmailEscola As String
        Public Property FaxEscola As String
        Public Property MoradaEscola As String
        Public Property TelfEscola As String
        Public Property EstadoProposta As String
        Public Property IDRelatorio As String
        Public Property TItuloRelatorio As String
        Public Property LogotipoCabecalho As System.Drawing.Image
        Public Property ComDataAprovacao As Boolean
    End Class

    ''' <summary>
    ''' One line of a proposal; the report groups the lines under their Proposta.
    ''' </summary>
    Public Class Formula
        Public Property Proposta As String
        Public Property LinhaProposta As String
    End Class
End Namespace
