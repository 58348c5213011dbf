' Holds plain carrier classes in the DALDTOs namespace that move rows of discipline-related data
' between layers, with almost no logic of their own. Each class is filled through its constructor,
' which copies arguments straight into properties or backing fields. Every property keeps a public
' setter, so callers can change values after construction. The classes share no state and need no
' call order beyond construction. DTODisciplinaConjunta is the only one with behaviour: it stamps
' each instance with a fresh GUID string and builds a display text from three of its fields.
Imports TalroZo.Utils


Namespace DALDTOs

    ''' <summary>
    ''' Carries three numbered results for one row keyed by Pk_AdicaoCurriculoAluno. Each number has
    ''' a value, a description and a flag, kept as separate properties rather than an array, so code
    ''' that handles all three must name each one in turn.
    ''' </summary>
    Public Class DTODisciplinaAdicaoCurriculoAluno

#Region "Atributos"

        ''' <summary>
        ''' The three Fk_AvaliacaoQuantitativaQualitativa properties are not constructor parameters,
        ''' so they stay 0 until a caller sets them after construction.
        ''' </summary>
        Public Property Fk_AvaliacaoQuantitativaQualitativa1Periodo As Integer
        Public Property Fk_AvaliacaoQuantitativaQualitativa2Periodo As Integer
        Public Property Fk_AvaliacaoQuantitativaQualitativa3Periodo As Integer
        Public Property Pk_AdicaoCurriculoAluno As Integer
        Public Property Fk_Aluno As Integer
        Public Property Fk_Turma As Integer
        Public Property Fk_Matricula As Integer
        Public Property Fk_TipoAvaliacao As Integer
        Public Property Fk_Disciplina As Integer
        Public Property Fk_SituacaoMatricula As Integer
        ''' <summary>
        ''' Nota values are kept as strings, so any conversion to a number is left to the caller;
        ''' Nota1PDescricao and Nota1Positiva hold the matching description and flag.
        ''' </summary>
        Public Property Nota1P As String
        Public Property Nota1PDescricao As String
        Public Property Nota1Positiva As Boolean
        Public Property Nota2P As String
        Public Property Nota2PDescricao As String
        Public Property Nota2Positiva As Boolean
        Public Property Nota3P As String
        Public Property Nota3PDescricao As String
        Public Property Nota3Positiva As Boolean

#End Region 'Atributos

#Region "Construtor"

        ''' <summary>
        ''' The arguments come in groups of three per result (value, description, flag), so
        ''' positional calls must keep that order. The parameters end in PPositiva, while the
        ''' properties they fill end in Positiva.
        ''' </summary>
        Public Sub New(pkAdicaoCurriculoAluno As Integer, fkAluno As Integer, fkTurma As Integer, fkMatricula As Integer, fkTipoAvaliacao As Integer, fkDisciplina As Integer, fkSituacaoMatricula As Integer, nota1P As String, nota1PDescricao As String, nota1PPositiva As Boolean, nota2P As String, nota2PDescricao As String, nota2PPositiva As Boolean, nota3P As String, nota3PDescricao As String, nota3PPositiva As Boolean)

            Me.Pk_AdicaoCurriculoAluno = pkAdicaoCurriculoAluno
            Me.Fk_Aluno = fkAluno
            Me.Fk_Turma = fkTurma
            Me.Fk_Matricula = fkMatricula
            Me.Fk_TipoAvaliacao = fkTipoAvaliacao
            Me.Fk_Disciplina = fkDisciplina
            Me.Fk_SituacaoMatricula = fkSituacaoMatricula
            Me.Nota1P = nota1P
            Me.Nota2P = nota2P
            Me.Nota3P = nota3P
            Me.Nota1PDescricao = nota1PDescricao
            Me.Nota2PDescricao = nota2PDescricao
            Me.Nota3PDescricao = nota3PDescricao
            Me.Nota1Positiva = nota1PPositiva
            Me.Nota2Positiva = nota2PPositiva
            Me.Nota3Positiva = nota3PPositiva
        End Sub

