' Links a pedagogical record to a school with its own id, the linked pedagogical id, a teaching
' level and a date. Every property stores and returns its field unchanged. The constructor zeroes
' the ids and level and sets a fixed early date instead of DateTime's default value.
Namespace DALDTOs
   
        Public Class DTOEscolaInfoPedagogico


            Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        Private _Id As Integer

        Public Property IdPedagogico() As Integer
            Get
                Return _IdPedagogico
            End Get
            Set(ByVal value As Integer)
                _IdPedagogico = value
            End Set
        End Property
        Private _IdPedagogico As Integer


        ''' <summary>
        ''' Teaching level is an Integer code; its meanings are not defined here.
        ''' </summary>
        Public Property NivelEnsino() As Integer
            Get
                Return _NivelEnsino
            End Get
            Set(ByVal value As Integer)
                _NivelEnsino = value
            End Set
        End Property
        Private _NivelEnsino As Integer

        ''' <summary>
        ''' Unlike the other fields, this one does not start at its type's default; see the
        ''' constructor.
        ''' </summary>
        Public Property Data() As DateTime
            Get
                Return _Data
            End Get
            Set(ByVal value As DateTime)
                _Data = value
            End Set
        End Property
        Private _Data As DateTime

        Public Sub New()
            Id = 0
            IdPedagogico = 0
            NivelEnsino = 0
            ' Because the date is set explicitly, code testing for "no date" must compare against
            ' this value, not DateTime.MinValue.
            Data = New DateTime(1900, 1, 1)
        End Sub
    End Class
End Namespace
