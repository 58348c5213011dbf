' Holds one association row for a school, with an id and three Integer values for basic, secondary
' and recurrent education. Each property passes its field straight through with no checks. All
' four start at 0.
Namespace DALDTOs
    Public Class DTOEscolasTurmaContratoAssoc
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        Private _Id As Integer


        ''' <summary>
        ''' The three values are stored side by side with no total kept; nothing stops a negative
        ''' number or checks that they add up to anything.
        ''' </summary>
        Public Property Basico() As Integer
            Get
                Return _Basico
            End Get
            Set(ByVal value As Integer)
                _Basico = value
            End Set
        End Property
        Private _Basico As Integer

        Public Property Secundario() As Integer
            Get
                Return _Secundario
            End Get
            Set(ByVal value As Integer)
                _Secundario = value
            End Set
        End Property
        Private _Secundario As Integer

        Public Property Recorrente() As Integer
            Get
                Return _Recorrente
            End Get
            Set(ByVal value As Integer)
                _Recorrente = value
            End Set
        End Property
        Private _Recorrente As Integer


        ''' <summary>
        ''' Explicit zeroing matches Integer defaults but keeps the starting state visible.
        ''' </summary>
        Public Sub New()
            Id = 0
            Basico = 0
            Secundario = 0
            Recorrente = 0
        End Sub
    End Class
End Namespace
