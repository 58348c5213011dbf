Namespace Global.InovarSisoDal.CentralCandidaturas
    ''' <summary>
    ''' A renewal application kept as a document in the SISO store (MunicipioSISOService): the
    ''' student, the guardian, the current school and the requested schools as lines (Linhas).
    ''' </summary>
    Public Class Candidatura
        Public Property Id As Integer
        Public Property AnoLetivo As Integer
        Public Property PKAluno As Integer
        Public Property Processo As Integer
        Public Property NumeroDeIdentificacao As String
        Public Property NomeAluno As String
        Public Property DataNascimentoAluno As Date
        Public Property MoaradaAluno As String
        Public Property CodigoPostalAluno As String
        Public Property LocalidadeAluno As String
        Public Property NomeEncEduc As String
        Public Property CodigoPostalResidenciaEncEduc As String
        Public Property LocalidadeResidenciaEncEduc As String
        Public Property CEI As Boolean
        Public Property ReduzTurma As Boolean
        Public Property Repetente As Boolean
        Public Property CodAnoAnterior As Integer
        Public Property CodEscolaAtual As Integer
        Public Property CodAgrupamentoAtual As Integer
        Public Property Linhas As New List(Of CandidaturaEscolas)

        ''' <summary>Starts the lines with the first option (PosicaoOpcao 1), with no options chosen.</summary>
        Public Sub PreLoad()
            Linhas = New List(Of CandidaturaEscolas) From {New CandidaturaEscolas With {.PosicaoOpcao = 1}}
        End Sub
    End Class

    ''' <summary>A requested school of a Candidatura: its place among the options, the year and course, and the chosen disciplines (Opcoes, comma separated).</summary>
    Public Class CandidaturaEscolas
        Public Property PosicaoOpcao As Integer
        Public Property Agrupamento As Integer
        Public Property CodigoEscola As Integer
        Public Property NomeEscola As String
        Public Property Ano As Integer
        Public Property AnoDescricao As String
        Public Property CodigoCurso As Integer
        Public Property Curso As String
        Public Property Opcoes As String = ""
    End Class
End Namespace
