' Holds one jury entry for a student's PAF enrolment: its own key, the enrolment it belongs to,
' the jury's name and the mark given, all of which can be changed after construction.
Namespace DALDTOs
Public Class DTOJuriPAF
    ''' <summary>
    ''' The Juri argument is stored as NomeJuri. The mark is a Double, so fractional marks are kept
    ''' exactly as passed.
    ''' </summary>
    Public Sub New(PKMatriculaAlunoPAFJuri As Integer, FKMatriculaAlunoPAF As Integer, Juri As String, NotaJuri As Double)
        _PK_MatriculaAlunoPAFJuri = PKMatriculaAlunoPAFJuri
        _FK_MatriculaAlunoPAF = FKMatriculaAlunoPAF
        _NomeJuri = Juri
        _Nota_Juri = NotaJuri

    End Sub
    Private _PK_MatriculaAlunoPAFJuri As Integer
    Public Property PK_MatriculaAlunoPAFJuri() As Integer
        Get
            Return _PK_MatriculaAlunoPAFJuri
        End Get
        Set(ByVal Value As Integer)
            _PK_MatriculaAlunoPAFJuri = Value
        End Set
    End Property

    Private _FK_MatriculaAlunoPAF As Integer
    Public Property FK_MatriculaAlunoPAF() As Integer
        Get
            Return _FK_MatriculaAlunoPAF
        End Get
        Set(ByVal Value As Integer)
            _FK_MatriculaAlunoPAF = Value
        End Set
    End Property

    Private _NomeJuri As String
    Public Property NomeJuri() As String
        Get
            Return _NomeJuri
        End Get
        Set(ByVal Value As String)
            _NomeJuri = Value
        End Set
    End Property

    Private _Nota_Juri As Double
    Public Property Nota_Juri() As Double
        Get
            Return _Nota_Juri
        End Get
        Set(ByVal Value As Double)
            _Nota_Juri = Value
        End Set
    End Property

End Class
End Namespace
