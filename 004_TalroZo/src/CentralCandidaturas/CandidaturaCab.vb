Namespace CentralCandidaturas
    ''' <summary>
    ''' An application as sent to the central enrolment service (/api/candidaturas/NovaCandidatura):
    ''' the student, the guardian, the previous year's school and year, and the requested schools as
    ''' lines in order of preference.
    ''' </summary>
    Public Class CandidaturaCab
        ''' <summary>
        ''' Each CandidaturaLinha also carries its own AnoLetivo and CodigoMunicipio, and nothing
        ''' here keeps them equal to the header's, so whoever fills the request sets both.
        ''' </summary>
        Public Property AnoLetivo As Integer
        Public Property CodigoMunicipio As Integer
        Public Property CodigoAgrupamentoMISIEnvio As Integer
        Public Property Proveniencia As String
        Public Property ImportadaDoPortal As Boolean
        Public Property IdExterno As Integer
        Public Property Processo As Integer
        Public Property NumeroDeIdentificacao As String
        Public Property NomeAluno As String
        Public Property DataNascimento As Date
        Public Property MoaradaAluno As String
        Public Property CodigoPostalAluno As String
        Public Property LocalidadeAluno As String
        Public Property NomeEncEduc As String
        ''' <summary>
        ''' The guardian has both a residence and a work address, each as street, postal code and
        ''' locality, whereas the stored Candidatura keeps only the residence postal code and
        ''' locality.
        ''' </summary>
        Public Property MoaradaResidenciaEncEduc As String
        Public Property CodigoPostalResidenciaEncEduc As String
        Public Property LocalidadeResidenciaEncEduc As String
        Public Property MoaradaTrabalhoEncEduc As String
        Public Property CodigoPostalTrabalhoEncEduc As String
        Public Property LocalidadeTrabalhoEncEduc As String
        Public Property NeeCei As Boolean
        Public Property NeeReduzTurma As Boolean
        Public Property Repetente As Boolean
        Public Property CodAnoAnterior As Integer
        Public Property CodigoEscolaAnoAnterior As Integer
        Public Property CodigoAgrupamentoAnoAnterior As Integer
        Public Property AnoCurricular As Integer
        ''' <summary>
        ''' Starts as an empty list rather than Nothing, so lines can be added at once; each line's
        ''' wished disciplines are a list here, not the comma-separated Opcoes string of
        ''' CandidaturaEscolas.
        ''' </summary>
        Public Property LinhasCandidatura As New List(Of CandidaturaLinha)
    End Class
End Namespace
