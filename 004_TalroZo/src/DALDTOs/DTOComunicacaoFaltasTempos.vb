' Holds seven per-period flags for one parent record, together with this entry's own key and the
' parent's key. Each of Falta_1Tempo through Falta_7Tempo is an independent Boolean. The class
' computes nothing from them, so any count or summary has to be built by the caller. The parent
' object keeps a reference to an instance of this class, and the link back through
' FK_ComunicacaoFalta is only as correct as whoever sets it.
Namespace DALDTOs
Public Class DTOComunicacaoFaltasTempos

    Private _PK_ComunicacaoFaltaTempo As Integer
    ''' <summary>
    ''' Not tied to any parent object here; the code that builds the pair must set it to the
    ''' parent's key.
    ''' </summary>
    Private _FK_ComunicacaoFalta As Integer
    ''' <summary>
    ''' Slot n maps to _Falta_nTempo; with slots 1 and 3 True, the object simply holds two True
    ''' flags, and no field records that the total is 2.
    ''' </summary>
    Private _Falta_1Tempo As Boolean
    Private _Falta_2Tempo As Boolean
    Private _Falta_3Tempo As Boolean
    Private _Falta_4Tempo As Boolean
    Private _Falta_5Tempo As Boolean
    Private _Falta_6Tempo As Boolean
    Private _Falta_7Tempo As Boolean

    Public Property PK_ComunicacaoFaltaTempo() As Integer
        Get
            Return _PK_ComunicacaoFaltaTempo
        End Get
        Set(ByVal Value As Integer)
            _PK_ComunicacaoFaltaTempo = Value
        End Set
    End Property
    Public Property FK_ComunicacaoFalta() As Integer
        Get
            Return _FK_ComunicacaoFalta
        End Get
        Set(ByVal Value As Integer)
            _FK_ComunicacaoFalta = Value
        End Set
    End Property
    Public Property Falta_1Tempo() As Boolean
        Get
            Return _Falta_1Tempo
        End Get
        Set(ByVal Value As Boolean)
            _Falta_1Tempo = Value
        End Set
    End Property
    Public Property Falta_2Tempo() As Boolean
        Get
            Return _Falta_2Tempo
        End Get
        Set(ByVal Value As Boolean)
            _Falta_2Tempo = Value
        End Set
    End Property
    Public Property Falta_3Tempo() As Boolean
        Get
            Return _Falta_3Tempo
        End Get
        Set(ByVal Value As Boolean)
            _Falta_3Tempo = Value
        End Set
    End Property
    Public Property Falta_4Tempo() As Boolean
        Get
            Return _Falta_4Tempo
        End Get
        Set(ByVal Value As Boolean)
            _Falta_4Tempo = Value
        End Set
    End Property
    Public Property Falta_5Tempo() As Boolean
        Get
            Return _Falta_5Tempo
        End Get
        Set(ByVal Value As Boolean)
            _Falta_5Tempo = Value
        End Set
    End Property
    Public Property Falta_6Tempo() As Boolean
        Get
            Return _Falta_6Tempo
        End Get
        Set(ByVal Value As Boolean)
            _Falta_6Tempo = Value
        End Set
    End Property
    Public Property Falta_7Tempo() As Boolean
        Get
            Return _Falta_7Tempo
        End Get
        Set(ByVal Value As Boolean)
            _Falta_7Tempo = Value
        End Set
    End Property

    ''' <summary>
    ''' Leaves both keys at 0 and every flag False, which reads the same as an entry with no periods
    ''' marked.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The seven Boolean parameters follow in slot order; since they share a type, a call that
    ''' shifts them by one position still compiles and marks the wrong periods.
    ''' </summary>
    Public Sub New(ByVal PKComunicacaoFaltaTempo As Integer, ByVal FKComunicacaoFalta As Integer, ByVal Falta1Tempo As Boolean, ByVal Falta2Tempo As Boolean, ByVal Falta3Tempo As Boolean, _
                    ByVal Falta4Tempo As Boolean, ByVal Falta5Tempo As Boolean, ByVal Falta6Tempo As Boolean, ByVal Falta7Tempo As Boolean)
        _PK_ComunicacaoFaltaTempo = PKComunicacaoFaltaTempo
        _FK_ComunicacaoFalta = FKComunicacaoFalta
        _Falta_1Tempo = Falta1Tempo
        _Falta_2Tempo = Falta2Tempo
        _Falta_3Tempo = Falta3Tempo
        _Falta_4Tempo = Falta4Tempo
        _Falta_5Tempo = Falta5Tempo
        _Falta_6Tempo = Falta6Tempo
        _Falta_7Tempo = Falta7Tempo
    End Sub

End Class
End Namespace
