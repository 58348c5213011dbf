''' <summary>
''' The assessment record of a pupil in a period: the grades of each subject, the profile by
''' domain and the global observations.
''' </summary>
Partial Public Class EB234
    Inherits Telerik.Reporting.Report

    Public Class Construtor
        Public Property IDRelatorio As String
        Public Property CicloEnsino As String
        Public Property Ano As String
        Public Property Turma As String
        Public Property AnoLetivo As String
        Public Property Periodo As String
        Public Property NomeAluno As String
        Public Property NumeroAluno As String
        Public Property FotoAluno As System.Drawing.Image
        Public Property ObservacoesGlobais As String
        Public Property MedidasApoio As String
        Public Property Transita As String
        Public Property Alineas As String
        Public Property TituloDocente As String
        Public Property NomeDocente As String
    End Class

    Public Class Configuracao
        Public Property Intercalar As Boolean
        Public Property MostraTransita As Boolean
        Public Property MostraAvaliacaoGlobal As Boolean
        Public Property DisciplinaNaMesmaPagina As Boolean
    End Class

    ''' <summary>
    ''' A grade of the profile: the subject, the domain and parameter with their order, the grade
    ''' and the parameter's summary.
    ''' </summary>
    Public Class PerfilDominioRaw
        Public Property Disc1 As String
        Public Property Dominio As String
        Public Property OrdemDominio As Integer
        Public Property Parametro As String
        Public Property OrdemParametro As Integer
        Public Property Nota As String
        Public Property SinteseParametro As String
    End Class

    Public ReadOnly Property Config As Configuracao
    Public Property PerfilDominios As List(Of PerfilDominioRaw)

    Public Sub New(construtor As Construtor, configuracao As Configuracao)
        InitializeComponent()
        Config = configuracao
        txtIDRelatorio.Value = construtor.IDRelatorio
        txtCicloEnsino.Value = construtor.CicloEnsino
        txtAno.Value = construtor.Ano
        txtTurma.Value = construtor.Turma
        txtAnoLetivo.Value = construtor.AnoLetivo
        txtPeriodo.Value = construtor.Periodo
        txtNomeAluno.Value = construtor.NomeAluno
        txtNumeroAluno.Value = construtor.NumeroAluno
        picFotoAluno.Value = construtor.FotoAluno
        txtObservacoesGlobais.Value = construtor.ObservacoesGlobais
        txtMedidasApoio.Value = construtor.MedidasApoio
        txtTransita.Value = construtor.Transita
        txtTransita.Visible = configuracao.MostraTransita
        txtAlineas.Value = construtor.Alineas
        txtTituloDocente.Value = construtor.TituloDocente
        txtNomeDocente.Value = construtor.NomeDocente
    End Sub

    ''' <summary>
    ''' The grades of the subjects, one line per row.
    ''' </summary>
    Public Sub AddSource(dt As DataTable)
        DataSource = dt
    End Sub

    ''' <summary>
    ''' The profile, by the order of its domains and parameters.
    ''' </summary>
    Public Sub AddSourceToPerfilDominios(perfil As IEnumerable(Of PerfilDominioRaw))
        PerfilDominios = perfil.OrderBy(Function(x) x.OrdemDominio).ThenBy(Function(x) x.OrdemParametro).ToList()
    End Sub
End Class
