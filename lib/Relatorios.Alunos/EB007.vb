''' <summary>
''' The enrolment form of a pre-school or first-cycle pupil: pupil, guardian, consents and leaving authorisations.
''' </summary>
Partial Public Class EB007
    Inherits Telerik.Reporting.Report

    ''' <summary>
    ''' The student's data the form shows.
    ''' </summary>
    Public Class Formula
        ''' <summary>
        ''' Every member is an auto-property with no default, so whatever the caller leaves unset
        ''' reaches the report as Nothing for strings and lists and as False for flags.
        ''' </summary>
        Public Property AlunoNEE As Boolean
        Public Property AnoAnterior As String
        Public Property AnoLectivoCorrente As String
        Public Property AnoLectivoSeguinte As String
        Public Property ApenasDadosAlunoEE As Boolean
        ''' <summary>
        ''' Holds another report's Formula type, so a change to SubAutorizacaoSaidaDaEscola.Formula
        ''' reaches this form as well.
        ''' </summary>
        Public Property AutorizacaoSaida As SubAutorizacaoSaidaDaEscola.Formula
        Public Property BoletimNoTitulo As Boolean
        Public Property Comentario As String
        Public Property ConcelhoNaturalidade As String
        ''' <summary>
        ''' Consents and legend entries reuse item types from the Relatorios.Profissional
        ''' sub-reports and stay Nothing unless the caller builds the lists.
        ''' </summary>
        Public Property ConsentimentosEENovo As List(Of Relatorios.Profissional.SubConsentimentos.Consentimento)
        ''' <summary>
        ''' Dates are kept as strings, so the caller does any formatting before the form gets them.
        ''' </summary>
        Public Property DataNascimentoEE As String
        Public Property DistritoNaturalidade As String
        Public Property EmailAluno As String
        Public Property EmailEE As String
        Public Property Foto As Byte()
        Public Property FreguesiaNaturalidade As String
        Public Property Id As String
        Public Property LegendaEnquadramento As List(Of Relatorios.Profissional.SubLegenda.Legenda)
        Public Property LegendaFolhaSeparada As Boolean
        Public Property LocalidadeAluno As String
        Public Property LocalidadeEE As String
        Public Property MostraConsentimentos As Boolean
        Public Property MostraEnquadramento As Boolean
        Public Property MudarDeEscola As Boolean
        Public Property NIFEE As String
        Public Property NISSEE As String
        Public Property NRSIGO As String
        Public Property NomeAluno As String
        Public Property NomeEE As String
        Public Property NumProcesso As String
        Public Property NumeroDocumentoIdentificacaoEE As String
        Public Property PreEscolar As Boolean
        Public Property PreencherMudancaEscola As Boolean
        ''' <summary>
        ''' PriAno, SegAno and TerAno are independent flags, and nothing in this class keeps only
        ''' one of them set.
        ''' </summary>
        Public Property PriAno As Boolean
        Public Property ResidenciaAluno As String
        Public Property ResidenciaEE As String
        Public Property SNSEE As String
        Public Property SegAno As Boolean
        Public Property SuprimeAEC As Boolean
        Public Property SuprimeAutorizacaoSaidaEscola As Boolean
        Public Property SuprimeMoral As Boolean
        Public Property TelefoneAluno As String
        Public Property TelefoneEE As String
        Public Property TelemovelAluno As String
        Public Property TelemovelEE As String
        Public Property TerAno As Boolean
        Public Property TextoRodape As String
        Public Property TipoDocumentoEE As String
        Public Property TituloTextoRodape As String
        Public Property TurmaAnterior As String
    End Class

    ''' <summary>
    ''' The flag the callers pass with the data: each form's callers set it for one output format.
    ''' </summary>
    Public Property FormatoAlternativo As Boolean

    ''' <summary>
    ''' InitializeComponent builds the report's designed items and has to run before anything
    ''' touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Replaces both the flag and the data source on every call; leaving out the second argument
    ''' sets the flag back to False rather than keeping its earlier value.
    ''' </summary>
    Public Sub SetFormula(formula As Formula, Optional formatoAlternativo As Boolean = False)
        Me.FormatoAlternativo = formatoAlternativo
        ' The report is bound to this single object, not to a list.
        DataSource = formula
    End Sub
End Class
