' Pairs a numeric school year with its text form. The parameterless constructor leaves AnoLetivo
' at 0 and AnoLetivoTexto as Nothing until the properties are set.
Namespace DALDTOs
    Public Class DTOAnoLectivoSimples
        Private _AnoLetivo As Integer
        Private _AnoLetivoTexto As String

        Public Property AnoLetivo As Integer
            Get
                Return _AnoLetivo
            End Get
            Set(ByVal value As Integer)
                _AnoLetivo = value
            End Set
        End Property

        Public Property AnoLetivoTexto As String
            Get
                Return _AnoLetivoTexto
            End Get
            Set(value As String)
                _AnoLetivoTexto = value
            End Set
        End Property

        ''' <summary>
        ''' Sets both values at once, and neither is validated.
        ''' </summary>
        Public Sub New(ByVal anoLetivo As Integer,
                       ByVal anoLetivoTexto As String)
            _AnoLetivo = anoLetivo
            _AnoLetivoTexto = anoLetivoTexto
        End Sub

        Public Sub New()
        End Sub

    End Class
End Namespace
