' Holds one student's absence marks for a subject on one day, split over twelve lesson slots. Each
' slot has two integers, TempoN and PK_TempoN, which share the index N and belong together. The
' single constructor takes all twenty-four values positionally, slots first and keys second. Every
' property is a plain read/write wrapper over its backing field with no checks, so any integer,
' including zero or a negative, is stored as given.
Namespace DALDTOs
    Public Class DTOFaltasAlunoDisciplinaDia
        ''' <summary>
        ''' Slot values for lessons 1 to 12; the index in each name is the only link to the matching
        ''' key field below.
        ''' </summary>
        Private _Tempo1 As integer
        Private _Tempo2 As integer
        Private _Tempo3 As integer
        Private _Tempo4 As integer
        Private _Tempo5 As integer
        Private _Tempo6 As integer
        Private _Tempo7 As integer
        Private _Tempo8 As integer
        Private _Tempo9 As integer
        Private _Tempo10 As integer
        Private _Tempo11 As integer
        Private _Tempo12 As integer

        ''' <summary>
        ''' Keys for the same twelve slots; _PK_Tempo5, for example, goes with _Tempo5, so a change
        ''' to the number of slots must add or remove both fields together.
        ''' </summary>
        Private _PK_Tempo1 As integer
        Private _PK_Tempo2 As integer
        Private _PK_Tempo3 As integer
        Private _PK_Tempo4 As integer
        Private _PK_Tempo5 As integer
        Private _PK_Tempo6 As integer
        Private _PK_Tempo7 As integer
        Private _PK_Tempo8 As integer
        Private _PK_Tempo9 As integer
        Private _PK_Tempo10 As integer
        Private _PK_Tempo11 As integer
        Private _PK_Tempo12 As integer

        ''' <summary>
        ''' The setter stores the value unchanged, and Tempo1 through Tempo12 all share this
        ''' pattern. A rule added to one slot would have to be repeated in the other eleven to keep
        ''' them consistent.
        ''' </summary>
        Public Property Tempo1() As Integer
            Get
                Return _Tempo1
            End Get
            Set(ByVal value As Integer)
                _Tempo1 = value
            End Set
        End Property

        Public Property Tempo2() As Integer
            Get
                Return _Tempo2
            End Get
            Set(ByVal value As Integer)
                _Tempo2 = value
            End Set
        End Property

        Public Property Tempo3() As Integer
            Get
                Return _Tempo3
            End Get
            Set(ByVal value As Integer)
                _Tempo3 = value
            End Set
        End Property

        Public Property Tempo4() As Integer
            Get
                Return _Tempo4
            End Get
            Set(ByVal value As Integer)
                _Tempo4 = value
            End Set
        End Property

        Public Property Tempo5() As Integer
            Get
                Return _Tempo5
            End Get
            Set(ByVal value As Integer)
                _Tempo5 = value
            End Set
        End Property

        Public Property Tempo6() As Integer
            Get
                Return _Tempo6
            End Get
            Set(ByVal value As Integer)
                _Tempo6 = value
            End Set
        End Property

        ''' <summary>
        ''' Slots 7 to 12 follow the same pattern as slots 1 to 6; nothing in this class limits how
        ''' many of the twelve are used on a given day.
        ''' </summary>
        Public Property Tempo7() As Integer
            Get
                Return _Tempo7
            End Get
            Set(ByVal value As Integer)
                _Tempo7 = value
            End Set
        End Property

        Public Property Tempo8() As Integer
            Get
                Return _Tempo8
            End Get
            Set(ByVal value As Integer)
                _Tempo8 = value
            End Set
        End Property

        Public Property Tempo9() As Integer
            Get
                Return _Tempo9
            End Get
            Set(ByVal value As Integer)
                _Tempo9 = value
            End Set
        End Property

        Public Property Tempo10() As Integer
            Get
                Return _Tempo10
            End Get
            Set(ByVal value As Integer)
                _Tempo10 = value
            End Set
        End Property

        Public Property Tempo11() As Integer
            Get
                Return _Tempo11
            End Get
            Set(ByVal value As Integer)
                _Tempo11 = value
            End Set
        End Property

        Public Property Tempo12() As Integer
            Get
                Return _Tempo12
            End Get
            Set(ByVal value As Integer)
                _Tempo12 = value
            End Set
        End Property

        ''' <summary>
        ''' Each key property reads and writes only its own field. No code ties PK_Tempo1 to Tempo1,
        ''' so a caller that changes one must keep the other in step.
        ''' </summary>
        Public Property PK_Tempo1() As Integer
            Get
                Return _PK_Tempo1
            End Get
            Set(ByVal value As Integer)
                _PK_Tempo1 = value
            End Set
        End Property

        Public Property PK_Tempo2() As Integer
            Get
                Return _PK_Tempo2
            End Get
            Set(ByVal value As Integer)
                _PK_Tempo2 = value
            End Set
        End Property

        Public Property PK_Tempo3() As Integer
            Get
                Return _PK_Tempo3
            End Get
            Set(ByVal value As Integer)
                _PK_Tempo3 = value
            End Set
        End Property

        Public Property PK_Tempo4() As Integer
            Get
                Return _PK_Tempo4
            End Get
            Set(ByVal value As Integer)
                _PK_Tempo4 = value
            End Set
        End Property

        Public Property PK_Tempo5() As Integer
            Get
                Return _PK_Tempo5
            End Get
            Set(ByVal value As Integer)
                _PK_Tempo5 = value
            End Set
        End Property

        Public Property PK_Tempo6() As Integer
            Get
                Return _PK_Tempo6
            End Get
            Set(ByVal value As Integer)
                _PK_Tempo6 = value
            End Set
        End Property

        ''' <summary>
        ''' Keys for slots 7 to 12 follow the same single-field pattern.
        ''' </summary>
        Public Property PK_Tempo7() As Integer
            Get
                Return _PK_Tempo7
            End Get
            Set(ByVal value As Integer)
                _PK_Tempo7 = value
            End Set
        End Property

        Public Property PK_Tempo8() As Integer
            Get
                Return _PK_Tempo8
            End Get
            Set(ByVal value As Integer)
                _PK_Tempo8 = value
            End Set
        End Property

        Public Property PK_Tempo9() As Integer
            Get
                Return _PK_Tempo9
            End Get
            Set(ByVal value As Integer)
                _PK_Tempo9 = value
            End Set
        End Property

        Public Property PK_Tempo10() As Integer
            Get
                Return _PK_Tempo10
            End Get
            Set(ByVal value As Integer)
                _PK_Tempo10 = value
            End Set
        End Property

        Public Property PK_Tempo11() As Integer
            Get
                Return _PK_Tempo11
            End Get
            Set(ByVal value As Integer)
                _PK_Tempo11 = value
            End Set
        End Property

        Public Property PK_Tempo12() As Integer
            Get
                Return _PK_Tempo12
            End Get
            Set(ByVal value As Integer)
                _PK_Tempo12 = value
            End Set
        End Property 

        ''' <summary>
        ''' Argument order is T1 to T12 followed by PKT1 to PKT12. A caller building a day with
        ''' lessons only in slots 2 and 3 passes their values in positions 2 and 3 and their keys in
        ''' positions 14 and 15. The remaining arguments take whatever the caller uses for an empty
        ''' slot.
        ''' </summary>
        Public Sub New(ByVal T1 As Integer, ByVal T2 As Integer, ByVal T3 As Integer, ByVal T4 As Integer, ByVal T5 As Integer, _
                       ByVal T6 As Integer, ByVal T7 As Integer, ByVal T8 As Integer, ByVal T9 As Integer, ByVal T10 As Integer, _
                       ByVal T11 As Integer, ByVal T12 As Integer, ByVal PKT1 As Integer, ByVal PKT2 As Integer, ByVal PKT3 As Integer, _
                       ByVal PKT4 As Integer, ByVal PKT5 As Integer, ByVal PKT6 As Integer, ByVal PKT7 As Integer, ByVal PKT8 As Integer, _
                       ByVal PKT9 As Integer, ByVal PKT10 As Integer, ByVal PKT11 As Integer, ByVal PKT12 As Integer)

            ' Fields are written directly rather than through the properties, which gives the same
            ' result here because the setters add nothing.
            _Tempo1 = T1
            _Tempo2 = T2
            _Tempo3 = T3
            _Tempo4 = T4
            _Tempo5 = T5
            _Tempo6 = T6
            _Tempo7 = T7
            _Tempo8 = T8
            _Tempo9 = T9
            _Tempo10 = T10
            _Tempo11 = T11
            _Tempo12 = T12
            
            ' This block mirrors the one above, so PKT1 lands in _PK_Tempo1 beside T1 in _Tempo1.
            _PK_Tempo1 = PKT1
            _PK_Tempo2 = PKT2
            _PK_Tempo3 = PKT3
            _PK_Tempo4 = PKT4
            _PK_Tempo5 = PKT5
            _PK_Tempo6 = PKT6
            _PK_Tempo7 = PKT7
            _PK_Tempo8 = PKT8
            _PK_Tempo9 = PKT9
            _PK_Tempo10 = PKT10
            _PK_Tempo11 = PKT11
            _PK_Tempo12 = PKT12

        End Sub

    End Class
End Namespace
