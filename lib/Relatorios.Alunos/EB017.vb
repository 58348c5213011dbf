''' <summary>
''' The enrolment form of a basic-education pupil: pupil, parents, guardian, foreign languages, consents and leaving authorisations.
''' </summary>
Partial Public Class EB017
    Inherits Telerik.Reporting.Report

    ''' <summary>
    ''' The student's data the form shows.
    ''' </summary>
    Public Class Formula
        ''' <summary>
        ''' Each member is an auto-property with no default, so unset strings and lists arrive at
        ''' the report as Nothing and unset flags as False.
        ''' </summary>
        Public Property AnoAnterior As String
        Public Property AnoLectivo As String
        Public Property AnoLectivoSeguinte As String
        Public Property AnoSeguinte As String
        Public Property ApenasDadosAlunoEE As Boolean
        ''' <summary>
        ''' AutorizacaoSaida and EnsinoArticulado carry other reports' Formula types, so changes to
        ''' SubAutorizacaoSaidaDaEscola.Formula or SubEnsinoArticulado.Formula reach this form too.
        ''' </summary>
        Public Property AutorizacaoSaida As SubAutorizacaoSaidaDaEscola.Formula
        Public Property BoletimNoTitulo As Boolean
        ''' <summary>
        ''' The postal code comes as two separate strings, CodigoPostal3 and CodigoPostal4, and this
        ''' class neither joins them nor checks their format.
        ''' </summary>
        Public Property CodigoPostal3 As String
        Public Property CodigoPostal4 As String
        Public Property Comentario As String
        ''' <summary>
        ''' ConsentimentosEE and LegendaEnquadramento reuse item types from the
        ''' Relatorios.Profissional sub-reports and stay Nothing unless the caller builds the lists.
        ''' </summary>
        Public Property ConsentimentosEE As List(Of Relatorios.Profissional.SubConsentimentos.Consentimento)
        ''' <summary>
        ''' Dates here are strings, so the caller has to format them before the form receives them.
        ''' </summary>
        Public Property DataNascimento As String
        Public Property DataNascimentoEE As String
        Public Property DataValidade As String
        Public Property Email As String
        Public Property EnsinoArticulado As SubEnsinoArticulado.Formula
        Public Property Foto As Byte()
        Public Property Id As String
        Public Property LEI As String
        Public Property LEII As String
        Public Property LegendaEnquadramento As List(Of Relatorios.Profissional.SubLegenda.Legenda)
        Public Property LegendaFolhaSeparada As Boolean
        Public Property LocalidadeAluno As String
        Public Property MostraAnoTurma As Boolean
        Public Property MostraConsentimentos As Boolean
        Public Property MostraEnquadramento As Boolean
        Public Property MudarDeEscola As Boolean
        Public Property NEE As Boolean
        Public Property NIF As String
        Public Property NISS As String
        Public Property NISSEE As String
        Public Property NRSIGO As String
        Public Property Naturalidade As String
        Public Property NomeAluno As String
        Public Property NomeEE As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NumBI As String
        Public Property NumProcesso As String
        Public Property NumeroDocumentoIdentificacaoEE As String
        ''' <summary>
        ''' The year flags (QuartoAno, SextoAno, OitavoAno, OpoCidAno, Vocacional) are independent
        ''' Booleans, and this class does not keep them exclusive.
        ''' </summary>
        Public Property OitavoAno As Boolean
        Public Property OpoCidAno As Boolean
        Public Property Parentesco As String
        Public Property QuartoAno As Boolean
        Public Property ResidenciaAluno As String
        Public Property SNSEE As String
        Public Property SextoAno As Boolean
        Public Property SuprimeAEC As Boolean
        Public Property SuprimeAutorizacaoSaidaEscola As Boolean
        Public Property SuprimeMoral As Boolean
        Public Property TelefoneAluno As String
        Public Property TelefoneEE As String
        Public Property TelemovelAluno As String
        Public Property TelemovelEE As String
        Public Property TextoRodape As String
        Public Property TipoDocumentoIdentificacaoEE As String
        Public Property TituloTextoRodape As String
        Public Property TurmaAnterior As String
        Public Property Vocacional As Boolean
    End Class

    ''' <summary>
    ''' The flag the callers pass with the data: each form's callers set it for one output format.
    ''' </summary>
    Public Property FormatoAlternativo As Boolean

    ''' <summary>
    ''' InitializeComponent builds the designed report items and must run before any of them is
    ''' used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each call replaces the flag and the data source together; omitting the second argument
    ''' resets the flag to False instead of keeping its previous value.
    ''' </summary>
    Public Sub SetFormula(formula As Formula, Optional formatoAlternativo As Boolean = False)
        Me.FormatoAlternativo = formatoAlternativo
        ' The report is bound to one Formula object rather than to a list.
        DataSource = formula
    End Sub
End Class
