' Carries one count row keyed by a string Escalao and its integer key PK_Escalao, together with a
' Total and an Ano; the constructor fills all four at once and nothing is validated or derived.
Namespace DALDTOsSASE
Public Class DTOAlunosAse

    Private _Escalao As String

    Private _Total As Integer
    Private _Ano As Integer
    ''' <summary>
    ''' Auto-implemented, unlike the other three properties, so the constructor sets it through the
    ''' property rather than through a backing field.
    ''' </summary>
    Public Property PK_Escalao As Integer

    Public Property Ano() As Integer
        Get
            Return _Ano
        End Get

        Set(ByVal value As Integer)
            _Ano = value
        End Set
    End Property

    Public Property Escalao() As String
        Get
            Return _Escalao
        End Get

        Set(ByVal value As String)
            _Escalao = value
        End Set
    End Property

    Public Property Total() As Integer
        Get
            Return _Total
        End Get

        Set(ByVal value As Integer)
            _Total = value
        End Set
    End Property

    Public Sub New(ByVal escalao As String, ByVal total As Integer, ByVal ano As Integer, ByVal pkEscalao As Integer)
        _Escalao = escalao
        _Total = total
        _Ano = ano
        Me.PK_Escalao = pkEscalao
    End Sub

End Class
End Namespace
