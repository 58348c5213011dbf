' Carries one travel-insurance requisition: its key, the school grouping it belongs to, the school
' name, number, date, description, amount and notes, plus the list of students attached to it. The
' constructor fills every field, and all properties stay writable afterwards.
Namespace DALDTOsSASE
Public Class DTOSeguroViagem
    Private _PK_SeguroViagem As Integer
    Private _FK_EscolaAgrupamento As Integer
    Private _Nome_Escola As String
    Private _Numero_Requisicao As Integer
    ''' <summary>
    ''' Kept as a String, not a Date, so any parsing or formatting is left to the code that fills
    ''' and reads it.
    ''' </summary>
    Private _Data_Requisicao As String
    Private _Descricao_Requisicao As String
    Private _Valor_Requisicao As Double
    Private _Observacoes_Requisicao As String
    ''' <summary>
    ''' Holds a reference to the caller's list; List is a reference type, so adding or removing
    ''' items through either reference changes the same list. It is Nothing when the caller passes
    ''' Nothing, and nothing here checks for that.
    ''' </summary>
    Private _Lista_Alunos_Subsidio As List(Of DTOAlunoSeguroViagem)

#Region "Gets & Sets"
    Public Property PK_SeguroViagem() As Integer
        Get
            Return _PK_SeguroViagem
        End Get

        Set(ByVal value As Integer)
            _PK_SeguroViagem = value
        End Set
    End Property

    Public Property FK_EscolaAgrupamento() As Integer
        Get
            Return _FK_EscolaAgrupamento
        End Get

        Set(ByVal value As Integer)
            _FK_EscolaAgrupamento = value
        End Set
    End Property

    Public Property Nome_Escola() As String
        Get
            Return _Nome_Escola
        End Get

        Set(ByVal value As String)
            _Nome_Escola = value
        End Set
    End Property

    Public Property Numero_Requisicao() As Integer
        Get
            Return _Numero_Requisicao
        End Get

        Set(ByVal value As Integer)
            _Numero_Requisicao = value
        End Set
    End Property

    Public Property Data_Requisicao() As String
        Get
            Return _Data_Requisicao
        End Get

        Set(ByVal value As String)
            _Data_Requisicao = value
        End Set
    End Property

    Public Property Descricao_Requisicao() As String
        Get
            Return _Descricao_Requisicao
        End Get

        Set(ByVal value As String)
            _Descricao_Requisicao = value
        End Set
    End Property

    ''' <summary>
    ''' Not summed from the students in Lista_Alunos_Subsidio; it is whatever value the caller
    ''' passes.
    ''' </summary>
    Public Property Valor_Requisicao() As Double
        Get
            Return _Valor_Requisicao
        End Get

        Set(ByVal value As Double)
            _Valor_Requisicao = value
        End Set
    End Property

    Public Property Observacoes_Requisicao() As String
        Get
            Return _Observacoes_Requisicao
        End Get

        Set(ByVal value As String)
            _Observacoes_Requisicao = value
        End Set
    End Property

    Public Property Lista_Alunos_Subsidio() As List(Of DTOAlunoSeguroViagem)
        Get
            Return _Lista_Alunos_Subsidio
        End Get

        Set(ByVal value As List(Of DTOAlunoSeguroViagem))
            _Lista_Alunos_Subsidio = value
        End Set
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Nine positional arguments, four of them String (name, date, description, notes); a swapped
    ''' pair of strings compiles without warning, so call sites must follow this exact order.
    ''' </summary>
    Public Sub New(ByVal PKSeguroViagem As Integer, ByVal FKEscolaAgrupamento As Integer, ByVal NomeEscola As String, ByVal NumeroRequisicao As Integer, _
                   ByVal DataRequisicao As String, ByVal DescricaoRequisicao As String, ByVal ValorRequisicao As Double, ByVal ObservacoesRequisicao As String, _
                   ByVal ListaAlunosSubsidio As List(Of DTOAlunoSeguroViagem))
        _PK_SeguroViagem = PKSeguroViagem
        _FK_EscolaAgrupamento = FKEscolaAgrupamento
        _Nome_Escola = NomeEscola
        _Numero_Requisicao = NumeroRequisicao
        _Data_Requisicao = DataRequisicao
        _Descricao_Requisicao = DescricaoRequisicao
        _Valor_Requisicao = ValorRequisicao
        _Observacoes_Requisicao = ObservacoesRequisicao
        _Lista_Alunos_Subsidio = ListaAlunosSubsidio
    End Sub

#End Region

End Class
End Namespace
