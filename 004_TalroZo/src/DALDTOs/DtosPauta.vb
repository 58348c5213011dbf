' Defines three data carriers used around a marks sheet: a teacher's assignment to a discipline or
' module offer, a one-line curricular summary, and a student's curricular units with marks in
' three numbered sets. Each is filled in full through its constructor and then used through
' properties without validation. The teacher and unit carriers hold an EModulo flag next to keys
' for both the curricular and the modular side, so one type serves both kinds of row.
Namespace DALDTOs

    ''' <summary>
    ''' Pairs each curricular key (PK_OfertaProfessor, FK_OfertaCurricular, FK_OfertaTurno) with a
    ''' modular counterpart (PK_OfertaProfessorModulo, FK_OfertaModular, FK_OfertaTurnoModulo). It
    ''' also holds the teacher, the Inicio to Fim span and the Activo flag.
    ''' </summary>
    Public Class DTOProfessoresDaModuloDisciplina

        Private _PK_OfertaProfessor As Integer

        Private _FK_OfertaCurricular As Integer

        Private _FK_OfertaTurno As Integer

        Private _PK_OfertaProfessorModulo As Integer

        Private _FK_OfertaModular As Integer

        Private _FK_OfertaTurnoModulo As Integer

        Private _FK_Professor As Integer

        Private _Professor As String

        Private _Inicio As Date

        Private _Fim As Date

        Private _Activo As Boolean

        ''' <summary>
        ''' The only nullable key: it may hold no value, whereas every other key defaults to 0 when
        ''' unset.
        ''' </summary>
        Private _FK_ProfessorSubstitui As Nullable(Of Integer)

        Private _Turno As Integer

        Private _EModulo As Boolean


        Public Property PK_OfertaProfessor As Integer
            Get
                Return _PK_OfertaProfessor
            End Get
            Set(value As Integer)
                _PK_OfertaProfessor = value
            End Set
        End Property

        Public Property FK_OfertaCurricular As Integer
            Get
                Return _FK_OfertaCurricular
            End Get
            Set(value As Integer)
                _FK_OfertaCurricular = value
            End Set
        End Property

        Public Property PK_OfertaProfessorModulo As Integer
            Get
                Return _PK_OfertaProfessorModulo
            End Get
            Set(value As Integer)
                _PK_OfertaProfessorModulo = value
            End Set
        End Property

        Public Property FK_OfertaModular As Integer
            Get
                Return _FK_OfertaModular
            End Get
            Set(value As Integer)
                _FK_OfertaModular = value
            End Set
        End Property

        Public Property FK_Professor As Integer
            Get
                Return _FK_Professor
            End Get
            Set(value As Integer)
                _FK_Professor = value
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes _FK_OfertaTurnoModulo, the modular counterpart of FK_OfertaTurno;
        ''' callers bind to this exact property name.
        ''' </summary>
        Public Property FK_OfertaTurnoMoludo As Integer
            Get
                Return _FK_OfertaTurnoModulo
            End Get
            Set(value As Integer)
                _FK_OfertaTurnoModulo = value
            End Set
        End Property

        Public Property Professor As String
            Get
                Return _Professor
            End Get
            Set(value As String)
                _Professor = value
            End Set
        End Property

        Public Property Inicio As Date
            Get
                Return _Inicio
            End Get
            Set(value As Date)
                _Inicio = value
            End Set
        End Property

        Public Property Fim As Date
            Get
                Return _Fim
            End Get
            Set(value As Date)
                _Fim = value
            End Set
        End Property

        Public Property Activo As Boolean
            Get
                Return _Activo
            End Get
            Set(value As Boolean)
                _Activo = value
            End Set
        End Property

        Public Property FK_ProfessorSubstitui As Integer?
            Get
                Return _FK_ProfessorSubstitui
            End Get
            Set(value As Integer?)
                _FK_ProfessorSubstitui = value
            End Set
        End Property

        Public Property FK_OfertaTurno As Integer
            Get
                Return _FK_OfertaTurno
            End Get
            Set(value As Integer)
                _FK_OfertaTurno = value
            End Set
        End Property

        Public Property Turno As Integer
            Get
                Return _Turno
            End Get
            Set(value As Integer)
                _Turno = value
            End Set
        End Property

        Public Property EModulo As Boolean
            Get
                Return _EModulo
            End Get
            Set(value As Boolean)
                _EModulo = value
            End Set
        End Property


        ''' <summary>
        ''' Parameter order differs from both field and property order. Both primary keys come
        ''' first, then both offer keys, then the teacher data, then the two turn keys and the turn
        ''' number. Values are stored unchanged, with no check that InicioActivo precedes FimActivo
        ''' or that Activo agrees with those dates.
        ''' </summary>
        Public Sub New(ByVal PKOfertaProfessor As Integer,
                       ByVal PKOfertaProfessorModulo As Integer,
                       ByVal FKOfertaCurricular As Integer,
                       ByVal FKOfertaModular As Integer,
                       ByVal FKProfessor As Integer,
                       ByVal Professor As String,
                       ByVal InicioActivo As Date,
                       ByVal FimActivo As Date,
                       ByVal ProfessorActivo As Boolean,
                       ByVal FKProfessorSubstitui As Integer?,
                       ByVal FKOfertaTurno As Integer, ByVal FKOfertaTurnoModulo As Integer, ByVal NumeroTurno As Integer, ByVal eModulo As Boolean)
            MyBase.New()

            _PK_OfertaProfessor = PKOfertaProfessor
            _FK_OfertaCurricular = FKOfertaCurricular
            _PK_OfertaProfessorModulo = PKOfertaProfessorModulo
            _FK_OfertaModular = FKOfertaModular
            _FK_Professor = FKProfessor
            _Professor = Professor
            _Inicio = InicioActivo
            _Fim = FimActivo
            _Activo = ProfessorActivo
            _FK_ProfessorSubstitui = FKProfessorSubstitui
            _FK_OfertaTurno = FKOfertaTurno
            _FK_OfertaTurnoModulo = FKOfertaTurnoModulo
            _Turno = NumeroTurno
            _EModulo = eModulo
        End Sub

    End Class

    ''' <summary>
    ''' Holds one discipline's mark and summary text as strings, so a non-numeric mark can be
    ''' carried as given; IsModulo flags module rows.
    ''' </summary>
    Public Class DTOSinteseCurricular

        Private _Disciplina As String

        Private _isModulo As Boolean

        Private _Nota As String

        Private _Sintese As String

        Public Property IsModulo As Boolean
            Get
                Return _isModulo
            End Get
            Set(value As Boolean)
                _isModulo = value
            End Set
        End Property

        Public Property Disciplina As String
            Get
                Return _Disciplina
            End Get
            Set(value As String)
                _Disciplina = value
            End Set
        End Property

        Public Property Nota As String
            Get
                Return _Nota
            End Get
            Set(value As String)
                _Nota = value
            End Set
        End Property

        Public Property Sintese As String
            Get
                Return _Sintese
            End Get
            Set(value As String)
                _Sintese = value
            End Set
        End Property

        ''' <summary>
        ''' Writes to the underscore fields because each parameter matches a property name up to
        ''' letter case, which VB treats as the same identifier inside the constructor.
        ''' </summary>
        Public Sub New(disciplina As String, nota As String, sintese As String, isModulo As Boolean)
            _Disciplina = disciplina
            _Nota = nota
            _Sintese = sintese
            _isModulo = isModulo
        End Sub

    End Class

    ''' <summary>
    ''' Uses auto-implemented properties. For each of the three numbered sets (1P, 2P, 3P) it keeps
    ''' the mark as text, an alinea key, a description, a positive flag and an FK_Nota key,
    ''' alongside the enrolment line keys and the line's situation.
    ''' </summary>
    Public Class DTOUnidadesCurricularesAlunoComNotas

        ''' <summary>
        ''' FK_Nota1P, FK_Nota2P and FK_Nota3P have no constructor parameter and stay 0 until set
        ''' through their properties.
        ''' </summary>
        Public Property FK_Nota1P As Int32

        Public Property FK_Nota2P As Int32

        Public Property FK_Nota3P As Int32

        Public Property EModulo As Boolean

        Public Property PK_UnidadeCurricular As Int32

        Public Property NomeUnidadeCurricular As String

        Public Property FK_TipoAvaliacao As Int32

        ''' <summary>
        ''' Marks are strings, so an empty or non-numeric value is kept as given. Whether a mark is
        ''' positive is not derived here; it is carried separately in Nota1PPositiva and its
        ''' siblings.
        ''' </summary>
        Public Property Nota1P As String

        Public Property FK_Alinea1P As Int32

        Public Property Nota2P As String

        Public Property FK_Alinea2P As Int32

        Public Property Nota3P As String

        Public Property FK_Alinea3P As Int32

        Public Property PK_LinhaMatriculaNota As Int32

        Public Property PK_LinhaMatricula As Int32

        Public Property FK_SituacaoLinhaMatricula As Int32

        Public Property Descricao_SituacaoLinhaMatricula As String

        Public Property AdicaoCurricular As Boolean

        Public Property Nota1PDescricao As String

        Public Property Nota2PDescricao As String

        Public Property Nota3PDescricao As String

        Public Property Nota1PPositiva As Boolean

        Public Property Nota2PPositiva As Boolean

        Public Property Nota3PPositiva As Boolean

        ''' <summary>
        ''' The parameters pkDisciplina and nomeDisciplina fill PK_UnidadeCurricular and
        ''' NomeUnidadeCurricular. Callers must pass all twenty-one values positionally, with the
        ''' three positive flags last, after the three descriptions.
        ''' </summary>
        Public Sub New(ByVal pkDisciplina As Int32,
                       ByVal nomeDisciplina As String,
                       ByVal fkTipoAvaliacao As Int32,
                       ByVal nota1P As String,
                       ByVal fkAlinea1P As Int32,
                       ByVal nota2P As String,
                       ByVal fkAlinea2P As Int32,
                       ByVal nota3P As String,
                       ByVal fkAlinea3P As Int32, ByVal pkLinhaMatriculaNota As Int32, ByVal pkLinhaMatricula As Int32,
                       ByVal fkSituacaoLinhaMatricula As Int32, ByVal DescricaoSituacaoLinhaMatricula As String,
                       ByVal adicaoCurricular As Boolean, eModulo As Boolean, nota1pDescricao As String, nota2pDescricao As String, nota3pDescricao As String, nota1pPositiva As Boolean, nota2pPositiva As Boolean, nota3pPositiva As Boolean)

            MyBase.New()
            ' An unqualified name works only where the parameter name differs from the property,
            ' as pkDisciplina does here.
            PK_UnidadeCurricular = pkDisciplina
            NomeUnidadeCurricular = nomeDisciplina
            FK_TipoAvaliacao = fkTipoAvaliacao
            ' Me. is required here because the parameter nota1P matches the property Nota1P under
            ' VB's case-insensitive names. A bare Nota1P would assign the parameter to itself and
            ' leave the property empty. The same holds for every Me.-qualified line below.
            Me.Nota1P = nota1P
            FK_Alinea1P = fkAlinea1P
            Me.Nota2P = nota2P
            FK_Alinea2P = fkAlinea2P
            Me.Nota3P = nota3P
            FK_Alinea3P = fkAlinea3P
            PK_LinhaMatriculaNota = pkLinhaMatriculaNota
            PK_LinhaMatricula = pkLinhaMatricula
            FK_SituacaoLinhaMatricula = fkSituacaoLinhaMatricula
            Descricao_SituacaoLinhaMatricula = DescricaoSituacaoLinhaMatricula
            Me.AdicaoCurricular = adicaoCurricular
            Me.EModulo = eModulo

            Me.Nota1PDescricao = nota1pDescricao
            Me.Nota2PDescricao = nota2pDescricao
            Me.Nota3PDescricao = nota3pDescricao
            Me.Nota1PPositiva = nota1pPositiva
            Me.Nota2PPositiva = nota2pPositiva
            Me.Nota3PPositiva = nota3pPositiva

        End Sub

    End Class

End Namespace
