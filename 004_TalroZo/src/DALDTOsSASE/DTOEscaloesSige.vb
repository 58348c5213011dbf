' Holds one Sige escalao: an integer ID, a name, a textual type and a default flag, all set by the
' constructor.
Namespace DALDTOsSASE
Public Class DTOEscaloesSige
    Private _ID_Escalao As Integer
    Public Property ID_Escalao() As Integer
        Get
            Return _ID_Escalao
        End Get
        Set(Value As Integer)
            _ID_Escalao = Value
        End Set
    End Property

    Private _Nome_Escalao As String
    Public Property Nome_Escalao() As String
        Get
            Return _Nome_Escalao
        End Get
        Set(Value As String)
            _Nome_Escalao = Value
        End Set
    End Property

    ''' <summary>
    ''' Free text rather than an enumeration, so any string, including Nothing, is accepted.
    ''' </summary>
    Private _Tipo_Escalao As String
    Public Property Tipo_Escalao() As String
        Get
            Return _Tipo_Escalao
        End Get
        Set(Value As String)
            _Tipo_Escalao = Value
        End Set
    End Property

    ''' <summary>
    ''' A per-instance flag. Nothing here ensures that only one escalao in a set has it True.
    ''' </summary>
    Private _Escalao_PorDefeito As Boolean
    Public Property Escalao_PorDefeito() As Boolean
        Get
            Return _Escalao_PorDefeito
        End Get
        Set(Value As Boolean)
            _Escalao_PorDefeito = Value
        End Set
    End Property

    ''' <summary>
    ''' The key here is ID_Escalao, filled from the IDEscalao parameter, unlike the PK_ names used
    ''' by the other classes.
    ''' </summary>
    Public Sub New(IDEscalao As Integer, NomeEscalao As String, TipoEscalao As String, EscalaoPorDefeito As Boolean)
        _ID_Escalao = IDEscalao
        _Nome_Escalao = NomeEscalao
        _Tipo_Escalao = TipoEscalao
        _Escalao_PorDefeito = EscalaoPorDefeito
    End Sub
End Class
End Namespace