#End Region 'Construtor

    End Class

    ''' <summary>
    ''' Mixes explicit backing-field properties with auto-properties. The constructor writes the
    ''' backing fields directly and skips the setters, which has the same effect here because the
    ''' setters only assign.
    ''' </summary>
    Public Class DTODisciplinaAluno

#Region "Atributos"

        Private _Pk_Disciplina As Integer
        Public Property Pk_Disciplina() As Integer
            Get
                Return _Pk_Disciplina
            End Get
            Set(ByVal value As Integer)
                _Pk_Disciplina = value
            End Set
        End Property

        Private _NomeExtenso As String
        Public Property NomeExtenso() As String
            Get
                Return _NomeExtenso
            End Get
            Set(ByVal value As String)
                _NomeExtenso = value
            End Set
        End Property

        Private _Fk_GrupoOpcaoDisciplinar As Integer
        Public Property Fk_GrupoOpcaoDisciplinar() As Integer
            Get
                Return _Fk_GrupoOpcaoDisciplinar
            End Get
            Set(ByVal value As Integer)
                _Fk_GrupoOpcaoDisciplinar = value
            End Set
        End Property

        Private _Pk_OfertaTurno As Integer
        Public Property Pk_OfertaTurno() As Integer
            Get
                Return _Pk_OfertaTurno
            End Get
            Set(ByVal value As Integer)
                _Pk_OfertaTurno = value
            End Set
        End Property

        Private _Pk_LinhaMatricula As Integer
        Public Property Pk_LinhaMatricula() As Integer
            Get
                Return _Pk_LinhaMatricula
            End Get
            Set(ByVal value As Integer)
                _Pk_LinhaMatricula = value
            End Set
        End Property

        ''' <summary>
        ''' NomeDisciplina, NomeExtenso and NomeReduzido are three independent values set by the
        ''' constructor; none is derived from another.
        ''' </summary>
        Public Property NomeDisciplina As String

        Public Property Turno As Integer
        Public Property IdTipoDisciplina As Integer
        Public Property NomeReduzido As String

        Public Property Grau As String

#End Region 'Atributos
#Region "Construtor"

        ''' <summary>
        ''' varGrau is optional and defaults to an empty string, so a caller that omits it gets Grau
        ''' as "" rather than Nothing.
        ''' </summary>
        Public Sub New(ByVal pkDisciplina As Integer, ByVal nomeExtenso As String,
                                 ByVal fkGrupoOpcaoDisciplinar As Integer,
                                 ByVal pkOfertaTurno As Integer,
                                 ByVal pkLinhaMatricula As Integer,
                                 ByVal nomeDisciplina As String,
                                 ByVal turno As Integer,
                                 ByVal idTipoDisciplina As Integer,
                                 ByVal nomeReduzido As String, Optional ByVal varGrau As String = "")

            Me._Pk_Disciplina = pkDisciplina
            Me._NomeExtenso = nomeExtenso
            Me._Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            Me._Pk_OfertaTurno = pkOfertaTurno
            Me._Pk_LinhaMatricula = pkLinhaMatricula
            Me.NomeDisciplina = nomeDisciplina
            Me.Turno = turno
            Me.IdTipoDisciplina = idTipoDisciplina
            Me.NomeReduzido = nomeReduzido
            Me.Grau = varGrau

        End Sub

#End Region 'Construtor

    End Class

    ''' <summary>
    ''' Pairs a discipline key with a display text and an Ordem integer. Nothing in this class sorts
    ''' by Ordem, so any ordering is applied by whoever consumes the list.
    ''' </summary>
    Public Class DTODisciplinaAnalise
#Region "Atributos"
        Private _Pk_Disciplina As Integer
        Public Property Pk_Disciplina() As Integer
            Get
                Return Me._Pk_Disciplina
            End Get
            Set(ByVal value As Integer)
                Me._Pk_Disciplina = value
            End Set
        End Property

        Private _Ordem As Integer

        Private _Disciplina As String
        Public Property Disciplina() As String
            Get
                Return Me._Disciplina
            End Get
            Set(ByVal value As String)
                Me._Disciplina = value
            End Set
        End Property

        Public Property Ordem() As Integer
            Get
                Return Me._Ordem
            End Get
            Set(ByVal value As Integer)
                Me._Ordem = value
            End Set
        End Property


#End Region

#Region "Construtor"
        ''' <summary>
        ''' The parameter names equal the property names, and VB is case-insensitive, so inside this
        ''' constructor a bare Pk_Disciplina means the parameter. That is why the values are written
        ''' through the Me._ backing fields instead of assigning a name to itself.
        ''' </summary>
        Public Sub New(Pk_Disciplina As Integer, Ordem As Integer, Disciplina As String)

            Me._Pk_Disciplina = Pk_Disciplina
            Me._Ordem = Ordem
            Me._Disciplina = Disciplina
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Holds an integer id plus a name and a group label as strings, all set by the single
    ''' constructor.
    ''' </summary>
    Public Class DTODisciplinaApoio

        Private _ID_Disciplina As Integer
        Public Property ID_Disciplina() As Integer
            Get
                Return _ID_Disciplina
            End Get
            Set(ByVal value As Integer)
                _ID_Disciplina = value
            End Set
        End Property


        Private _Disciplina As String
        Public Property Disciplina() As String
            Get
                Return _Disciplina
            End Get
            Set(ByVal value As String)
                _Disciplina = value
            End Set
        End Property


        Private _Grupo As String
        Public Property Grupo() As String
            Get
                Return _Grupo
            End Get
            Set(ByVal value As String)
                _Grupo = value
            End Set
        End Property

        ''' <summary>
        ''' The Disciplina and Grupo parameters share names with the properties, so the Me._ fields
        ''' are the targets; an unqualified Disciplina here would refer to the parameter.
        ''' </summary>
        Public Sub New(ByVal IDDisciplina As Integer, ByVal Disciplina As String, ByVal Grupo As String)

            Me._ID_Disciplina = IDDisciplina
            Me._Disciplina = Disciplina
            Me._Grupo = Grupo

        End Sub

    End Class

    ''' <summary>
    ''' Each instance gets a generated ID instead of one built from its foreign keys, so two objects
    ''' created from identical keys still have different IDs.
    ''' </summary>
    Public Class DTODisciplinaConjunta

