' Holds the period grid for one day: twelve per-period values Tempo1 to Tempo12 and twelve
' matching period keys PK_Tempo1 to PK_Tempo12. The twenty-four-argument constructor copies the
' values in, and the read/write properties expose them. The class carries no student, subject or
' date of its own, so the caller must track which day and subject an instance describes.
Namespace DALDTOs
Public Class DTOFaltasAlunoDisciplinaDia
    ''' <summary>
    ''' Twelve fixed slots rather than an array or list, with no indexer. Slot n belongs with the
    ''' PK_Tempo key of the same number, and that shared number is the only link between a value and
    ''' its key.
    ''' </summary>
    Private _Tempo1 As Integer
    Public Property Tempo1() As Integer
        Get
            Return _Tempo1
        End Get
        Set(ByVal value As Integer)
            _Tempo1 = value
        End Set
    End Property

    Private _Tempo2 As Integer
    Public Property Tempo2() As Integer
        Get
            Return _Tempo2
        End Get
        Set(ByVal value As Integer)
            _Tempo2 = value
        End Set
    End Property

    Private _Tempo3 As Integer
    Public Property Tempo3() As Integer
        Get
            Return _Tempo3
        End Get
        Set(ByVal value As Integer)
            _Tempo3 = value
        End Set
    End Property

    Private _Tempo4 As Integer
    Public Property Tempo4() As Integer
        Get
            Return _Tempo4
        End Get
        Set(ByVal value As Integer)
            _Tempo4 = value
        End Set
    End Property

    Private _Tempo5 As Integer
    Public Property Tempo5() As Integer
        Get
            Return _Tempo5
        End Get
        Set(ByVal value As Integer)
            _Tempo5 = value
        End Set
    End Property

    Private _Tempo6 As Integer
    Public Property Tempo6() As Integer
        Get
            Return _Tempo6
        End Get
        Set(ByVal value As Integer)
            _Tempo6 = value
        End Set
    End Property

    Private _Tempo7 As Integer
    Public Property Tempo7() As Integer
        Get
            Return _Tempo7
        End Get
        Set(ByVal value As Integer)
            _Tempo7 = value
        End Set
    End Property

    Private _Tempo8 As Integer
    Public Property Tempo8() As Integer
        Get
            Return _Tempo8
        End Get
        Set(ByVal value As Integer)
            _Tempo8 = value
        End Set
    End Property

    Private _Tempo9 As Integer
    Public Property Tempo9() As Integer
        Get
            Return _Tempo9
        End Get
        Set(ByVal value As Integer)
            _Tempo9 = value
        End Set
    End Property

    Private _Tempo10 As Integer
    Public Property Tempo10() As Integer
        Get
            Return _Tempo10
        End Get
        Set(ByVal value As Integer)
            _Tempo10 = value
        End Set
    End Property

    Private _Tempo11 As Integer
    Public Property Tempo11() As Integer
        Get
            Return _Tempo11
        End Get
        Set(ByVal value As Integer)
            _Tempo11 = value
        End Set
    End Property

    ''' <summary>
    ''' Tempo12 is the last slot. A period numbered 13 or higher has no place in this object, so
    ''' code filling it must stop at twelve.
    ''' </summary>
    Private _Tempo12 As Integer
    Public Property Tempo12() As Integer
        Get
            Return _Tempo12
        End Get
        Set(ByVal value As Integer)
            _Tempo12 = value
        End Set
    End Property

    ''' <summary>
    ''' PK_Tempo1 to PK_Tempo12 repeat the twelve-slot layout for the period keys. Keeping both
    ''' groups the same length matters because callers match them by number.
    ''' </summary>
    Private _PK_Tempo1 As Integer
    Public Property PK_Tempo1() As Integer
        Get
            Return _PK_Tempo1
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo1 = value
        End Set
    End Property

    Private _PK_Tempo2 As Integer
    Public Property PK_Tempo2() As Integer
        Get
            Return _PK_Tempo2
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo2 = value
        End Set
    End Property

    Private _PK_Tempo3 As Integer
    Public Property PK_Tempo3() As Integer
        Get
            Return _PK_Tempo3
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo3 = value
        End Set
    End Property

    Private _PK_Tempo4 As Integer
    Public Property PK_Tempo4() As Integer
        Get
            Return _PK_Tempo4
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo4 = value
        End Set
    End Property

    Private _PK_Tempo5 As Integer
    Public Property PK_Tempo5() As Integer
        Get
            Return _PK_Tempo5
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo5 = value
        End Set
    End Property

    Private _PK_Tempo6 As Integer
    Public Property PK_Tempo6() As Integer
        Get
            Return _PK_Tempo6
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo6 = value
        End Set
    End Property

    Private _PK_Tempo7 As Integer
    Public Property PK_Tempo7() As Integer
        Get
            Return _PK_Tempo7
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo7 = value
        End Set
    End Property

    Private _PK_Tempo8 As Integer
    Public Property PK_Tempo8() As Integer
        Get
            Return _PK_Tempo8
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo8 = value
        End Set
    End Property

    Private _PK_Tempo9 As Integer
    Public Property PK_Tempo9() As Integer
        Get
            Return _PK_Tempo9
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo9 = value
        End Set
    End Property

    Private _PK_Tempo10 As Integer
    Public Property PK_Tempo10() As Integer
        Get
            Return _PK_Tempo10
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo10 = value
        End Set
    End Property

    Private _PK_Tempo11 As Integer
    Public Property PK_Tempo11() As Integer
        Get
            Return _PK_Tempo11
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo11 = value
        End Set
    End Property

    ''' <summary>
    ''' The last key slot. Extending the grid means adding a value field, a key field and two
    ''' constructor arguments.
    ''' </summary>
    Private _PK_Tempo12 As Integer
    Public Property PK_Tempo12() As Integer
        Get
            Return _PK_Tempo12
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo12 = value
        End Set
    End Property

    ''' <summary>
    ''' All twenty-four arguments are Integer and positional: T1 to T12 first, then PKT1 to PKT12.
    ''' Because every type matches, passing 57 as T3 and 2 as PKT3 instead of the reverse compiles
    ''' and stores the key as the period value without any error.
    ''' </summary>
    Public Sub New(
                    ByVal T1 As Integer,
                    ByVal T2 As Integer,
                    ByVal T3 As Integer,
                    ByVal T4 As Integer,
                    ByVal T5 As Integer,
                    ByVal T6 As Integer,
                    ByVal T7 As Integer,
                    ByVal T8 As Integer,
                    ByVal T9 As Integer,
                    ByVal T10 As Integer,
                    ByVal T11 As Integer,
                    ByVal T12 As Integer,
                    ByVal PKT1 As Integer,
                    ByVal PKT2 As Integer,
                    ByVal PKT3 As Integer,
                    ByVal PKT4 As Integer,
                    ByVal PKT5 As Integer,
                    ByVal PKT6 As Integer,
                    ByVal PKT7 As Integer,
                    ByVal PKT8 As Integer,
                    ByVal PKT9 As Integer,
                    ByVal PKT10 As Integer,
                    ByVal PKT11 As Integer,
                    ByVal PKT12 As Integer
                   )
        ' Direct field assignment in argument order. No value is checked, so zeros, negatives and
        ' repeated keys are all stored as passed.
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

        ' Key fields follow the same numbering, so PK_Tempo5 receives PKT5 and sits beside Tempo5.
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
