' Holds a sub-entry linked to a parent key through IdAvaliacao, with two strings and a flag. Each
' value sits in a backing field that its property returns and stores unchanged.
Namespace DALDTOs
Public Class DtoAvaliacoesSubCategorias


    Private _IdAvaliacaoSubCatgoria As Integer
    Private _Sigla As String
    Private _Texto As String
    Private _IdAvaliacao As Integer
    Private _AparecerNaPauta As Boolean
    ''' <summary>
    ''' This flag is the only value the constructor does not take, so a new instance reports False
    ''' until the property is set.
    ''' </summary>
    Public Property aparecernapauta() As Boolean
        Get
            Return _AparecerNaPauta
        End Get
        Set(ByVal value As Boolean)
            _AparecerNaPauta = value
        End Set
    End Property


    Public Property IdAvaliacaoSubCatgoria() As Integer
        Get
            Return _IdAvaliacaoSubCatgoria
        End Get
        Set(ByVal value As Integer)
            _IdAvaliacaoSubCatgoria = value
        End Set
    End Property

    Public Property IdAvaliacao() As Integer
        Get
            Return _IdAvaliacao
        End Get
        Set(ByVal value As Integer)
            _IdAvaliacao = value
        End Set
    End Property


    Public Property Texto() As String
        Get
            Return _Texto
        End Get
        Set(ByVal value As String)
            _Texto = value
        End Set
    End Property

    Public Property Sigla() As String
        Get
            Return _Sigla
        End Get
        Set(ByVal value As String)
            _Sigla = value
        End Set
    End Property


    ''' <summary>
    ''' pkAvaliacao fills IdAvaliacao, the parent key, while pkAvaliacaoSubCatgoria fills the
    ''' instance's own key. Both are Integer, so their order matters.
    ''' </summary>
    Public Sub New(pkAvaliacaoSubCatgoria As Integer, pkAvaliacao As Integer, sigla As String, texto As String)
        Me._IdAvaliacaoSubCatgoria = pkAvaliacaoSubCatgoria
        Me._IdAvaliacao = pkAvaliacao
        Me._Sigla = sigla
        Me._Texto = texto
    End Sub
End Class

End Namespace
