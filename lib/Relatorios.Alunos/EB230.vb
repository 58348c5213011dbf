''' <summary>
''' The record of a student's certificates, citizenship projects and integrated language learning
''' over the school years.
''' </summary>
Partial Public Class EB230
    Inherits Telerik.Reporting.Report

    ''' <summary>
    ''' The header values the constructor copies into the report's text boxes; changing a Construtor
    ''' after the report is built does not change the report.
    ''' </summary>
    Public Class Construtor
        Public Property IDRelatorio As String
        Public Property NomeAluno As String
        Public Property TipoDocumento As String
        Public Property NumeroDocumento As String
        Public Property OrgaoGestao As String
        Public Property NomeOrgaoGestao As String
    End Class

    ''' <summary>
    ''' One record of the report: ToReport binds a list of these. The three lists start empty rather
    ''' than Nothing, so the Tem flags are False until lines are added.
    ''' </summary>
    Public Class Dados
        Public Property LinhasRegistoCertificadoAluno As New List(Of RegistoCertificadoAluno)
        Public Property LinhasRegistoCidadaniaDesenvolvimento As New List(Of RegistoCidadaniaDesenvolvimento)
        Public Property LinhasRegistoAprendizagemIntegradaConteudosLingua As New List(Of RegistoAprendizagemIntegradaConteudosLingua)

        ''' <summary>Each part of the record is printed when it has lines.</summary>
        Public ReadOnly Property TemRegistoCertificadoAluno As Boolean
            Get
                Return LinhasRegistoCertificadoAluno IsNot Nothing AndAlso LinhasRegistoCertificadoAluno.Any()
            End Get
        End Property

        ''' <summary>
        ''' Like TemRegistoCertificadoAluno, this is False both for an empty list and for a list set
        ''' to Nothing, so a caller may clear a part either way without an exception.
        ''' </summary>
        Public ReadOnly Property TemRegistoCidadaniaDesenvolvimento As Boolean
            Get
                Return LinhasRegistoCidadaniaDesenvolvimento IsNot Nothing AndAlso LinhasRegistoCidadaniaDesenvolvimento.Any()
            End Get
        End Property

        Public ReadOnly Property TemRegistoAprendizagemIntegradaConteudosLingua As Boolean
            Get
                Return LinhasRegistoAprendizagemIntegradaConteudosLingua IsNot Nothing AndAlso LinhasRegistoAprendizagemIntegradaConteudosLingua.Any()
            End Get
        End Property
    End Class

    Public Class RegistoCertificadoAluno
        Public Property AnoLetivo As String
        Public Property Projeto As String
    End Class

    ''' <summary>
    ''' A line of the citizenship part, which also gives the domain of the project.
    ''' </summary>
    Public Class RegistoCidadaniaDesenvolvimento
        Public Property AnoLetivo As String
        Public Property Projeto As String
        Public Property Dominio As String
    End Class

    ''' <summary>
    ''' A line of the integrated language learning part: its school year, year, project, subject and
    ''' qualitative mention.
    ''' </summary>
    Public Class RegistoAprendizagemIntegradaConteudosLingua
        Public Property AnoLetivo As String
        Public Property Ano As String
        Public Property Projeto As String
        Public Property Disciplina As String
        Public Property MencaoQualitativa As String
    End Class

    ''' <summary>
    ''' InitializeComponent must run first, because it creates the text boxes that the following
    ''' lines fill.
    ''' </summary>
    Public Sub New(construtor As Construtor)
        InitializeComponent()
        txtIDRelatorio.Value = construtor.IDRelatorio
        txtNomeAluno.Value = construtor.NomeAluno
        txtTipoDocumento.Value = construtor.TipoDocumento
        txtNumeroDocumento.Value = construtor.NumeroDocumento
        txtOrgaoGestao.Value = construtor.OrgaoGestao
        txtNomeOrgaoGestao.Value = construtor.NomeOrgaoGestao
    End Sub

    ''' <summary>
    ''' Binds the report to the records and returns it.
    ''' </summary>
    Public Function ToReport(dados As List(Of Dados)) As EB230
        ' The list is bound as given and not copied. A second call replaces the source.
        DataSource = dados
        Return Me
    End Function
End Class
