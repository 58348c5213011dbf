' Carries one descriptor row belonging to an objective: its key, designation and the objective's
' foreign key, each exposed through a plain property over a private field.
Namespace DALDTOs

''' <summary>
''' DTO para carregar o descritor relativo a determinado objectivo definido para um dominio
'''     numa distribuição de competências
''' </summary>
''' <remarks></remarks>
Public Class DTODescritorDoObjectivo

    Dim _PK_Descritor As Integer
    Dim _Designacao As String
    Dim _FK_Objectivo As Integer

    Public Property PK_Descritor() As Integer
        Get
            Return _PK_Descritor
        End Get
        Set(value As Integer)
            _PK_Descritor = value
        End Set
    End Property

    Public Property Designacao() As String
        Get
            Return _Designacao
        End Get
        Set(value As String)
            _Designacao = value
        End Set
    End Property


    ''' <summary>
    ''' Exposed as FK_Ojectivo but backed by _FK_Objectivo; data bindings and callers must use the
    ''' property name exactly as spelled here.
    ''' </summary>
    Public Property FK_Ojectivo() As Integer
        Get
            Return _FK_Objectivo
        End Get
        Set(value As Integer)
            _FK_Objectivo = value
        End Set
    End Property

    Public Sub New(pkDescritor As Integer, designacao As String, fkObjectivo As Integer)

        _PK_Descritor = pkDescritor
        _Designacao = designacao
        _FK_Objectivo = fkObjectivo

    End Sub

End Class
End Namespace
