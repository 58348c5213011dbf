' Carries a pair of integer identifiers, idDisciplina and idGrupo, set together by the only
' constructor and changeable afterwards through plain properties.
Namespace DTOs
Public Class DTODisciplina
    Private _idDisciplina As Integer

    Public Property idDisciplina() As Integer
        Get
            Return _idDisciplina
        End Get
        Set(ByVal value As Integer)
            _idDisciplina = value
        End Set
    End Property

    Private _idGrupo As Integer

    Public Property idGrupo() As Integer
        Get
            Return _idGrupo
        End Get
        Set(ByVal value As Integer)
            _idGrupo = value
        End Set
    End Property

    ''' <summary>
    ''' With no parameterless constructor, both integers must be supplied when the object is
    ''' created.
    ''' </summary>
    Public Sub New(pkDisciplina As Integer, pkGrupo As Integer)
        _idDisciplina = pkDisciplina
        _idGrupo = pkGrupo
    End Sub

End Class
End Namespace
