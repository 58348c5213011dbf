' Pairs a candidatura-alinea key with an alinea key and that alinea's name, set by the constructor
' or the properties.
Namespace DALDTOsSASE
Public Class DTOCandidaturaAlinea
    Private _PK_CandidaturaAlinea As Integer
    Public Property PK_CandidaturaAlinea() As Integer
        Get
            Return _PK_CandidaturaAlinea
        End Get
        Set(Value As Integer)
            _PK_CandidaturaAlinea = Value
        End Set
    End Property

    Private _FK_Alinea As Integer
    Public Property FK_Alinea() As Integer
        Get
            Return _FK_Alinea
        End Get
        Set(Value As Integer)
            _FK_Alinea = Value
        End Set
    End Property

    Private _Nome_Alinea As String
    Public Property Nome_Alinea() As String
        Get
            Return _Nome_Alinea
        End Get
        Set(Value As String)
            _Nome_Alinea = Value
        End Set
    End Property

    ''' <summary>
    ''' Nome_Alinea is stored beside FK_Alinea without any lookup, so the two can disagree if a
    ''' caller changes only one of them.
    ''' </summary>
    Public Sub New(PKCandidaturaAlinea As Integer, FKAlinea As Integer, NomeAlinea As String)
        _PK_CandidaturaAlinea = PKCandidaturaAlinea
        _FK_Alinea = FKAlinea
        _Nome_Alinea = NomeAlinea
    End Sub
End Class
End Namespace