#Region "Propriedades"

        Public Property ID As String
        Public Property FK_Ano As Integer
        Public Property FK_Turma As Integer
        Public Property Turma As String
        Public Property FK_Disciplina As Integer
        Public Property FK_OfertaTurno As Integer
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property Disciplina As String
        Public Property Grupo As String

#End Region

#Region "Métodos"

        ''' <summary>
        ''' Builds "Turma Disciplina (Grupo)": Turma "7A", Disciplina "Mat" and Grupo "G1" give "7A
        ''' Mat (G1)". The &amp; operator treats a Nothing string as empty, so a missing Grupo gives
        ''' "7A Mat ()" rather than an error.
        ''' </summary>
        Public Function Descricao() As String
            Return Turma & " " & Disciplina & " (" & Grupo & ")"
        End Function

#End Region

#Region "Construtores"

        Public Sub New(ByVal fkAno As Integer, ByVal fkTurma As Integer, ByVal turma As String, ByVal fkDisciplina As Integer, ByVal fkOfertaTurno As Integer, ByVal fkGrupoOpcaoDisciplinar As Integer, ByVal disciplina As String, ByVal grupo As String)
            ' A new GUID string is generated on every construction, so ID is unique per object but
            ' not stable across reloads. Matching two instances by content has to compare the
            ' foreign keys instead.
            ID = Guid.NewGuid().ToString()
            FK_Ano = fkAno
            FK_Turma = fkTurma
            ' Me. is needed where the parameter name matches the property name ignoring case
            ' (turma, disciplina, grupo), because the bare name would bind to the parameter.
            Me.Turma = turma
            FK_Disciplina = fkDisciplina
            Me.Disciplina = disciplina
            FK_OfertaTurno = fkOfertaTurno
            FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            Me.Grupo = grupo
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' The only class in the file with a parameterless constructor. Instances start with zeros and
    ''' an empty name and are filled through the setters afterwards.
    ''' </summary>
    Public Class DTODisciplinaDosAnosDoAluno

#Region "Atributos"

        Private _Pk_Matricula As Integer
        Public Property Pk_Matricula() As Integer
            Get
                Return Me._Pk_Matricula
            End Get
            Set(ByVal value As Integer)
                Me._Pk_Matricula = value
            End Set
        End Property


        Private _Pk_Disciplina As Integer
        Public Property Pk_Disciplina() As Integer
            Get
                Return Me._Pk_Disciplina
            End Get
            Set(ByVal value As Integer)
                Me._Pk_Disciplina = value
            End Set
        End Property


        Private _Fk_Ano As Integer
        Public Property Fk_Ano() As Integer
            Get
                Return Me._Fk_Ano
            End Get
            Set(ByVal value As Integer)
                Me._Fk_Ano = value
            End Set
        End Property


        Private _Fk_SituacaoMatricula As Integer
        Public Property Fk_SituacaoMatricula() As Integer
            Get
                Return Me._Fk_SituacaoMatricula
            End Get
            Set(ByVal value As Integer)
                Me._Fk_SituacaoMatricula = value
            End Set
        End Property

        Private _NomeExtenso As String
        Public Property NomeExtenso() As String
            Get
                Return Me._NomeExtenso
            End Get
            Set(ByVal value As String)
                Me._NomeExtenso = value
            End Set
        End Property


        Private _AnoLectivo As Integer
        Public Property AnoLectivo() As Integer
            Get
                Return Me._AnoLectivo
            End Get
            Set(ByVal value As Integer)
                Me._AnoLectivo = value
            End Set
        End Property
#End Region 'Atributos

#Region "Construtor"

        Public Sub New()

            ' The zero assignments repeat the Integer defaults. The step that changes anything is
            ' setting _NomeExtenso to "", so NomeExtenso reads as an empty string rather than
            ' Nothing until it is set.
            Me._Pk_Matricula = 0
            Me._Pk_Disciplina = 0
            Me._Fk_Ano = 0
            Me._Fk_SituacaoMatricula = 0
            Me._NomeExtenso = ""
            Me._AnoLectivo = 0

        End Sub

#End Region 'Construtor

    End Class

    ''' <summary>
    ''' Links a discipline row to a ComponenteCEF value, together with its year, group and matrix
    ''' keys. CargaHoraria is a Double, so fractional values are kept.
    ''' </summary>
    Public Class DTODisciplinaECategoriaCEF

#Region "Atributos"

        Public Property Componente As TalroZo.EnsinoBasico.ComponenteCEF
        Public Property PK_Disciplina As Integer
        Public Property Disciplina As String
        Public Property FK_Ano As Integer
        Public Property DisciplinaExtenso As String
        Public Property CargaHoraria As Double

        Public Property FK_GrupoOpcaoDisciplinar As Integer

        Public Property PK_MatrizCurricular As Integer

#End Region 'Atributos

#Region "Construtor"

        ''' <summary>
        ''' The parameters carry a leading underscore, so they never collide with the property names
        ''' and the properties can be assigned with or without Me.; pkMatriz is the exception and
        ''' fills PK_MatrizCurricular.
        ''' </summary>
        Public Sub New(_componente As EnsinoBasico.ComponenteCEF, _pkDisciplina As Integer, _disciplina As String, _fkAno As Integer, _disciplinaExtenso As String, _carga As Double, _fkGrupoOpcaoDisciplinar As Integer, pkMatriz As Integer)

            Me.Componente = _componente
            Me.PK_Disciplina = _pkDisciplina
            Me.Disciplina = _disciplina
            FK_Ano = _fkAno
            DisciplinaExtenso = _disciplinaExtenso
            CargaHoraria = _carga
            FK_GrupoOpcaoDisciplinar = _fkGrupoOpcaoDisciplinar
            PK_MatrizCurricular = pkMatriz

        End Sub

