' Describes one conteudo inside a dominio, with its descriptor list and a stored descriptor count.
' The count is a separate field. The list constructor fills it from the list, and the count-only
' constructor takes it as a number and leaves the list Nothing. Later changes to ListaDescritores,
' or to the list's contents, never update NumeroDescritivos.
Namespace DALDTOs
Public Class DtoConteudosPorDominio

    Private _idConteudo As Integer
    Private _nomeConteudo As String
    Private _idDominio As Integer
    Private _numeroDescritores As Integer
    Private _listaDescritores As List(Of DtoDescritoresPorConteudo)

    ''' <summary>
    ''' Returns the stored count, not ListaDescritores.Count. After the count-only constructor it
    ''' can be nonzero while the list is Nothing.
    ''' </summary>
    Property NumeroDescritivos As Integer
        Get
            Return _numeroDescritores
        End Get
        Set(value As Integer)
            _numeroDescritores = value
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

    Property NomeConteudo As String
        Get
            Return _nomeConteudo
        End Get
        Set(value As String)
            _nomeConteudo = value
        End Set
    End Property

    Property IdDominio As Integer
        Get
            Return _idDominio
        End Get
        Set(value As Integer)
            _idDominio = value
        End Set
    End Property

    Property ListaDescritores As List(Of DtoDescritoresPorConteudo)
        Get
            Return _listaDescritores
        End Get
        Set(value As List(Of DtoDescritoresPorConteudo))
            _listaDescritores = value
        End Set
    End Property

    ''' <summary>
    ''' Reads listaDescritivos.Count, so the list must not be Nothing; a list of 4 items gives
    ''' NumeroDescritivos = 4. The list is kept by reference, so items added to it afterwards show
    ''' in ListaDescritores but not in the count.
    ''' </summary>
    Public Sub New(idConteudo As Integer, nomeConteudo As String, idDominio As Integer,
                   listaDescritivos As List(Of DtoDescritoresPorConteudo))

        _idConteudo = idConteudo
        _nomeConteudo = nomeConteudo
        _idDominio = idDominio
        _listaDescritores = listaDescritivos
        _numeroDescritores = listaDescritivos.Count

    End Sub

    Public Sub New(idConteudo As Integer, nomeConteudo As String, idDominio As Integer,
                  numeroDescritivos As Integer)

        _idConteudo = idConteudo
        _nomeConteudo = nomeConteudo
        _idDominio = idDominio
        _numeroDescritores = numeroDescritivos

    End Sub

End Class
End Namespace
