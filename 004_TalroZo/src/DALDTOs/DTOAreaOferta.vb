' Carries an offered area: its name, key and numeric area code. The constructor sets all three,
' and the properties allow edits.
Namespace DALDTOs
Public Class DTOAreaOferta

    Private _Nome As String
    Private _Pk_Area As Integer
    Private _CodigoArea As Integer

    Public Property Nome() As String
        Get
            Return _Nome
        End Get
        Set(ByVal value As String)
            _Nome = value
        End Set
    End Property
    Public Property Pk_Area() As Integer
        Get
            Return _Pk_Area
        End Get
        Set(ByVal value As Integer)
            _Pk_Area = value
        End Set
    End Property

    Public Property CodigoArea() As Integer
        Get
            Return _CodigoArea
        End Get
        Set(ByVal value As Integer)
            _CodigoArea = value
        End Set
    End Property
    ''' <summary>
    ''' The parameter spelled Pk_Aria fills Pk_Area. Arguments bind by position, so New("X", 3, 140)
    ''' gives key 3 and code 140.
    ''' </summary>
    Public Sub New(ByVal Nome As String, ByVal Pk_Aria As Integer, ByVal CodigoArea As Integer)
        _Nome = Nome
        _Pk_Area = Pk_Aria
        _CodigoArea = CodigoArea
    End Sub
End Class
End Namespace
