' Describes one absence in detail: the student, the absence line key, the date as text, the
' absence type id and abbreviation, the lesson period id and text, the subject and the module. The
' twelve-argument constructor fills those values. Further read/write properties for the enrolment,
' the shift, the module cycle and the absence type name keep their defaults until the caller sets
' them. Read-only properties return some of these values under other names; they read the source
' on each call, so a later change to the source shows through at once.
Namespace DALDTOs
Partial Public Class DTOFaltasAlunoDisciplinaDiscriminado
    Private _PK_Aluno As Integer
    Public Property PK_Aluno() As Integer
        Get
            Return _PK_Aluno
        End Get
        Set(ByVal value As Integer)
            _PK_Aluno = value
        End Set
    End Property

    Private _PK_LinhaMatriculaFalta As Integer
    Public Property PK_LinhaMatriculaFalta() As Integer
        Get
            Return _PK_LinhaMatriculaFalta
        End Get
        Set(ByVal value As Integer)
            _PK_LinhaMatriculaFalta = value
        End Set
    End Property

    ''' <summary>
    ''' The absence date is a String, so any format the caller supplies is stored and returned
    ''' unchanged.
    ''' </summary>
    Private _Data_Falta As String
    Public Property Data_Falta() As String
        Get
            Return _Data_Falta
        End Get
        Set(ByVal value As String)
            _Data_Falta = value
        End Set
    End Property

    Private _FK_TipoFalta As Integer
    Public Property FK_TipoFalta() As Integer
        Get
            Return _FK_TipoFalta
        End Get
        Set(ByVal value As Integer)
            _FK_TipoFalta = value
        End Set
    End Property

    Private _Abreviatura_Falta As String
    Public Property Abreviatura_Falta() As String
        Get
            Return _Abreviatura_Falta
        End Get
        Set(ByVal value As String)
            _Abreviatura_Falta = value
        End Set
    End Property

    ''' <summary>
    ''' ID_TempoLectivo is the period's id and Tempo_Lectivo its text. Nothing checks that they
    ''' match.
    ''' </summary>
    Private _ID_TempoLectivo As Integer
    Public Property ID_TempoLectivo() As Integer
        Get
            Return _ID_TempoLectivo
        End Get
        Set(ByVal value As Integer)
            _ID_TempoLectivo = value
        End Set
    End Property

    Private _Tempo_Lectivo As String
    Public Property Tempo_Lectivo() As String
        Get
            Return _Tempo_Lectivo
        End Get
        Set(ByVal value As String)
            _Tempo_Lectivo = value
        End Set
    End Property

    Private _FK_Disciplina As Integer
    Public Property FK_Disciplina() As Integer
        Get
            Return _FK_Disciplina
        End Get
        Set(ByVal value As Integer)
            _FK_Disciplina = value
        End Set
    End Property
    Private _Nome_Disciplina As String
    Public Property Nome_Disciplina() As String
        Get
            Return _Nome_Disciplina
        End Get
        Set(ByVal value As String)
            _Nome_Disciplina = value
        End Set
    End Property

    Private _PK_Modulo As Integer
    Public Property PK_Modulo() As Integer
        Get
            Return _PK_Modulo
        End Get
        Set(ByVal value As Integer)
            _PK_Modulo = value
        End Set
    End Property

    Private _Codigo_Modulo As String
    Public Property Codigo_Modulo() As String
        Get
            Return _Codigo_Modulo
        End Get
        Set(ByVal value As String)
            _Codigo_Modulo = value
        End Set
    End Property

    Private _Descricao_Modulo As String
    Public Property Descricao_Modulo() As String
        Get
            Return _Descricao_Modulo
        End Get
        Set(ByVal value As String)
            _Descricao_Modulo = value
        End Set
    End Property

    ''' <summary>
    ''' Arguments are positional. IDTempoLectivo, FKDisciplina and PKModulo are all Integer, so
    ''' misordering them compiles but fills the wrong properties.
    ''' </summary>
    Public Sub New(
                ByVal PKAluno As Integer,
                ByVal PKLinhaMatriculaFalta As Integer,
                ByVal DataFalta As String,
                ByVal FKTipoFalta As Integer,
                ByVal AbreviaturaFalta As String,
                ByVal IDTempoLectivo As Integer,
                ByVal TempoLectivo As String,
                ByVal FKDisciplina As Integer,
                ByVal NomeDisciplina As String,
                ByVal PKModulo As Integer,
                ByVal CodigoModulo As String,
                ByVal DescricaoModulo As String
            )
        _PK_Aluno = PKAluno
        _PK_LinhaMatriculaFalta = PKLinhaMatriculaFalta
        _Data_Falta = DataFalta
        _FK_TipoFalta = FKTipoFalta
        _Abreviatura_Falta = AbreviaturaFalta
        _ID_TempoLectivo = IDTempoLectivo
        _Tempo_Lectivo = TempoLectivo
        _FK_Disciplina = FKDisciplina
        ' PK_Modulo and Codigo_Modulo are set before Nome_Disciplina, unlike the argument order.
        ' The order has no effect, since each line writes a separate field.
        _PK_Modulo = PKModulo
        _Codigo_Modulo = CodigoModulo
        _Nome_Disciplina = NomeDisciplina
        _Descricao_Modulo = DescricaoModulo
    End Sub

    ''' <summary>The enrolment, the shift and the training component (module cycle) the absence belongs to.</summary>
    Public Property FK_TurmaMatriculaAluno As Integer
    ''' <summary>
    ''' FK_OfertaTurnoAluno and FK_ModuloCicloAvaliacao, like FK_TurmaMatriculaAluno above, are not
    ''' constructor arguments, so they read 0 until a caller assigns them.
    ''' </summary>
    Public Property FK_OfertaTurnoAluno As Integer
    Public Property FK_ModuloCicloAvaliacao As Integer

    ''' <summary>PK_Aluno, PK_Modulo and FK_Disciplina under the names the attendance maps use.</summary>
    Public ReadOnly Property FK_Aluno As Integer
        Get
            ' Reads PK_Aluno on each call rather than copying it. With no setter, changes must go
            ' through PK_Aluno: setting PK_Aluno to 42 makes FK_Aluno return 42.
            Return PK_Aluno
        End Get
    End Property

    Public ReadOnly Property FK_ModuloCurricular As Integer
        Get
            Return PK_Modulo
        End Get
    End Property

    Public ReadOnly Property FK_DisciplinaCurso As Integer
        Get
            Return FK_Disciplina
        End Get
    End Property
    ''' <summary>The enrolment under the name the app's absence details use.</summary>
    Public ReadOnly Property PK_Matricula As Integer
        Get
            ' FK_TurmaMatriculaAluno is not set by the constructor, so PK_Matricula returns 0 on a
            ' freshly built instance until that property is assigned.
            Return FK_TurmaMatriculaAluno
        End Get
    End Property

    ''' <summary>The name of the absence type, where the list that builds the line knows it.</summary>
    Public Property DescricaoFalta As String


End Class
End Namespace
