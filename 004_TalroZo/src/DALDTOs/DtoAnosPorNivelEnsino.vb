' Pairs an integer year key with a level key and a display name, each kept in a backing field that
' its property returns and stores unchanged.
Namespace DALDTOs
Public Class DtoAnosPorNivelEnsino
    Private _idAno As Integer

    Public Property IdAno() As Integer
        Get
            Return _idAno
        End Get
        Set(ByVal value As Integer)
            _idAno = Value
        End Set
    End Property
    Private _idNivelEnsino As Integer

    Public Property IdNivelEnsino() As Integer
        Get
            Return _idNivelEnsino
        End Get
        Set(ByVal value As Integer)
            _idNivelEnsino = value
        End Set
    End Property
    Private _nomeAno As String

    Public Property NomeAno() As String
        Get
            Return _nomeAno
        End Get
        Set(value As String)
            _nomeAno = value
        End Set
    End Property

    ''' <summary>
    ''' The order is idAno, idNivelEnsino, nomeAno. The two integers swap silently if they are
    ''' passed in the wrong places.
    ''' </summary>
    Public Sub New(idAno As Integer, idNivelEnsino As Integer, nomeAno As String)
        _idAno = idAno
        _nomeAno = nomeAno
        _idNivelEnsino = idNivelEnsino
    End Sub
End Class

End Namespace
