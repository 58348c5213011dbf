' Holds a configuration row made of keys, a year, two activation flags, a general Data string and
' six period strings, all set by the constructor. The six period properties store whatever string
' they receive but return only its first ten characters through Mid, while Data is returned
' unchanged. A value read back can therefore be shorter than the value written. Code that reads,
' edits and writes back one of these properties drops anything after the tenth character.
Imports MilaLia.Core

Namespace DALDTOs
Public Class DtoConfiguracoesSintesesCaderneta


    Private _IDConfiguracaoSintese As Integer
    Private _FKTurma As Integer
    Private _AnoLectivo As Integer
    ''' <summary>
    ''' Unlike the six period strings, this one is returned in full by its getter.
    ''' </summary>
    Private _Data As String
    Private _SintesesIntercalaresActivas As Boolean
    Private _SintesesFinaisActivas As Boolean

    ''' <summary>
    ''' Each of these six fields backs one ten-character property below and is filled only by the
    ''' constructor or that property's setter.
    ''' </summary>
    Private _Data1PeriodoFinal As String
    Private _Data2PeriodoFinal As String
    Private _DAta3PeriodoFinal As String
    Private _Data1PeriodoIntercalar As String
    Private _Data2PeriodoIntercalar As String
    Private _DAta3PeriodoIntercalar As String
    Public Property Data1PeriodoIntercalar() As String
        Get
            ' Mid with start 1 and length 10 keeps characters 1 to 10. A 19-character value comes
            ' back as its first 10, and a 7-character value comes back whole, because Mid does not
            ' pad.
            Return Mid(_Data1PeriodoIntercalar, 1, 10)
        End Get
        Set(ByVal value As String)
            ' The setter keeps the full string and the cut happens only on read, so the field can
            ' hold more than the getter ever returns.
            _Data1PeriodoIntercalar = value
        End Set
    End Property

    Public Property Data2PeriodoIntercalar() As String
        Get
            Return Mid(_Data2PeriodoIntercalar, 1, 10)
        End Get
        Set(ByVal value As String)
            _Data2PeriodoIntercalar = value
        End Set
    End Property
    Public Property Data3PeriodoIntercalar() As String
        Get
            Return Mid(_DAta3PeriodoIntercalar, 1, 10)
        End Get
        Set(ByVal value As String)
            _DAta3PeriodoIntercalar = value
        End Set
    End Property
    Public Property Data1PeriodoFinal() As String
        Get
            Return Mid(_Data1PeriodoFinal, 1, 10)
        End Get
        Set(ByVal value As String)
            _Data1PeriodoFinal = value
        End Set
    End Property

    Public Property Data2PeriodoFinal() As String
        Get
            Return Mid(_Data2PeriodoFinal, 1, 10)
        End Get
        Set(ByVal value As String)
            _Data2PeriodoFinal = value
        End Set
    End Property
    Public Property Data3PeriodoFinal() As String
        Get
            Return Mid(_DAta3PeriodoFinal, 1, 10)
        End Get
        Set(ByVal value As String)
            _DAta3PeriodoFinal = value
        End Set
    End Property
    Public Property IDConfiguracaoSintese() As Integer
        Get
            Return _IDConfiguracaoSintese
        End Get
        Set(ByVal value As Integer)
            _IDConfiguracaoSintese = value
        End Set
    End Property

    Public Property FKTurma() As Integer
        Get
            Return _FKTurma
        End Get
        Set(ByVal value As Integer)
            _FKTurma = value
        End Set
    End Property

    Public Property AnoLectivo() As Integer
        Get
            Return _AnoLectivo
        End Get
        Set(ByVal value As Integer)
            _AnoLectivo = value
        End Set
    End Property

    Public Property Data As String
        Get
            Return _Data
        End Get
        Set(ByVal value As String)
            _Data = value
        End Set
    End Property

    Public Property SintesesIntercalaresActivas() As Boolean
        Get
            Return _SintesesIntercalaresActivas
        End Get
        Set(ByVal value As Boolean)
            _SintesesIntercalaresActivas = value
        End Set
    End Property

    Public Property SintesesFinaisActivas() As Boolean
        Get
            Return _SintesesFinaisActivas
        End Get
        Set(ByVal value As Boolean)
            _SintesesFinaisActivas = value
        End Set
    End Property

    ''' <summary>
    ''' Twelve positional parameters, eight of them String. Data comes before the period strings,
    ''' and the final ones come before the intermediate ones, the reverse of the property
    ''' declaration order. A misplaced string compiles and is stored silently.
    ''' </summary>
    Public Sub New(IDConfiguracaoSintese As Integer, FKTurma As Integer, AnoLectivo As Integer, Data As String, SintesesIntercalaresActivas As Boolean, SintesesFinaisActivas As Boolean, Data1PeriodoFinal As String, Data2PeriodoFinal As String, DAta3PeriodoFinal As String, Data1PeriodoIntercalar As String, Data2PeriodoIntercalar As String, DAta3PeriodoIntercalar As String)

        Me._IDConfiguracaoSintese = IDConfiguracaoSintese
        Me._FKTurma = FKTurma
        Me._AnoLectivo = AnoLectivo
        Me._Data = Data
        Me._SintesesIntercalaresActivas = SintesesIntercalaresActivas
        Me._SintesesFinaisActivas = SintesesFinaisActivas
        Me._Data1PeriodoFinal = Data1PeriodoFinal
        Me._Data2PeriodoFinal = Data2PeriodoFinal
        Me._DAta3PeriodoFinal = DAta3PeriodoFinal

        ' Fields are written directly, so the stored strings are kept at full length here too; the
        ' ten-character cut applies only when a property is read.
        Me._Data1PeriodoIntercalar = Data1PeriodoIntercalar
        Me._Data2PeriodoIntercalar = Data2PeriodoIntercalar
        Me._DAta3PeriodoIntercalar = DAta3PeriodoIntercalar

    End Sub
End Class

End Namespace
