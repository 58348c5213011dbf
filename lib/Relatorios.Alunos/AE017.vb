''' <summary>
''' The enrolment form of a student of the artistic courses, with parents, identity document and leaving authorisations.
''' </summary>
Partial Public Class AE017
    Inherits Telerik.Reporting.Report

    ''' <summary>
    ''' The student's data the form shows.
    ''' </summary>
    Public Class Formula
        Public Property AnoAnterior As String
        Public Property AnoLectivo As String
        Public Property AnoLectivoSeguinte As String
        Public Property ApenasDadosAlunoEE As Boolean
        Public Property AutorizacaoSaida As SubAutorizacaoSaidaDaEscola.Formula
        Public Property BoletimNoTitulo As Boolean
        Public Property CodigoPostal3 As String
        Public Property CodigoPostal4 As String
        Public Property Comentario As String
        Public Property DataNascimento As String
        Public Property DataValidade As String
        Public Property Disciplinas As List(Of Formula.Disciplina)
        Public Property Email As String
        Public Property Foto As Byte()
        Public Property Id As String
        Public Property Instrumento As String
        Public Property LEI As String
        Public Property LEII As String
        Public Property LocalidadeAluno As String
        Public Property MostraAnoTurma As Boolean
        Public Property MudarDeEscola As Boolean
        Public Property NEE As Boolean
        Public Property NIF As String
        Public Property NISS As String
        Public Property Naturalidade As String
        Public Property NomeAluno As String
        Public Property NomeEE As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NumBI As String
        Public Property NumProcesso As String
        Public Property Observacoes As String
        Public Property OitavoAno As Boolean
        Public Property OpoCidAno As Boolean
        Public Property Parentesco As String
        Public Property QuartoAno As Boolean
        Public Property ResidenciaAluno As String
        Public Property SextoAno As Boolean
        Public Property TelefoneAluno As String
        Public Property TelefoneEE As String
        Public Property TituloObservacoes As String
        Public Property TurmaAnterior As String
        Public Property Vocacional As Boolean
        ''' <summary>
        ''' A subject of the student, filled from the subjects listing by column name.
        ''' </summary>
        Public Class Disciplina
            Public Property Disciplina As String
            Public Property Pk_Disciplina As Integer
            Public Property Grau As String
        End Class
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
