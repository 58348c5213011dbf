' Describes one descriptor under a conteudo, with its level id and an optional list of
' DtoAnosDescritores. One constructor takes the list, and the other leaves ListaAnosDescritivos
' Nothing. Code reading the list must therefore check for Nothing when the object may have come
' from the four-argument form.
Namespace DALDTOs
Public Class DtoDescritoresPorConteudo

    Private _idDescritor As Integer
    Private _nomeDescritor As String
    Private _idConteudo As Integer
    Private _listaAnosDescritivos As List(Of DtoAnosDescritores)
    Private _idNivel As Integer

    Property ListaAnosDescritivos As List(Of DtoAnosDescritores)
        Get
            Return _listaAnosDescritivos
        End Get
        Set(value As List(Of DtoAnosDescritores))
            _listaAnosDescritivos = value
        End Set
    End Property

    Property IdDescritor As Integer
        Get
            Return _idDescritor
        End Get
        Set(value As Integer)
            _idDescritor = value
        End Set
    End Property

    Property NomeDescritor As String
        Get
            Return _nomeDescritor
        End Get
        Set(value As String)
            _nomeDescritor = value
        End Set
    End Property

    Property IdConteudo As Integer
        Get
            Return _idConteudo
        End Get
        Set(value As Integer)
            _idConteudo = value
        End Set
    End Property

    Property IdNivel As Integer
        Get
            Return _idNivel
        End Get
        Set(value As Integer)
            _idNivel = value
        End Set
    End Property

    ''' <summary>
    ''' The list is assigned through the ListaAnosDescritivos property, which only stores the
    ''' reference. The caller's list is shared rather than copied, and Nothing is accepted.
    ''' </summary>
    Public Sub New(idDescritor As Integer, nomeDescritor As String, idConteudo As Integer,
                   lista As List(Of DtoAnosDescritores), idNivel As Integer)

        _idDescritor = idDescritor
        _nomeDescritor = nomeDescritor
        _idConteudo = idConteudo
        ListaAnosDescritivos = lista
        _idNivel = idNivel

    End Sub

    ''' <summary>
    ''' Same as the five-argument form without the list, which therefore stays Nothing.
    ''' </summary>
    Public Sub New(idDescritor As Integer, nomeDescritor As String, idConteudo As Integer,
                   idNivel As Integer)

        _idDescritor = idDescritor
        _nomeDescritor = nomeDescritor
        _idConteudo = idConteudo
        _idNivel = idNivel

    End Sub

End Class
End Namespace
