''' <summary>
''' Declared in namespace TalroZo, not TalroZo.DTOs like the other carriers, so callers need that
''' namespace imported to use it.
''' </summary>
Public Class DTOMatriz

    Private _codigoInterno As Integer

    Public Property codigoInterno() As Integer
        Get
            Return _codigoInterno
        End Get
        Set(ByVal value As Integer)
            _codigoInterno = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the ordem value exactly as passed; nothing in the class checks its range or whether it
    ''' is unique among instances.
    ''' </summary>
    Private _ordem As Integer

    Public Property ordem() As Integer
        Get
            Return _ordem
        End Get
        Set(ByVal value As Integer)
            _ordem = value
        End Set
    End Property

    ''' <summary>
    ''' idDisciplina and idGrupo share their names with the pair carried by DTODisciplina, which
    ''' holds only those two values.
    ''' </summary>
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

    Private _idTipo As Integer

    Public Property idTipo() As Integer
        Get
            Return _idTipo
        End Get
        Set(ByVal value As Integer)
            _idTipo = value
        End Set
    End Property

    ''' <summary>
    ''' Because this is the only constructor, Visual Basic supplies no parameterless one, so every
    ''' instance must receive all five integers. The fields are written directly, bypassing the
    ''' property setters.
    ''' </summary>
    Public Sub New(ByVal codInterno As Integer, ByVal ord As Integer, ByVal pkDisciplina As Integer, ByVal pkGrupo As Integer, ByVal pkTipo As Integer)
        _codigoInterno = codInterno
        _ordem = ord
        _idDisciplina = pkDisciplina
        _idGrupo = pkGrupo
        _idTipo = pkTipo
    End Sub

End Class
