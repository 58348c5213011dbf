Namespace CentralCandidaturas
    ''' <summary>One requested school of a CandidaturaCab: its place in the order of preference, the school year, the course and the wished disciplines.</summary>
    Public Class CandidaturaLinha
        Public Property OrdemPreferencia As Integer
        Public Property AnoLetivo As Integer
        Public Property CodigoMunicipio As Integer
        Public Property CodigoAgrupamento As Integer
        Public Property CodigoEscola As Integer
        Public Property NomeEscola As String
        Public Property AnoCurricular As Integer
        Public Property AnoDescricao As String
        Public Property CodigoCurso As Integer
        Public Property NomeCurso As String
        Public Property DisciplinasDesejadas As New List(Of String)
        Public Property Validada As Boolean
        Public Property CriadaPelaCentral As Boolean
    End Class
End Namespace
