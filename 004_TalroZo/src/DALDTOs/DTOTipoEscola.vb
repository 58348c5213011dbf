Namespace DALDTOs
    ''' <summary>
    ''' School type with a display order (Ordem) and two designations. It also holds one text value
    ''' each for Minedu, Acores and Madeira.
    ''' </summary>
    Public Class DTOTipoEscola

        ''' <summary>
        ''' Stored as given with no range check, so a fresh instance holds 0 and an unassigned id
        ''' cannot be told apart from an id of 0.
        ''' </summary>
        Public Property IdTipo() As Integer
            Get
                Return _IdTipo
            End Get
            Set(ByVal value As Integer)
                _IdTipo = value
            End Set
        End Property
        Private _IdTipo As Integer

        ''' <summary>
        ''' The property only stores the number; equal or negative values are accepted, and any
        ''' sorting by it happens in code that reads it.
        ''' </summary>
        Public Property Ordem() As Integer
            Get
                Return _Ordem
            End Get
            Set(ByVal value As Integer)
                _Ordem = value
            End Set
        End Property
        Private _Ordem As Integer

        ''' <summary>
        ''' The setter accepts Nothing, so the empty default set by the constructor lasts only until
        ''' a caller assigns Nothing here.
        ''' </summary>
        Public Property Designacao() As String
            Get
                Return _Designacao
            End Get
            Set(ByVal value As String)
                _Designacao = value
            End Set
        End Property
        Private _Designacao As String

        Public Property Designacao2() As String
            Get
                Return _Designacao2
            End Get
            Set(ByVal value As String)
                _Designacao2 = value
            End Set
        End Property
        Private _Designacao2 As String

        ''' <summary>
        ''' Minedu, Acores and Madeira are independent fields; setting one never changes the other
        ''' two.
        ''' </summary>
        Public Property Minedu() As String
            Get
                Return _Minedu
            End Get
            Set(ByVal value As String)
                _Minedu = value
            End Set
        End Property
        Private _Minedu As String

        Public Property Acores() As String
            Get
                Return _Acores
            End Get
            Set(ByVal value As String)
                _Acores = value
            End Set
        End Property
        Private _Acores As String

        Public Property Madeira() As String
            Get
                Return _Madeira
            End Get
            Set(ByVal value As String)
                _Madeira = value
            End Set
        End Property
        Private _Madeira As String

        ''' <summary>
        ''' Every string starts empty, not Nothing. A type with no Madeira or Acores value still
        ''' reads as "".
        ''' </summary>
        Public Sub New()
            ' These assignments go through the property setters rather than the backing fields, so
            ' any logic later added to a setter also runs during construction.
            IdTipo = 0
            Ordem = 0
            Designacao = ""
            Designacao2 = ""
            Minedu = ""
            Acores = ""
            Madeira = ""
        End Sub
    End Class

End Namespace
