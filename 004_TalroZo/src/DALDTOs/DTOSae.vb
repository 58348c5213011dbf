' Holds one record with an integer code, a name and an application code, each read and written
' without checks. The constructor sets 0, "" and 0, so an unfilled instance is recognisable by its
' zero code.
Namespace DALDTOs
    Public Class DTOSae
        Public Property IdCodigoSae() As Integer
            Get
                Return _IdCodigoSae
            End Get
            Set(ByVal value As Integer)
                _IdCodigoSae = value
            End Set
        End Property
        Private _IdCodigoSae As Integer

        Public Property Nome() As String
            Get
                Return _Nome
            End Get
            Set(ByVal value As String)
                _Nome = value
            End Set
        End Property
        Private _Nome As String

        Public Property CodApp() As Integer
            Get
                Return _CodApp
            End Get
            Set(ByVal value As Integer)
                _CodApp = value
            End Set
        End Property
        Private _CodApp As Integer

        ''' <summary>
        ''' Empty name rather than Nothing lets callers concatenate or compare it without a null
        ''' check.
        ''' </summary>
        Public Sub New()
            IdCodigoSae = 0
            Nome = ""
            CodApp = 0
        End Sub
    End Class
End Namespace
