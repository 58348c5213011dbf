' Holds one body or organ record as an integer code, a name and an application code, with direct
' getters and setters. Construction sets 0, "" and 0, so a fresh instance reads as unset with no
' Nothing values.
Namespace DALDTOs
    Public Class DTOOrgao
        Public Property IdCodigo() As Integer
            Get
                Return _IdCodigo
            End Get
            Set(ByVal value As Integer)
                _IdCodigo = value
            End Set
        End Property
        Private _IdCodigo As Integer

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
        ''' Explicit zeroing keeps Nome from being Nothing before a caller fills it.
        ''' </summary>
        Public Sub New()
            IdCodigo = 0
            Nome = ""
            CodApp = 0
        End Sub
    End Class
End Namespace
