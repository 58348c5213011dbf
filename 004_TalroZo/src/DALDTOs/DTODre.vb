' Carries one row of a lookup with an integer id and a DRE text value, both read and written
' directly with no checks. The constructor sets them to 0 and "".
Namespace DALDTOs
    Public Class DTODre
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        Private _Id As Integer

        Public Property DRE() As String
            Get
                Return _DRE
            End Get
            Set(ByVal value As String)
                _DRE = value
            End Set
        End Property
        Private _DRE As String


        ''' <summary>
        ''' Starting DRE at "" means a fresh instance never returns Nothing for it.
        ''' </summary>
        Public Sub New()
            Id = 0
            DRE = ""
        End Sub

    End Class
End Namespace
