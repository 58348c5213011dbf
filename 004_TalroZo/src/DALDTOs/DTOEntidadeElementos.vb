' Holds one element of an entity lookup as an integer id and a text value, with plain read and
' write properties. Construction sets 0 and an empty string.
Namespace DALDTOs
    Public Class DTOEntidadeElementos
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        Private _Id As Integer

        Public Property Elemento() As String
            Get
                Return _Elemento
            End Get
            Set(ByVal value As String)
                _Elemento = value
            End Set
        End Property
        Private _Elemento As String


        ''' <summary>
        ''' Fills both fields so an unset instance reads as id 0 with empty text rather than
        ''' Nothing.
        ''' </summary>
        Public Sub New()
            Id = 0
            Elemento = ""
        End Sub
    End Class
End Namespace
