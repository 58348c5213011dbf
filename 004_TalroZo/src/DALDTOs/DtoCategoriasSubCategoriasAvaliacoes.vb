' Carries one evaluation category paired with one of its subcategories: an integer id, a sigla
' string and a text string for each side. All six values are set together by the constructor. They
' can then be read or replaced through plain getter and setter properties that do no checking, so
' empty strings, Nothing and zero ids are stored exactly as given.
Namespace DALDTOs
Public Class DtoCategoriasSubCategoriasAvaliacoes


    Private _IdCategoriaAvaliacao As Integer
    Private _IdSubCatgoriaAvaliacao As Integer
    Private _SiglaCategoria As String
    Private _SiglaSubCategoria As String
    Private _TextoCategoria As String
    Private _TextoSubCategoria As String


    Property IdCategoriaAvaliacao As Integer

        Get
            Return _IdCategoriaAvaliacao
        End Get
        Set(value As Integer)
            _IdCategoriaAvaliacao = value
        End Set

    End Property

    Property IdSubCatgoriaAvaliacao As Integer

        Get
            Return _IdSubCatgoriaAvaliacao
        End Get
        Set(value As Integer)
            _IdSubCatgoriaAvaliacao = value
        End Set

    End Property

    Property TextoCategoria As String
        Get
            Return _TextoCategoria
        End Get
        Set(value As String)
            _TextoCategoria = value
        End Set
    End Property

    Property TextoSubCategoria As String
        Get
            Return _TextoSubCategoria
        End Get
        Set(value As String)
            _TextoSubCategoria = value
        End Set
    End Property

    Property SiglaCategoria As String
        Get
            Return _SiglaCategoria
        End Get
        Set(value As String)
            _SiglaCategoria = value
        End Set
    End Property

    Property SiglaSubCategoria As String
        Get
            Return _SiglaSubCategoria
        End Get
        Set(value As String)
            _SiglaSubCategoria = value
        End Set
    End Property
    ''' <summary>
    ''' The argument order differs from the field order. Both ids come first, category then
    ''' subcategory. Next comes the subcategory sigla before the category sigla, so swapping the
    ''' third and fourth arguments silently mixes up the two siglas. The two texts come last,
    ''' category first.
    ''' </summary>
    Public Sub New(ByVal pkAvaliacao As Integer, ByVal pkAvaliacaoSubCatgoria As Integer, siglaSubCategoria As String,
                   siglaCategoria As String, ByVal textoCategoria As String, ByVal textoSucategoria As String)
        _IdCategoriaAvaliacao = pkAvaliacao
        _IdSubCatgoriaAvaliacao = pkAvaliacaoSubCatgoria
        _SiglaCategoria = siglaCategoria
        _SiglaSubCategoria = siglaSubCategoria
        _TextoCategoria = textoCategoria
        _TextoSubCategoria = textoSucategoria

    End Sub

End Class
End Namespace
