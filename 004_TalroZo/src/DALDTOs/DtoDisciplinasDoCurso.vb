' Describes one discipline of a course: its id, its name, an integer Ordem and a MostraNaPauta
' flag. The constructor stores the four values without checks, so duplicate or negative Ordem
' values are kept as given. All four stay writable through the properties afterwards.
Namespace DALDTOs
Public Class DtoDisciplinasDoCurso


    Private _IDDisciplina As Integer
    Private _NomeDisciplina As String
    Private _Ordem As Integer
    Private _MostraNaPauta As Boolean

    Property IDDisciplina As Integer
        Get
            Return _IDDisciplina
        End Get
        Set(value As Integer)
            _IDDisciplina = value
        End Set
    End Property

    Public Property NomeDisciplina As String
        Get
            Return _NomeDisciplina
        End Get
        Set(value As String)
            _NomeDisciplina = value
        End Set
    End Property

    Property Ordem As Integer
        Get
            Return _Ordem
        End Get
        Set(value As Integer)
            _Ordem = value
        End Set
    End Property

    Property MostraNaPauta As Boolean
        Get
            Return _MostraNaPauta
        End Get
        Set(value As Boolean)
            _MostraNaPauta = value
        End Set
    End Property

    ''' <summary>
    ''' The arguments follow the field order: id, name, Ordem, then MostraNaPauta.
    ''' </summary>
    Public Sub New(ByVal idDisciplina As Integer, ByVal nomeDisciplina As String, ByVal ordem As Integer, ByVal mostraNaPauta As Boolean)
        _IDDisciplina = idDisciplina
        _NomeDisciplina = nomeDisciplina
        _Ordem = ordem
        _MostraNaPauta = mostraNaPauta
    End Sub

End Class
End Namespace
