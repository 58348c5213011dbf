''' <summary>
''' The enrolment form of a student of the artistic courses for the next school year.
''' </summary>
Partial Public Class EA100
    Inherits Telerik.Reporting.Report

    ''' <summary>
    ''' The student's data the form shows.
    ''' </summary>
    Public Class Formula
        Public Property AnoAnterior As String
        Public Property AnoLetivo As String
        Public Property AnoLetivoSeguinte As String
        Public Property ApenasDadosAlunoEE As Boolean
        Public Property BoletimNoTitulo As Boolean
        Public Property CodigoPostal3 As String
        Public Property CodigoPostal4 As String
        Public Property Comentario As String
        Public Property DataNascimento As String
        Public Property DataValidadeBI As String
        Public Property Email As String
        Public Property Foto As Byte()
        Public Property Id As String
        Public Property Instrumento As String
        Public Property LEI As String
        Public Property LEII As String
        Public Property LocalidadeAluno As String
        Public Property MostrarDadosAnoSeguinte As Boolean
        Public Property NEE As Boolean
        Public Property NIF As String
        Public Property NISS As String
        Public Property Naturalidade As String
        Public Property NomeAluno As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NumBI As String
        Public Property NumProcesso As String
        Public Property ResidenciaAluno As String
        Public Property TelefoneAluno As String
        Public Property TextoRodape As String
        Public Property TituloObservacoes As String
        Public Property Transitou As Boolean
        Public Property TurmaAnterior As String
    End Class

    ''' <summary>
    ''' The flag the callers pass with the data: each form's callers set it for one output format.
    ''' </summary>
    Public Property FormatoAlternativo As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub SetFormula(formula As Formula, Optional formatoAlternativo As Boolean = False)
        Me.FormatoAlternativo = formatoAlternativo
        DataSource = formula
    End Sub
End Class
