' Holds an integer id and a text value, each behind a property whose getter and setter read and
' write a private backing field directly.
Namespace GLOBAL_.DALDTOsProfissional
Public Class DTOTrabalho

    Private _idTrabalho As Integer
    Private _TextoTrabalho As String

    Public Property idTrabalho() As Integer
        Get
            Return _idTrabalho
        End Get
        Set(value As Integer)
            _idTrabalho = value
        End Set
    End Property

    Public Property TextoTrabalho() As String
        Get
            Return _TextoTrabalho
        End Get
        Set(value As String)
            _TextoTrabalho = value
        End Set
    End Property

End Class
End Namespace