#End Region 'Construtor

    End Class

    ''' <summary>
    ''' A flat row that ties a PK_OfertaTurno key to its Turno number and to the Turma, discipline
    ''' and Fk_OfertaCurricular keys.
    ''' </summary>
    Public Class DTODisciplinaETurno

#Region "Propriedades"

        Public Property PK_OfertaTurno As Integer
        Public Property Disciplina As String
        Public Property Turno As Integer
        Public Property FK_Turma As Integer
        Public Property FK_Disciplina As Integer
        Public Property Fk_OfertaCurricular As Integer

#End Region

#Region "Construtores"

        ''' <summary>
        ''' Only disciplina and turno take Me., since their names match properties ignoring case.
        ''' The other parameters, such as fkTurma against FK_Turma, differ, so the bare property
        ''' names bind correctly.
        ''' </summary>
        Public Sub New(ByVal pkOfertaTurno As Integer, ByVal disciplina As String, ByVal turno As Integer, ByVal fkTurma As Integer, ByVal fkDisciplina As Integer, ByVal fkOfertaCurricular As Integer)
            PK_OfertaTurno = pkOfertaTurno
            Me.Disciplina = disciplina
            Me.Turno = turno
            FK_Turma = fkTurma
            FK_Disciplina = fkDisciplina
            Fk_OfertaCurricular = fkOfertaCurricular
        End Sub

#End Region

    End Class

End Namespace
