' Aggregates student counts for one school year across five groups (Pre, Bas, Sec, Pro, Efa), each
' a nested Alunos holding separate male and female counts. The year is stored as an integer and
' shown as a span of two consecutive numbers. The total methods read all five groups on every
' call, so each group must be set before any total is requested.
Namespace DALDTOs
Public Class DTOQH1
#Region "Propriedades"

    Private _AnoLectivo As Integer
    Private _AlunosPre As Alunos
    Private _AlunosBas As Alunos
    Private _AlunosSec As Alunos
    Private _AlunosPro As Alunos
    Private _AlunosEfa As Alunos

    ''' <summary>
    ''' Because + binds tighter than &amp;, _AnoLectivo + 1 is computed as a number before joining:
    ''' a stored 100 reads as "100 / 101".
    ''' </summary>
    Public ReadOnly Property AnoLectivo() As String
        Get
            Return _AnoLectivo & " / " & _AnoLectivo + 1
        End Get
    End Property

    Public Property AlunosEfa() As Alunos
        Get
            Return _AlunosEfa
        End Get
        Set(ByVal value As Alunos)
            _AlunosEfa = value
        End Set
    End Property

    Public Property AlunosPro() As Alunos
        Get
            Return _AlunosPro
        End Get
        Set(ByVal value As Alunos)
            _AlunosPro = value
        End Set
    End Property

    Public Property AlunosSec() As Alunos
        Get
            Return _AlunosSec
        End Get
        Set(ByVal value As Alunos)
            _AlunosSec = value
        End Set
    End Property

    Public Property AlunosBas() As Alunos
        Get
            Return _AlunosBas
        End Get
        Set(ByVal value As Alunos)
            _AlunosBas = value
        End Set
    End Property

    Public Property AlunosPre() As Alunos
        Get
            Return _AlunosPre
        End Get
        Set(ByVal value As Alunos)
            _AlunosPre = value
        End Set
    End Property
#End Region 'Propriedades

#Region "Metodos"

    ''' <summary>
    ''' If any of the five groups is Nothing, the member access throws NullReferenceException.
    ''' </summary>
    Public Function TotalMasculino() As Integer
        Return (((AlunosBas.TotalMasculino + AlunosPre.TotalMasculino) + AlunosSec.TotalMasculino) + AlunosEfa.TotalMasculino) + AlunosPro.TotalMasculino
    End Function

    Public Function TotalMFeminino() As Integer
        Return (((AlunosBas.TotalFeminino + AlunosPre.TotalFeminino) + AlunosSec.TotalFeminino) + AlunosEfa.TotalFeminino) + AlunosPro.TotalFeminino
    End Function

    ''' <summary>
    ''' Adds the two sums above, so each group is read twice; 40 male and 45 female give 85.
    ''' </summary>
    Public Function TotalMAlunos() As Integer
        Return TotalMasculino() + TotalMFeminino()
    End Function

#End Region 'Metodos

#Region "Construtor"

    ''' <summary>
    ''' The parameter order is pre, bas, sec, pro, efa, then the year, which differs from the
    ''' property order; the group objects are stored as references without checks.
    ''' </summary>
    Public Sub New(ByVal alunosPre As Alunos, ByVal alunosBas As Alunos, ByVal alunosSec As Alunos, ByVal alunosPro As Alunos, ByVal alunosEfa As Alunos, ByVal anoLectivo As Integer)
        _AnoLectivo = anoLectivo
        _AlunosPre = alunosPre
        _AlunosBas = alunosBas
        _AlunosSec = alunosSec
        _AlunosPro = alunosPro
        _AlunosEfa = alunosEfa
    End Sub

#End Region 'Construtor

#Region "Classe Alunos"

    Public Class Alunos

#Region "Propriedades"

        Public TotalMasculino As Integer
        Public TotalFeminino As Integer

        ''' <summary>
        ''' The integer sum is returned through a String-typed property, so 3 male and 4 female
        ''' yield the text "7".
        ''' </summary>
        ReadOnly Property Total As String
            Get
                Return TotalMasculino + TotalFeminino
            End Get
        End Property

#End Region 'Propriedades

#Region "Construtor"

        ''' <summary>
        ''' The female count comes first and the male count second, the reverse of the field order.
        ''' </summary>
        Public Sub New(ByVal totalFeminino As Integer, ByVal totalMasculino As Integer)
            Me.TotalMasculino = totalMasculino
            Me.TotalFeminino = totalFeminino
        End Sub

#End Region 'Construtor

    End Class

#End Region 'Classe Alunos

End Class
End Namespace
