' Holds the sociocultural, scientific and technological averages for one IDHabilitacao and
' IDAnoEscolar pair, along with the record key IDMediaComponete. Values are stored as given and
' exposed through plain properties. GetDumnie supplies an instance with every value at zero.
Namespace DALDTOs
Public Class DTOMediasAnoComponete

    ''' <summary>
    ''' Each call returns a new object with all three IDs and all three averages at zero, so a
    ''' caller can change it without affecting other callers.
    ''' </summary>
    Public Shared Function GetDumnie() As DTOMediasAnoComponete
        Return New DTOMediasAnoComponete(0, 0, 0, 0.0, 0.0, 0.0)
    End Function

    Private _IDMediaComponete As Integer
    Private _IDHabilitacao As Integer
    Private _IDAnoEscolar As Integer
    Private _MediaSociocultural As Double
    Private _MediaCientifica As Double
    Private _MediaTecnologica As Double

    Public Property IDMediaComponete() As Integer
        Get
            Return _IDMediaComponete
        End Get
        Set(ByVal value As Integer)
            _IDMediaComponete = value
        End Set
    End Property

    Public Property IDHabilitacao() As Integer
        Get
            Return _IDHabilitacao
        End Get
        Set(ByVal value As Integer)
            _IDHabilitacao = value
        End Set
    End Property

    Public Property IDAnoEscolar() As Integer
        Get
            Return _IDAnoEscolar
        End Get
        Set(ByVal value As Integer)
            _IDAnoEscolar = value
        End Set
    End Property

    Public Property MediaSociocultural() As Double
        Get
            Return _MediaSociocultural
        End Get
        Set(ByVal value As Double)
            _MediaSociocultural = value
        End Set
    End Property

    Public Property MediaCientifica() As Double
        Get
            Return _MediaCientifica
        End Get
        Set(ByVal value As Double)
            _MediaCientifica = value
        End Set
    End Property

    Public Property MediaTecnologica() As Double
        Get
            Return _MediaTecnologica
        End Get
        Set(ByVal value As Double)
            _MediaTecnologica = value
        End Set
    End Property

    ''' <summary>
    ''' The sixth argument, named mediaPratica, fills MediaTecnologica. Averages are stored as
    ''' Double without rounding or range checks.
    ''' </summary>
    Public Sub New(idMediaComponete As Integer, idHabilitacao As Integer, idAnoEscolar As Integer, mediaSociocultural As Double, _
                   mediaCientifica As Double, mediaPratica As Double)
        Me._IDMediaComponete = idMediaComponete
        Me._IDHabilitacao = idHabilitacao
        Me._IDAnoEscolar = idAnoEscolar
        Me._MediaSociocultural = mediaSociocultural
        Me._MediaCientifica = mediaCientifica
        Me._MediaTecnologica = mediaPratica
    End Sub
End Class
End Namespace
