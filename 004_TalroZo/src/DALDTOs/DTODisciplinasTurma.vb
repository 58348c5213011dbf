' Describes one subject as offered to a class group: its curriculum keys, name, teacher, shift
' numbers, weekly hours, absence limit and flags. Older values sit in private fields behind plain
' properties, and newer ones use auto-properties. The only computed member is the Abreviatura
' getter, which builds a fallback from the subject name and caches it. Both constructors create an
' empty TDisciplinas list, but they leave the four key lists as Nothing, so code must assign those
' lists before adding to them.
Namespace DALDTOs
Public Class DTODisciplinasTurma
    Private _PK_Disciplina As Integer
    Private _FK_OfertaCurricular As Integer
    Private _FK_MatrizCurricular As Integer
    Private _FK_GrupoOpcaoDisciplinar As Integer
    Private _FK_DistribuicaoCurricular As Integer
    Private _Disciplina As String
    Private _Abreviatura As String
    Private _Ordem As Integer
    Private _Professor As String
    Private _Turno As Integer
    Private _TurnoInicial As Integer
    Private _CargaHorariaSemanal As Double
    Private _Aulas_Apoio As Boolean
    Private _Categoria As String
    Private _NumMaximoFaltas As Integer
    ''' <summary>
    ''' Only the full constructor sets this auto-property, and it defaults to False when the
    ''' argument is omitted.
    ''' </summary>
    Public Property EnsinoArticulado() As Boolean

    Public Property Semestre() As Integer
    Public Property ECTS() As Double
    ''' <summary>
    ''' Neither constructor assigns IDTipo, so it stays 0 until a caller sets it.
    ''' </summary>
    Public Property IDTipo() As Integer
    ''' <summary>
    ''' Both constructors create this list empty, so it is never Nothing on a new instance. Each
    ''' entry pairs one integer with two strings.
    ''' </summary>
    Public Property TDisciplinas As List(Of Tuple(Of Integer, String, String))

    ''' <summary>
    ''' No constructor creates these four lists, so they start as Nothing.
    ''' </summary>
    Public Property LFK_OfertaCurricular As List(Of Integer)
    Public Property LFK_MatrizCurricular As List(Of Integer)
    Public Property LFK_GrupoOpcaoDisciplinar As List(Of Integer)
    Public Property LFK_DistribuicaoCurricular As List(Of Integer)

    Public Property PK_Disciplina() As Integer
        Get
            Return _PK_Disciplina
        End Get
        Set(ByVal value As Integer)
            _PK_Disciplina = value
        End Set
    End Property
    Public Property FK_OfertaCurricular() As Integer
        Get
            Return _FK_OfertaCurricular
        End Get
        Set(ByVal value As Integer)
            _FK_OfertaCurricular = value
        End Set
    End Property
    Public Property FK_MatrizCurricular() As Integer
        Get
            Return _FK_MatrizCurricular
        End Get
        Set(ByVal value As Integer)
            _FK_MatrizCurricular = value
        End Set
    End Property
    Public Property FK_DistribuicaoCurricular() As Integer
        Get
            Return _FK_DistribuicaoCurricular
        End Get
        Set(ByVal value As Integer)
            _FK_DistribuicaoCurricular = value
        End Set
    End Property
    Public Property FK_GrupoOpcaoDisciplinar() As Integer
        Get
            Return _FK_GrupoOpcaoDisciplinar
        End Get
        Set(ByVal value As Integer)
            _FK_GrupoOpcaoDisciplinar = value
        End Set
    End Property
    Public Property Disciplina() As String
        Get
            Return _Disciplina
        End Get
        Set(ByVal value As String)
            _Disciplina = value
        End Set
    End Property
    Public Property Abreviatura() As String
        Get
            ' In Visual Basic, Nothing compares equal to "", so this branch runs both for an unset
            ' abbreviation, as after the parameterless constructor, and for an empty one.
            If _Abreviatura = "" Then
                ' Takes up to the first three characters of the name. For example, "Matemática"
                ' gives "Mat", a two-letter name stays two letters, and an empty name gives "",
                ' which the next step turns into ".".
                _Abreviatura = Left(_Disciplina, 3)
                ' Appends a dot only when one is missing, so "Mat" becomes "Mat." but a name
                ' starting with "Ed." stays "Ed.".
                If Not _Abreviatura.EndsWith(".") Then
                    ' The result is written back to the field, so later reads return the cached
                    ' value even if Disciplina changes. Setting Abreviatura to "" makes the next
                    ' read rebuild it.
                    _Abreviatura &= "."
                End If
            End If
            Return _Abreviatura
        End Get
        Set(ByVal value As String)
            _Abreviatura = value
        End Set
    End Property
    Public Property Ordem() As Integer
        Get
            Return _Ordem
        End Get
        Set(ByVal value As Integer)
            _Ordem = value
        End Set
    End Property
    Public Property Professor() As String
        Get
            Return _Professor
        End Get
        Set(ByVal value As String)
            _Professor = value
        End Set
    End Property
    Public Property Turno() As Integer
        Get
            Return _Turno
        End Get
        Set(ByVal value As Integer)
            _Turno = value
        End Set
    End Property
    Public Property TurnoInicial() As Integer
        Get
            Return _TurnoInicial
        End Get
        Set(ByVal value As Integer)
            _TurnoInicial = value
        End Set
    End Property
    Public Property CargaHorariaSemanal() As Double
        Get
            Return _CargaHorariaSemanal
        End Get
        Set(ByVal value As Double)
            _CargaHorariaSemanal = value
        End Set
    End Property
    Public Property Aulas_Apoio() As Boolean
        Get
            Return _Aulas_Apoio
        End Get
        Set(ByVal value As Boolean)
            _Aulas_Apoio = value
        End Set
    End Property

    Public Property Categoria() As String
        Get
            Return _Categoria
        End Get
        Set(ByVal value As String)
            _Categoria = value
        End Set
    End Property

    Public Property NumMaximoFaltas() As Integer
        Get
            Return _NumMaximoFaltas
        End Get
        Set(ByVal value As Integer)
            _NumMaximoFaltas = value
        End Set
    End Property

    Public Sub New()
        TDisciplinas = New List(Of Tuple(Of Integer, String, String))()
        ' Sets the key explicitly to 0, the same value an Integer field holds by default.
        Me.PK_Disciplina = 0
    End Sub
    ''' <summary>
    ''' Takes every field value in one call. The last three parameters are optional, so callers that
    ''' omit them get EnsinoArticulado False, Semestre 0 and ECTS 0.
    ''' </summary>
    Public Sub New(ByVal PKDisciplina As Integer, ByVal FKOfertaCurricular As Integer, ByVal FKMatrizCurricular As Integer, ByVal FKDistribuicao As Integer, ByVal FKGrupoOpcaoDisciplinar As Integer, ByVal NomeDisciplina As String, ByVal DiscAbrev As String, ByVal OrdemDisciplina As Integer, ByVal NomeProfessor As String, ByVal NumeroTurno As Integer, ByVal NumTurnoInicial As Integer, ByVal HorasSemanais As Double, ByVal AulasApoio As Boolean, CartegoriaMatriz As String, maxfaltas As Integer, Optional ensinoarticulado As Boolean = False, Optional semestre As Integer = 0, Optional ects As Double = 0)
        TDisciplinas = New List(Of Tuple(Of Integer, String, String))()
        _Categoria = CartegoriaMatriz
        _PK_Disciplina = PKDisciplina
        _FK_OfertaCurricular = FKOfertaCurricular
        _FK_MatrizCurricular = FKMatrizCurricular
        _FK_DistribuicaoCurricular = FKDistribuicao
        _FK_GrupoOpcaoDisciplinar = FKGrupoOpcaoDisciplinar
        _Disciplina = NomeDisciplina
        ' If DiscAbrev is empty or Nothing, it is stored as is and replaced by the derived form
        ' only on the first read of Abreviatura.
        _Abreviatura = DiscAbrev
        _Ordem = OrdemDisciplina
        _Professor = NomeProfessor
        _Turno = NumeroTurno
        _TurnoInicial = NumTurnoInicial
        _CargaHorariaSemanal = HorasSemanais
        _Aulas_Apoio = AulasApoio
        _NumMaximoFaltas = maxfaltas
        Me.EnsinoArticulado = ensinoarticulado
        Me.Semestre = semestre
        Me.ECTS = ects
    End Sub

End Class
End Namespace
