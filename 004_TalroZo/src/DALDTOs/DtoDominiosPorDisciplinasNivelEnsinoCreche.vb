' Extends DtoDominiosPorDisciplinasNivelEnsino with an IdadeMinima and IdadeMaxima pair.
Namespace DALDTOs
Public Class DtoDominiosPorDisciplinasNivelEnsinoCreche
    Inherits DtoDominiosPorDisciplinasNivelEnsino
    Private _idadeMinima As Integer
    Private _idadeMaxima As Integer

    Public Property IdadeMinima() As Integer
        Get
            Return _idadeMinima
        End Get
        Set(ByVal value As Integer)
            _idadeMinima = value
        End Set
    End Property


    Public Property IdadeMaxima() As Integer
        Get
            Return _idadeMaxima
        End Get
        Set(ByVal value As Integer)
            _idadeMaxima = value
        End Set
    End Property

    Public Sub New(ByVal idDominio As Integer, ByVal nomeDominio As String, ByVal idDisciplina As Integer, ByVal idNivelEnsino As Integer, numeroConteudos As Integer, ByVal idadeMinima As Integer, ByVal idadeMaxima As Integer)
        ' The base has no parameterless constructor, so this call must come first and pass the
        ' five shared values. The age pair is then stored unchecked, so an IdadeMinima greater
        ' than IdadeMaxima is accepted.
        MyBase.New(idDominio, nomeDominio, idDisciplina, idNivelEnsino, numeroConteudos)
        _idadeMinima = idadeMinima
        _idadeMaxima = idadeMaxima
    End Sub
End Class
End Namespace
