''' <summary>
''' The enrolment form of a secondary-education student with a regular school, with or without the grades of each subject (FormulaComNotas, FormulaSemNotas).
''' </summary>
Partial Public Class EA12AR
    Inherits Telerik.Reporting.Report

    ''' <summary>
    ''' The student's data the form shows; FormulaComNotas and FormulaSemNotas add the subjects.
    ''' </summary>
    Public Class Formula
        Public Property AnoAnterior As String
        Public Property AnoLetivoSeguinte As String
        Public Property AnoSeguinte As String
        Public Property Anoletivo As String
        Public Property AutorizacaoSaida As SubAutorizacaoSaidaDaEscola.Formula
        Public Property BoletimNoTitulo As Boolean
        Public Property CodigoPostal3 As String
        Public Property CodigoPostal4 As String
        Public Property Comentario As String
        Public Property DataNascimento As String
        Public Property DataValidade As String
        Public Property Email As String
        Public Property Foto As Byte()
        Public Property Id As String
        Public Property LocalidadeAluno As String
        Public Property MostraAnoTurma As Boolean
        Public Property MostraMudarTurma As Boolean
        Public Property NEE As Boolean
        Public Property NIF As String
        Public Property NISS As String
        Public Property Naturalidade As String
        Public Property NomeAluno As String
        Public Property NomeCurso As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NumBI As String
        Public Property NumProcesso As String
        Public Property ResidenciaAluno As String
        Public Property SuprimeAutorizacaoSaidaEscola As Boolean
        Public Property SuprimeMoral As Boolean
        Public Property TelefoneAluno As String
        Public Property TextoRodape As String
        Public Property TituloObservacoes As String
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

    ''' <summary>
    ''' The form with the grades of each subject.
    ''' </summary>
    Public Class FormulaComNotas
        Inherits Formula
        Public Property Disciplinas As List(Of FormulaComNotas.Disciplina)
        ''' <summary>
        ''' A subject of the student, filled from the subjects listing by column name.
        ''' </summary>
        Public Class Disciplina
            Public Property Disciplina As String
            Public Property Ano10 As String
            Public Property Ano11 As String
            Public Property Ano12 As String
            Public Property Exame As String
            Public Property Final As String
        End Class
    End Class

    ''' <summary>
    ''' The form with the subjects only, under the title of the year they are for.
    ''' </summary>
    Public Class FormulaSemNotas
        Inherits Formula
        Public Property TituloAno As String
        Public Property Disciplinas As List(Of FormulaSemNotas.Disciplina)
        ''' <summary>
        ''' A subject of the student, filled from the subjects listing by column name.
        ''' </summary>
        Public Class Disciplina
            Public Property Disciplina As String
            Public Property Ano10 As String
            Public Property Ano11 As String
            Public Property Ano12 As String
            Public Property Exame As String
            Public Property Final As String
        End Class
    End Class
End Class
