' Holds one teacher workload record: the keys that tie it to a class, subject, shift offer and
' teacher, the display texts for class year, class name, school and subject, the hours as a
' Double, and a teaching modality. Callers build it through one of two constructors that differ
' only in whether the modality is passed. Properties then read and overwrite the same private
' fields, so a read returns whatever was last set. Nothing here is validated or computed.
Namespace DALDTOs
    Public Class DTOCargaHorariaDocentes

        ''' <summary>
        ''' Primary key of the record; both constructors copy it unchanged, so zero or negative
        ''' values pass through as given.
        ''' </summary>
        Private _PK_CargaHorariaProfessor As Int32
        Private _FK_Turma As Int32
        Private _FK_Disciplina As Int32
        Private _FK_OfertaTurno As Int32
        Private _FK_Professor As Int32
        Private _Ano_Turma As String
        Private _Nome_Turma As String
        Private _Nome_Escola As String
        ''' <summary>
        ''' Backing field for Nome_Disciplina; the property and both constructors use this exact
        ''' spelling, so renaming it means updating all three places.
        ''' </summary>
        Private _Nome_Discipina As String
        ''' <summary>
        ''' Hours are kept as a Double, so a load such as 1.5 keeps its fraction; no rounding or
        ''' range check is applied.
        ''' </summary>
        Private _Carga_Horaria As Double

        ''' <summary>
        ''' The initializer sets Regular before either constructor body runs. The ten-argument
        ''' constructor never touches this field, so objects built with it report Regular until
        ''' ModalideEns is set.
        ''' </summary>
        Private _Modalidade As ModalidadeDeEnsino = ModalidadeDeEnsino.Regular

        Public Property PK_CargaHorariaProfessor() As Int32
            Get
                Return _PK_CargaHorariaProfessor
            End Get
            Set(ByVal Value As Int32)
                _PK_CargaHorariaProfessor = Value
            End Set
        End Property
        Public Property FK_Turma() As Int32
            Get
                Return _FK_Turma
            End Get
            Set(ByVal Value As Int32)
                _FK_Turma = Value
            End Set
        End Property
        Public Property FK_Disciplina() As Int32
            Get
                Return _FK_Disciplina
            End Get
            Set(ByVal Value As Int32)
                _FK_Disciplina = Value
            End Set
        End Property
        Public Property FK_OfertaTurno() As Int32
            Get
                Return _FK_OfertaTurno
            End Get
            Set(ByVal Value As Int32)
                _FK_OfertaTurno = Value
            End Set
        End Property
        Public Property FK_Professor() As Int32
            Get
                Return _FK_Professor
            End Get
            Set(ByVal Value As Int32)
                _FK_Professor = Value
            End Set
        End Property

        Public Property Ano_Turma() As String
            Get
                Return _Ano_Turma
            End Get
            Set(ByVal Value As String)
                _Ano_Turma = Value
            End Set
        End Property
        Public Property Nome_Turma() As String
            Get
                Return _Nome_Turma
            End Get
            Set(ByVal Value As String)
                _Nome_Turma = Value
            End Set
        End Property
        Public Property Nome_Escola() As String
            Get
                Return _Nome_Escola
            End Get
            Set(ByVal Value As String)
                _Nome_Escola = Value
            End Set
        End Property
        Public Property Nome_Disciplina() As String
            Get
                Return _Nome_Discipina
            End Get
            Set(ByVal Value As String)
                _Nome_Discipina = Value
            End Set
        End Property
        Public Property Carga_Horaria() As Double
            Get
                Return _Carga_Horaria
            End Get
            Set(ByVal Value As Double)
                _Carga_Horaria = Value
            End Set
        End Property

        ''' <summary>
        ''' Exposes _Modalidade under a different name, so search for ModalideEns when tracing where
        ''' the modality is set.
        ''' </summary>
        Public Property ModalideEns As ModalidadeDeEnsino
            Get
                Return _Modalidade
            End Get
            Set(value As ModalidadeDeEnsino)
                _Modalidade = value
            End Set
        End Property


        ''' <summary>
        ''' Copies each argument into its field in parameter order and leaves the modality at its
        ''' Regular default.
        ''' </summary>
        Public Sub New(ByVal PKCargaHorariaProfessor As Int32,
            ByVal FKTurma As Int32,
            ByVal FKDisciplina As Int32,
            ByVal FKOfertaTurno As Int32,
            ByVal FKProfessor As Int32,
            ByVal AnoTurma As String,
            ByVal NomeTurma As String,
            ByVal NomeEscola As String,
            ByVal NomeDiscipina As String,
            ByVal CargaHoraria As Double)

            _PK_CargaHorariaProfessor = PKCargaHorariaProfessor
            _FK_Turma = FKTurma
            _FK_Disciplina = FKDisciplina
            _FK_OfertaTurno = FKOfertaTurno
            _FK_Professor = FKProfessor
            _Ano_Turma = AnoTurma
            _Nome_Turma = NomeTurma
            _Nome_Escola = NomeEscola
            _Nome_Discipina = NomeDiscipina
            _Carga_Horaria = CargaHoraria
        End Sub


        ''' <summary>
        ''' Makes the same copies as the shorter constructor and also sets the modality. Passing
        ''' ModalidadeDeEnsino.Regular here gives the same object as the shorter form.
        ''' </summary>
        Public Sub New(ByVal PKCargaHorariaProfessor As Int32,
            ByVal FKTurma As Int32,
            ByVal FKDisciplina As Int32,
            ByVal FKOfertaTurno As Int32,
            ByVal FKProfessor As Int32,
            ByVal AnoTurma As String,
            ByVal NomeTurma As String,
            ByVal NomeEscola As String,
            ByVal NomeDiscipina As String,
            ByVal CargaHoraria As Double, ByVal Modalidad As ModalidadeDeEnsino)

            _PK_CargaHorariaProfessor = PKCargaHorariaProfessor
            _FK_Turma = FKTurma
            _FK_Disciplina = FKDisciplina
            _FK_OfertaTurno = FKOfertaTurno
            _FK_Professor = FKProfessor
            _Ano_Turma = AnoTurma
            _Nome_Turma = NomeTurma
            _Nome_Escola = NomeEscola
            _Nome_Discipina = NomeDiscipina
            _Carga_Horaria = CargaHoraria
            _Modalidade = Modalidad
        End Sub

    End Class
End Namespace
