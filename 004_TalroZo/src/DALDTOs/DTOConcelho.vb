' Pairs a key with a name for one Concelho entry; the only constructor takes both values, so every
' instance starts with the two filled in.
Namespace DALDTOs
Public Class DTOConcelho
    Private _PK_Concelho As Integer
    Private _Concelho As String
    Public Property PK_Concelho() As Integer
        Get
            Return _PK_Concelho
        End Get
        Set(ByVal Value As Integer)
            _PK_Concelho = Value
        End Set
    End Property
    Public Property Concelho() As String
        Get
            Return _Concelho
        End Get
        Set(ByVal Value As String)
            _Concelho = Value
        End Set
    End Property
    ''' <summary>
    ''' The NomeConcelho argument is stored in Concelho.
    ''' </summary>
    Public Sub New(ByVal PKConcelho As Integer, ByVal NomeConcelho As String)
        _PK_Concelho = PKConcelho
        _Concelho = NomeConcelho
    End Sub
End Class
End Namespace
