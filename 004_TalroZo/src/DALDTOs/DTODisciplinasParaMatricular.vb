' ReSharper disable once CheckNamespace 
Namespace DALDTOs
    ''' <summary>
    ''' Carries one subject a student can enroll in. It holds the subject's group and type, the
    ''' status and class for years 10, 11 and 12, and the course being applied for. The only
    ''' constructor takes ten Integer arguments, so there is no parameterless construction.
    ''' </summary>
    Public Class DTODisciplinasParaMatricular
        ''' <summary>
        ''' Each of these properties only reads and writes its private backing field. The
        ''' constructor writes the fields directly, so any check added to a setter would not run for
        ''' values given at construction.
        ''' </summary>
        Public Property PK_Disciplina As Integer
            Get
                Return _Pk_Disciplina
            End Get
            Set(value As Integer)
                _Pk_Disciplina = value
            End Set
        End Property

        Private _Pk_Disciplina As Integer

        Public Property Fk_GrupoOpcaoDisciplinar As Integer
            Get
                Return _Fk_GrupoOpcaoDisciplinar
            End Get
            Set(value As Integer)
                _Fk_GrupoOpcaoDisciplinar = value
            End Set
        End Property

        Private _Fk_GrupoOpcaoDisciplinar As Integer

        Public Property Fk_TipoDisciplina As Integer
            Get
                Return _Fk_TipoDisciplina
            End Get
            Set(value As Integer)
                _Fk_TipoDisciplina = value
            End Set
        End Property

        Private _Fk_TipoDisciplina As Integer

        ''' <summary>
        ''' The status and class ids come in pairs for years 10, 11 and 12. They are stored as
        ''' given, with no check that they agree with each other or with the course.
        ''' </summary>
        Public Property Fk_Situacao10Ano As Integer
            Get
                Return _Fk_Situacao10Ano
            End Get
            Set(value As Integer)
                _Fk_Situacao10Ano = value
            End Set
        End Property

        Private _Fk_Situacao10Ano As Integer

        Public Property Fk_Turma10Ano As Integer
            Get
                Return _Fk_Turma10Ano
            End Get
            Set(value As Integer)
                _Fk_Turma10Ano = value
            End Set
        End Property

        Private _Fk_Turma10Ano As Integer

        Public Property Fk_Situacao11Ano As Integer
            Get
                Return _Fk_Situacao11Ano
            End Get
            Set(value As Integer)
                _Fk_Situacao11Ano = value
            End Set
        End Property

        Private _Fk_Situacao11Ano As Integer

        Public Property Fk_Turma11Ano As Integer
            Get
                Return _Fk_Turma11Ano
            End Get
            Set(value As Integer)
                _Fk_Turma11Ano = value
            End Set
        End Property

        Private _Fk_Turma11Ano As Integer

        Public Property Fk_Situacao12Ano As Integer
            Get
                Return _Fk_Situacao12Ano
            End Get
            Set(value As Integer)
                _Fk_Situacao12Ano = value
            End Set
        End Property

        Private _Fk_Situacao12Ano As Integer

        Public Property Fk_Turma12Ano As Integer
            Get
                Return _Fk_Turma12Ano
            End Get
            Set(value As Integer)
                _Fk_Turma12Ano = value
            End Set
        End Property

        Private _Fk_Turma12Ano As Integer

        ''' <summary>
        ''' Curso a que o aluno se candidata para matricula
        ''' </summary>
        Private _Fk_Curso As Integer
#Region "Propriedades"
        Public Property Fk_Curso As Integer
            Get
                Return _Fk_Curso
            End Get
            Set
                _Fk_Curso = Value
            End Set
        End Property

        ''' <summary>
        ''' The three Grau properties are not set by the constructor. They stay 0 until assigned
        ''' after construction.
        ''' </summary>
        Public Property Grau10Ano As Integer
        Public Property Grau11Ano As Integer
        Public Property Grau12Ano As Integer
#End Region

        ''' <summary>
        ''' All ten parameters are Integers, so passing them in the wrong order still compiles but
        ''' fills the wrong fields. idCurso comes last in the list yet is assigned first, which has
        ''' no effect because every assignment is independent.
        ''' </summary>
        Public Sub New(idDisciplina As Integer, idGrupoOpcaoDisciplinar As Integer, idTipoDisciplina As Integer, idSit10Ano As Integer, idTurma10Ano As Integer, idSit11Ano As Integer, idTurma11Ano As Integer, idSit12Ano As Integer, idTurma12Ano As Integer, idCurso As Integer)
            _Fk_Curso = idCurso
            _Pk_Disciplina = idDisciplina
            _Fk_GrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar
            _Fk_TipoDisciplina = idTipoDisciplina
            _Fk_Situacao10Ano = idSit10Ano
            _Fk_Turma10Ano = idTurma10Ano
            _Fk_Situacao11Ano = idSit11Ano
            _Fk_Turma11Ano = idTurma11Ano
            _Fk_Situacao12Ano = idSit12Ano
            _Fk_Turma12Ano = idTurma12Ano
        End Sub
    End Class
End Namespace
