' Records student counts for one school year across eight levels (Pre, Pri, Seg, Ter, Sec, Pro,
' Efa, Cef), plus a class count. Every count is a plain writable Integer. The year is shown as a
' span of two consecutive numbers. TotalAlunos adds the eight student counts and leaves
' TotalTurmas out.
Namespace DALDTOs
Public Class DTOQH2
#Region "Propriedades"

    Private _AnoLectivo As Integer
    Private _AlunosPre As Integer
    Private _AlunosPri As Integer
    Private _AlunosSeg As Integer
    Private _AlunosTer As Integer
    Private _AlunosSec As Integer
    Private _AlunosPro As Integer
    Private _AlunosEfa As Integer
    Private _AlunosCef As Integer
    Private _TotalTurmas As Integer

    ''' <summary>
    ''' + is evaluated before &amp;, so a stored 100 produces "100 / 101".
    ''' </summary>
    Public ReadOnly Property AnoLectivo() As String
        Get
            Return _AnoLectivo & " / " & _AnoLectivo + 1
        End Get
    End Property

    ''' <summary>
    ''' This class count takes no part in TotalAlunos, and nothing ties it to the student counts.
    ''' </summary>
    Public Property TotalTurmas() As Integer
        Get
            Return _TotalTurmas
        End Get
        Set(ByVal value As Integer)
            _TotalTurmas = value
        End Set
    End Property

    Public Property AlunosCef() As Integer
        Get
            Return _AlunosCef
        End Get
        Set(ByVal value As Integer)
            _AlunosCef = value
        End Set
    End Property

    Public Property AlunosEfa() As Integer
        Get
            Return _AlunosEfa
        End Get
        Set(ByVal value As Integer)
            _AlunosEfa = value
        End Set
    End Property

    Public Property AlunosPro() As Integer
        Get
            Return _AlunosPro
        End Get
        Set(ByVal value As Integer)
            _AlunosPro = value
        End Set
    End Property

    Public Property AlunosSeg() As Integer
        Get
            Return _AlunosSeg
        End Get
        Set(ByVal value As Integer)
            _AlunosSeg = value
        End Set
    End Property

    Public Property AlunosPri() As Integer
        Get
            Return _AlunosPri
        End Get
        Set(ByVal value As Integer)
            _AlunosPri = value
        End Set
    End Property

    Public Property AlunosSec() As Integer
        Get
            Return _AlunosSec
        End Get
        Set(ByVal value As Integer)
            _AlunosSec = value
        End Set
    End Property

    Public Property AlunosTer() As Integer
        Get
            Return _AlunosTer
        End Get
        Set(ByVal value As Integer)
            _AlunosTer = value
        End Set
    End Property

    Public Property AlunosPre() As Integer
        Get
            Return _AlunosPre
        End Get
        Set(ByVal value As Integer)
            _AlunosPre = value
        End Set
    End Property
#End Region 'Propriedades

#Region "Metodos"

    ''' <summary>
    ''' Mixes property reads and direct field reads, which give the same values because the
    ''' properties add no logic. Counts 1 through 8 return 36. Adding a new level means adding it
    ''' here too, or the total silently omits it.
    ''' </summary>
    Public Function TotalAlunos() As Integer
        Return (((((AlunosPre + _AlunosPri) + _AlunosSeg + _AlunosTer) + AlunosSec + AlunosEfa) + AlunosPro) + AlunosCef)
    End Function

#End Region 'Metodos

#Region "Construtor"

    ''' <summary>
    ''' The order is pre, pri, seg, ter, then cef before sec, pro and efa, and finally the year and
    ''' the class count. Every parameter is Integer, so a misplaced argument compiles silently and
    ''' lands in the wrong level.
    ''' </summary>
    Public Sub New(ByVal alunosPre As Integer, ByVal alunosPri As Integer, ByVal alunosSeg As Integer, ByVal alunosTer As Integer, ByVal alunosCef As Integer, ByVal alunosSec As Integer, ByVal alunosPro As Integer, ByVal alunosEfa As Integer, ByVal anoLectivo As Integer, ByVal totalTurmas As Integer)
        _AnoLectivo = anoLectivo
        _AlunosPre = alunosPre
        _AlunosPri = alunosPri
        _AlunosSeg = alunosSeg
        _AlunosTer = alunosTer
        _AlunosSec = alunosSec
        _AlunosPro = alunosPro
        _AlunosEfa = alunosEfa
        _AlunosCef = alunosCef
        _TotalTurmas = totalTurmas
    End Sub

#End Region 'Construtor

End Class
End Namespace
