' Holds one Dominio entry for an IdDisciplina and IdNivelEnsino pair, with its name and a
' NumeroConteudos count, all set by the single constructor and replaceable through properties. It
' has no parameterless constructor, so DtoDominiosPorDisciplinasNivelEnsinoCreche, which inherits
' from it, must forward these five values through MyBase.New.
Namespace DALDTOs
Public Class DtoDominiosPorDisciplinasNivelEnsino
    Private _idDominio As Integer
    Private _nomeDominio As String
    Private _idDisciplina As Integer
    Private _idNivelEnsino As Integer
    Private _numeroConteudos As Integer

    Public Property NumeroConteudos() As Integer
        Get
            Return _numeroConteudos
        End Get
        Set(ByVal value As Integer)
            _numeroConteudos = value
        End Set
    End Property

    Public Property IdDominio() As Integer
        Get
            Return _idDominio
        End Get
        Set(ByVal value As Integer)
            _idDominio = value
        End Set
    End Property

    Public Property NomeDominio() As String
        Get
            Return _nomeDominio
        End Get
        Set(ByVal value As String)
            _nomeDominio = value
        End Set
    End Property

    Public Property IdDisciplina() As Integer
        Get
            Return _idDisciplina
        End Get
        Set(ByVal value As Integer)
            _idDisciplina = value
        End Set
    End Property


    Public Property IdNivelEnsino() As Integer
        Get
            Return _idNivelEnsino
        End Get
        Set(ByVal value As Integer)
            _idNivelEnsino = value
        End Set
    End Property


    ''' <summary>
    ''' Parameter names differ from the fields only by the leading underscore, so each assignment is
    ''' unambiguous. Nothing is range-checked, so a negative numeroConteudos is stored as given.
    ''' </summary>
    Public Sub New(ByVal idDominio As Integer, ByVal nomeDominio As String, ByVal idDisciplina As Integer, ByVal idNivelEnsino As Integer, ByVal numeroConteudos As Integer)
        _idDominio = idDominio
        _nomeDominio = nomeDominio
        _idDisciplina = idDisciplina
        _idNivelEnsino = idNivelEnsino
        _numeroConteudos = numeroConteudos
    End Sub

End Class
End Namespace
