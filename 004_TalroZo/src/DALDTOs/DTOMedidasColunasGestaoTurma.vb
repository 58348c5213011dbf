' Holds a changed flag plus integer values for three grid columns: the current class, the name and
' the parish. There is only the four-argument constructor, so every instance starts with all four
' values supplied.
Namespace DALDTOs
Public Class DTOMedidasColunasGestaoTurma

    Private _Alterado As Boolean
    Private _ColTurmaActual As Integer
    Private _ColNome As Integer
    Private _ColFreguesia As Integer

    ''' <summary>
    ''' The property is spelled ALterado, but VB identifiers are case-insensitive, so code that
    ''' writes Alterado resolves to it.
    ''' </summary>
    Public Property ALterado() As Boolean
        Get
            Return _Alterado
        End Get
        Set(ByVal Value As Boolean)
            _Alterado = Value
        End Set
    End Property

    Public Property ColTurmaActual() As Integer
        Get
            Return _ColTurmaActual
        End Get
        Set(ByVal Value As Integer)
            _ColTurmaActual = Value
        End Set
    End Property

    Public Property ColNome() As Integer
        Get
            Return _ColNome
        End Get
        Set(ByVal Value As Integer)
            _ColNome = Value
        End Set
    End Property

    Public Property ColFreguesia() As Integer
        Get
            Return _ColFreguesia
        End Get
        Set(ByVal Value As Integer)
            _ColFreguesia = Value
        End Set
    End Property

    ''' <summary>
    ''' The argument order is flag, then current-class column, name column and parish column.
    ''' Swapping the integer arguments compiles silently, because all three share the same type.
    ''' </summary>
    Public Sub New(ByVal alterado As Boolean, ByVal colturmaactual As Integer, ByVal colnome As Integer, ByVal colfreguesia As Integer)
        _Alterado = alterado
        _ColTurmaActual = colturmaactual
        _ColNome = colnome
        _ColFreguesia = colfreguesia
    End Sub

End Class
End Namespace
