' Pairs a descriptor text with its domain name and a dictionary of evaluations keyed by Integer
' with String values. The constructor takes descritor, then dominio, then the dictionary, and
' stores the dictionary reference it receives. Changes made through the caller's reference
' therefore show up in Avaliacao, and Nothing is stored as given.
Namespace DALDTOs
Public Class DtoDescritorComAvaliacao

    Private _Descritor As String
    Private _Dominio As String
    Private _Avaliacao As Dictionary(Of Integer, String)

    Public Property Dominio As String
        Set(value As String)
            _Dominio = value
        End Set

        Get
            Return _Dominio
        End Get
    End Property

    Public Property Descritor As String
        Set(value As String)
            _Descritor = value
        End Set

        Get
            Return _Descritor
        End Get
    End Property

    Public Property Avaliacao As Dictionary(Of Integer, String)
        Set(value As Dictionary(Of Integer, String))
            _Avaliacao = value
        End Set

        Get
            Return _Avaliacao
        End Get
    End Property

    Public Sub New(ByVal descritor As String, ByVal dominio As String, ByVal dicIdAvalicacaoSigla As Dictionary(Of Integer, String))
        _Descritor = descritor
        _Avaliacao = dicIdAvalicacaoSigla
        _Dominio = dominio
    End Sub

End Class
End Namespace
