' Links an Escalao_Sase text value to a Sige escalao, given as an integer key plus its name, under
' its own integer key. Values come through the constructor or the properties, with no lookup or
' conversion.
Namespace DALDTOsSASE
Public Class DTOEscaloesSaseSige
    Private _PK_EscalaoSaseSige As Integer
    Public Property PK_EscalaoSaseSige() As Integer
        Get
            Return _PK_EscalaoSaseSige
        End Get
        Set(Value As Integer)
            _PK_EscalaoSaseSige = Value
        End Set
    End Property

    ''' <summary>
    ''' The Sase side is text, while the Sige side is an integer key with a separate name. No
    ''' conversion between them happens in this class.
    ''' </summary>
    Private _Escalao_Sase As String
    Public Property Escalao_Sase() As String
        Get
            Return _Escalao_Sase
        End Get
        Set(Value As String)
            _Escalao_Sase = Value
        End Set
    End Property

    Private _FK_EscalaoSige As Integer
    Public Property FK_EscalaoSige() As Integer
        Get
            Return _FK_EscalaoSige
        End Get
        Set(Value As Integer)
            _FK_EscalaoSige = Value
        End Set
    End Property

    Private _Nome_EscalaoSige As String
    Public Property Nome_EscalaoSige() As String
        Get
            Return _Nome_EscalaoSige
        End Get
        Set(Value As String)
            _Nome_EscalaoSige = Value
        End Set
    End Property

    ''' <summary>
    ''' Parameters alternate Integer, String, Integer, String, in property order.
    ''' </summary>
    Public Sub New(PKEscalaoSaseSige As Integer, EscalaoSase As String, FKEscalaoSige As Integer, NomeEscalaoSige As String)
        _PK_EscalaoSaseSige = PKEscalaoSaseSige
        _Escalao_Sase = EscalaoSase
        _FK_EscalaoSige = FKEscalaoSige
        _Nome_EscalaoSige = NomeEscalaoSige
    End Sub
End Class
End Namespace
