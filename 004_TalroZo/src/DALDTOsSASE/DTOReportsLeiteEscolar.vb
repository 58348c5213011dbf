' Holds one row of a leite escolar report: a guia de remessa number, lote, validity date, packet
' counts, ofício number, guia dispatch date and counts of alunos matriculados and beneficiados.
' DataValidade and DataEnvioGuia are kept as strings, so the object does no date parsing or
' validation. Every value is set by the constructor and can be replaced through its property, and
' none is derived from another.
Imports InovarDal.Utils

Namespace DALDTOsSASE
Public Class DTOReportsLeiteEscolar
    Private _NumGuiaRemessa As Integer
    Public Property NumGuiaRemessa() As Integer
        Get
            Return _NumGuiaRemessa
        End Get
        Set(Value As Integer)
            _NumGuiaRemessa = Value
        End Set
    End Property


    Private _Lote As String
    Public Property Lote() As String
        Get
            Return _Lote
        End Get
        Set(Value As String)
            _Lote = Value
        End Set
    End Property


    ''' <summary>
    ''' As a String, this keeps whatever text the caller supplies. Comparing or sorting it orders
    ''' characters, not calendar dates.
    ''' </summary>
    Private _DataValidade As String
    Public Property DataValidade() As String
        Get
            Return _DataValidade
        End Get
        Set(Value As String)
            _DataValidade = Value
        End Set
    End Property


    Private _EmbalagemIndividualPacotes As Integer
    Public Property EmbalagemIndividualPacotes() As Integer
        Get
            Return _EmbalagemIndividualPacotes
        End Get
        Set(Value As Integer)
            _EmbalagemIndividualPacotes = Value
        End Set
    End Property

    Private _NumOficio As Integer
    Public Property NumOficio() As Integer
        Get
            Return _NumOficio
        End Get
        Set(Value As Integer)
            _NumOficio = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as text like DataValidade, with no parsing or format check.
    ''' </summary>
    Private _DataEnvioGuia As String
    Public Property DataEnvioGuia() As String
        Get
            Return _DataEnvioGuia
        End Get
        Set(Value As String)
            _DataEnvioGuia = Value
        End Set
    End Property


    ''' <summary>
    ''' PacotesParaRepor, PacotesRepostos and PacotesMesAnterior are independent integers. Nothing
    ''' here adds or subtracts them, and negative counts are stored as given.
    ''' </summary>
    Private _PacotesParaRepor As Integer
    Public Property PacotesParaRepor() As Integer
        Get
            Return _PacotesParaRepor
        End Get
        Set(Value As Integer)
            _PacotesParaRepor = Value
        End Set
    End Property

    Private _PacotesRepostos As Integer
    Public Property PacotesRepostos() As Integer
        Get
            Return _PacotesRepostos
        End Get
        Set(Value As Integer)
            _PacotesRepostos = Value
        End Set
    End Property

    Private _PacotesMesAnterior As Integer
    Public Property PacotesMesAnterior() As Integer
        Get
            Return _PacotesMesAnterior
        End Get
        Set(Value As Integer)
            _PacotesMesAnterior = Value
        End Set
    End Property

    ''' <summary>
    ''' Not checked against AlunosBeneficiados: a row with 30 beneficiados and 25 matriculados is
    ''' accepted.
    ''' </summary>
    Private _AlunosMatriculados As Integer
    Public Property AlunosMatriculados() As Integer
        Get
            Return _AlunosMatriculados
        End Get
        Set(Value As Integer)
            _AlunosMatriculados = Value
        End Set
    End Property

    Private _AlunosBeneficiados As Integer
    Public Property AlunosBeneficiados() As Integer
        Get
            Return _AlunosBeneficiados
        End Get
        Set(Value As Integer)
            _AlunosBeneficiados = Value
        End Set
    End Property


    ''' <summary>
    ''' Eleven positional parameters. The last two are written alunosMatriculados and
    ''' alunosBeneficiados in lower case, which Visual Basic treats as the property names. Inside
    ''' New these parameters hide the properties, so the assignments go straight to the underscored
    ''' fields.
    ''' </summary>
    Public Sub New(NumGuiaRemessa As Integer, Lote As String, DataValidade As String, EmbalagemIndividualPacotes As Integer, NumOficio As Integer, DataEnvioGuia As String, PacotesParaRepor As Integer, PacotesRepostos As Integer, PacotesMesAnterior As Integer, alunosMatriculados As Integer, alunosBeneficiados As Integer)
        _NumGuiaRemessa = NumGuiaRemessa
        _Lote = Lote
        _DataValidade = DataValidade
        _EmbalagemIndividualPacotes = EmbalagemIndividualPacotes
        _NumOficio = NumOficio
        _DataEnvioGuia = DataEnvioGuia
        _PacotesParaRepor = PacotesParaRepor
        _PacotesRepostos = PacotesRepostos
        _PacotesMesAnterior = PacotesMesAnterior
        _AlunosMatriculados = alunosMatriculados
        _AlunosBeneficiados = alunosBeneficiados
    End Sub
End Class
End Namespace
