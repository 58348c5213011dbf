''' <summary>
''' The assessment record of a student of a vocational course: the header from the Construtor,
''' one line per row of the grades table, the global qualitative assessment and, when the
''' Configuracao asks for it, the global assessment by parameter.
''' </summary>
Partial Public Class P51
    Inherits Telerik.Reporting.Report

    Public Class Construtor
        Public Property NomeCurso As String
        Public Property AnoInicioFim As String
        Public Property Turma As String
        Public Property AnoLetivoCorrente As String
        Public Property Periodo As String
        Public Property NomeMod As String
        Public Property DiretorTurma As String
        Public Property TituloDT As String
        Public Property EncEducacao As String
        Public Property Morada As String
        Public Property CodigoPostal As String
        Public Property Observacoes As String
    End Class

    ''' <summary>
    ''' Which parts the record shows, and which of its variants (P51a, P51b, P51d) it is.
    ''' </summary>
    Public Class Configuracao
        Public Property P51a As Boolean
        Public Property P51b As Boolean
        Public Property P51d As Boolean
        Public Property P51_ComCondicaoDestinatario As Boolean
        Public Property MostraAvalQualitativa As Boolean
        Public Property MostraAvaliacaoGlobal As Boolean
        Public Property MostraDominio As Boolean
        Public Property MostraNotaDominio As Boolean
        Public Property MostraDificuldades As Boolean
        Public Property MostraEstrategias As Boolean
        Public Property MostraObservacoes As Boolean
        Public Property MostraObservacoesDisciplina As Boolean
        Public Property MostraAssinaturaEE As Boolean
        Public Property MostraFCTPAP As Boolean
    End Class

    Public ReadOnly Property Config As Configuracao
    Public Property AvaliacaoQualitativaGlobal As DataTable
    Public Property AvaliacaoGlobal As List(Of ParametroAvaliacao.Formula)

    Public Sub New(construtor As Construtor, configuracao As Configuracao)
        InitializeComponent()
        Config = configuracao
        txtNomeCurso.Value = construtor.NomeCurso
        txtAnoInicioFim.Value = construtor.AnoInicioFim
        txtTurma.Value = construtor.Turma
        txtAnoLetivoCorrente.Value = construtor.AnoLetivoCorrente
        txtPeriodo.Value = construtor.Periodo
        txtNomeMod.Value = construtor.NomeMod
        txtDiretorTurma.Value = construtor.DiretorTurma
        txtTituloDT.Value = construtor.TituloDT
        txtEncEducacao.Value = construtor.EncEducacao
        txtMorada.Value = construtor.Morada
        txtCodigoPostal.Value = construtor.CodigoPostal
        txtObservacoes.Value = construtor.Observacoes
        txtObservacoes.Visible = configuracao.MostraObservacoes
    End Sub

    ''' <summary>
    ''' The grades, one line per row.
    ''' </summary>
    Public Sub AddSource(dt As DataTable)
        DataSource = dt
    End Sub

    Public Sub AddSourceAvaliacaoQualitativaGlobal(dt As DataTable)
        AvaliacaoQualitativaGlobal = dt
    End Sub

    Public Sub AddSourceToAvaliacaoGlobal(parametros As List(Of ParametroAvaliacao.Formula))
        AvaliacaoGlobal = parametros
    End Sub
End Class
