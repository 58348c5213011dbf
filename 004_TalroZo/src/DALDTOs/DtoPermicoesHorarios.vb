' Holds one permission record made of an id, a Boolean state and a school id. All three values are
' set together in the constructor and stay mutable through the properties.
Namespace DALDTOs
Public Class DtoPermicoesHorarios
    Private _idPermicao As Integer
    Public Property IdPermicao() As Integer
        Get
            Return _idPermicao
        End Get
        Set(ByVal value As Integer)
            _idPermicao = value
        End Set
    End Property
    Private _estado As Boolean
    Public Property Estado() As Boolean
        Get
            Return _estado
        End Get
        Set(ByVal value As Boolean)
            _estado = value
        End Set
    End Property
    Private _idEscola As Integer
    Public Property IdEscola() As Integer
        Get
            Return _idEscola
        End Get
        Set(ByVal value As Integer)
            _idEscola = value
        End Set
    End Property


    ''' <summary>
    ''' Declaring this constructor removes the implicit parameterless one, so every instance must be
    ''' created with all three values.
    ''' </summary>
    Public Sub New(ByVal idPermicao As Integer, ByVal estado As Boolean, ByVal idEscola As Integer)
        _idPermicao = idPermicao
        _estado = estado
        _idEscola = idEscola
    End Sub
End Class
End Namespace
