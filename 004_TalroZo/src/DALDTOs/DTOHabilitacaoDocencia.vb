' Holds one teaching qualification as an id and a description, both set once by the constructor
' and still writable afterwards.
Namespace DALDTOs
    Public Class DTOHabilitacaoDocencia


        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        Private _Id As Integer

        Public Property Descricao() As String
            Get
                Return _Descricao
            End Get
            Set(ByVal value As String)
                _Descricao = value
            End Set
        End Property
        Private _Descricao As String

        ''' <summary>
        ''' Parameter names match the property names, so Me is needed to assign the properties
        ''' rather than the parameters.
        ''' </summary>
        Public Sub New(Id As Integer, Descricao As String)
            Me.Id = Id
            Me.Descricao = Descricao
        End Sub

    End Class
End Namespace
