' Data-transfer objects that carry discipline, class, workload, absence and recovery-exam data
' between the data layer and its callers, each built in one call from a full-argument constructor.
' Most members only store and return a value; a few derive one. DTODisciplinaProfij appends its
' info text to the full name, DTODisciplinasTurmaProfij builds and caches a default abbreviation
' on read, and DTODisciplinasConjuntasProfij creates its list of class and offer-turn pairs on
' first Add. DTOGrupoAulasConjuntasProfij joins group names into one display string, and
' DTOEstatutoAlunoProvaRecuperacaoModulo copies itself into a data-layer entity through ToDal. The
' classes share no state with each other, but lists and dictionaries passed in are stored by
' reference, so the caller and the object see the same collection.
Namespace DALDTOs
    ''' <summary>
    ''' Holds one discipline as offered in a given turn, with its names, option group, curricular
    ''' offer and module flag; every value is set once in the constructor, though all properties
    ''' stay writable afterwards.
    ''' </summary>
    Public Class DTODisciplinaProfij
        Public Property Pk_Disciplina As Integer
        Public Property NomeExtenso As String
        Public Property NomeReduzido As String
        Public Property Sigla As String
        Public Property Fk_GrupoOpcaoDisciplinar As Integer
        ''' <summary>
        ''' Filled from the constructor's fkOfertaCurricular argument, so this key holds the offer
        ''' id passed in, not a separate primary key.
        ''' </summary>
        Public Property Pk_OfertaCurricular As Integer
        Public Property FK_OfertaTurno As Integer
        Public Property Turno As Integer
        Public Property Info As String
        Public Property IsModulo As Boolean

        ''' <summary>
        ''' Copies each argument into its property; infoDisciplina is used twice, once appended to
        ''' the full name and once kept on its own in Info.
        ''' </summary>
        Public Sub New(pkDisciplina As Integer, _nomeExtenso As String, _nomeReduzido As String, _sigla As String, fkGrupoOpcaoDisciplinar As Integer, fkOfertaCurricular As Integer, fkOfertaTurno As Integer, turno As Integer, infoDisciplina As String, _isModulo As Boolean)
            Pk_Disciplina = pkDisciplina
            ' Joins the info text straight onto the name with no separator, so any spacing must
            ' already be in the info. For example "Matemática" and " (M1)" give "Matemática (M1)".
            ' A Nothing info is treated as an empty string by &, which leaves the name unchanged.
            NomeExtenso = _nomeExtenso & infoDisciplina
            NomeReduzido = _nomeReduzido
            Sigla = _sigla
            Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            Pk_OfertaCurricular = fkOfertaCurricular
            FK_OfertaTurno = fkOfertaTurno
            ' Me. is required because Visual Basic ignores case, so the parameter turno hides the
            ' property Turno; without the qualifier the line would assign the parameter to itself
            ' and the property would stay 0.
            Me.Turno = turno
            Info = infoDisciplina
            IsModulo = _isModulo
        End Sub
    End Class

    ''' <summary>
    ''' Describes one discipline taught as a joint lesson, with its class, group and curricular
    ''' keys, a free display text, and a list of (class id, offer-turn id) pairs for the other
    ''' classes that share it.
    ''' </summary>
    Public Class DTODisciplinasConjuntasProfij


        ''' <summary>
        ''' Backing fields for the properties below; any field the constructor does not fill starts
        ''' at 0, False or Nothing.
        ''' </summary>
        Dim _PK_Disciplina As Integer
        Dim _Disciplina As String
        Dim _Grupo As Integer
        Dim _Turno As Integer
        Dim _ID_Turma As Integer
        Dim _Turma As String
        Dim _AulaConjunta As Boolean
        Dim _FK_GrupoOpcaoDisciplinar As Integer
        ''' <summary>
        ''' The constructor never sets this field, so it stays 0 until FK_OfertaCurricular is
        ''' assigned.
        ''' </summary>
        Dim _FK_OfertaCurricular As Integer
        Dim _Fk_MatrizCurricular As Integer
        ''' <summary>
        ''' Like _FK_OfertaCurricular, this is left at 0 by the constructor and set only through
        ''' FK_OfertaModular.
        ''' </summary>
        Dim _Fk_OfertaModular As Integer
        Dim _Fk_MatrizModular As Integer


        Dim _E_Modulo As Boolean
        Property E_Modulo As Boolean
            Get
                Return _E_Modulo
            End Get
            Set(ByVal value As Boolean)
                _E_Modulo = value
            End Set
        End Property


        Property PK_Disciplina As Integer
            Get
                Return _PK_Disciplina
            End Get
            Set(ByVal value As Integer)
                _PK_Disciplina = value
            End Set
        End Property
        Property Disciplina As String
            Get
                Return _Disciplina
            End Get
            Set(ByVal value As String)
                _Disciplina = value
            End Set
        End Property
        Property Grupo As Integer
            Get
                Return _Grupo
            End Get
            Set(ByVal value As Integer)
                _Grupo = value
            End Set
        End Property
        Property Turno As Integer
            Get
                Return _Turno
            End Get
            Set(ByVal value As Integer)
                _Turno = value
            End Set
        End Property

        Property ID_Turma As Integer
            Get
                Return _ID_Turma
            End Get
            Set(ByVal value As Integer)
                _ID_Turma = value
            End Set
        End Property
        Property Turma As String
            Get
                Return _Turma
            End Get
            Set(ByVal value As String)
                _Turma = value
            End Set
        End Property
        Property AulaConjunta As Boolean
            Get
                Return _AulaConjunta
            End Get
            Set(ByVal value As Boolean)
                _AulaConjunta = value
            End Set
        End Property
        Property FK_GrupoOpcaoDisciplinar As Integer
            Get
                Return _FK_GrupoOpcaoDisciplinar
            End Get
            Set(ByVal value As Integer)
                _FK_GrupoOpcaoDisciplinar = value
            End Set
        End Property
        Property FK_OfertaCurricular As Integer
            Get
                Return _FK_OfertaCurricular
            End Get
            Set(ByVal value As Integer)
                _FK_OfertaCurricular = value
            End Set
        End Property

        Property Fk_MatrizCurricular As Integer
            Get
                Return _Fk_MatrizCurricular
            End Get
            Set(ByVal value As Integer)
                _Fk_MatrizCurricular = value
            End Set
        End Property
        ''' <summary>
        ''' The property name differs from its backing field only in letter case, which Visual Basic
        ''' treats as distinct identifiers here only because of the leading underscore on the field.
        ''' </summary>
        Property FK_OfertaModular As Integer
            Get
                Return _Fk_OfertaModular
            End Get
            Set(ByVal value As Integer)
                _Fk_OfertaModular = value
            End Set
        End Property

        Property Fk_MatrizModular As Integer
            Get
                Return _Fk_MatrizModular
            End Get
            Set(ByVal value As Integer)
                _Fk_MatrizModular = value
            End Set
        End Property

        ''' <summary>
        ''' Fills every field except the curricular and modular offer keys, the display text and the
        ''' pair list. Those keep their defaults (0 or Nothing) until a caller sets them.
        ''' </summary>
        Public Sub New(PKDisciplina As Integer, Disciplina As String, Grupo As Integer, Turno As Integer, IDTurma As Integer, Turma As String, AulaConjunta As Boolean, fkGrupoOpcaoDisciplinar As Integer, fkMatrizCurricular As Integer, fk_MatrizModular As Integer, eModulo As Boolean)
            _Fk_MatrizCurricular = fkMatrizCurricular
            _PK_Disciplina = PKDisciplina
            _Disciplina = Disciplina
            _Grupo = Grupo
            _Turno = Turno
            _ID_Turma = IDTurma
            _Turma = Turma
            _AulaConjunta = AulaConjunta
            _FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            _Fk_MatrizModular = fk_MatrizModular
            ' Goes through the property setter rather than the field; the setter only assigns, so
            ' the result is the same as writing _E_Modulo directly.
            Me.E_Modulo = eModulo
        End Sub
        ''' <summary>
        ''' Display text, Nothing until assigned. TextoAparecer, DaTexto and AtribuiTexto all read
        ''' or write this one field, so a change through any of them is seen by the others.
        ''' </summary>
        Dim _TextoAparecer As String
        Public Property TextoAparecer As String
            Get
                Return _TextoAparecer
            End Get
            Set(ByVal value As String)
                _TextoAparecer = value
            End Set
        End Property
        ''' <summary>
        ''' Read-only view of the same text as TextoAparecer, for callers that should not be able to
        ''' change it.
        ''' </summary>
        ReadOnly Property DaTexto As String
            Get
                Return _TextoAparecer
            End Get
        End Property
        ''' <summary>
        ''' Same effect as setting TextoAparecer; it has no validation and accepts Nothing.
        ''' </summary>
        Public Sub AtribuiTexto(Texto As String)
            _TextoAparecer = Texto
        End Sub

        ''' <summary>
        ''' Each tuple is built by Add as (IDTurma, IDOfertaTurno), so Item1 is the class id and
        ''' Item2 the offer-turn id.
        ''' </summary>
        Dim _IDsTurmasEIDsOfertaTurno As List(Of Tuple(Of Integer, Integer))
        Public Property IDsTurmasEIDsOfertaTurno As List(Of Tuple(Of Integer, Integer))
            Get
                ' While the field is Nothing, each read returns a new empty list that is not
                ' stored. Items added to that returned list are therefore lost, so callers must
                ' use Add to populate it. Once the field holds a list, the getter returns that
                ' same list, and changes made to it persist.
                If _IDsTurmasEIDsOfertaTurno Is Nothing Then
                    Return New List(Of Tuple(Of Integer, Integer))
                Else
                    Return _IDsTurmasEIDsOfertaTurno
                End If
            End Get
            Set(value As List(Of Tuple(Of Integer, Integer)))
                _IDsTurmasEIDsOfertaTurno = value
            End Set
        End Property

        ''' <summary>
        ''' Creates the list on the first call and then appends. Duplicates are not checked: calling
        ''' Add(12, 40) twice stores two identical tuples.
        ''' </summary>
        Public Sub Add(IDTurma As Integer, IDOfertaTurno As Integer)
            If _IDsTurmasEIDsOfertaTurno Is Nothing Then _IDsTurmasEIDsOfertaTurno = New List(Of Tuple(Of Integer, Integer))
            _IDsTurmasEIDsOfertaTurno.Add(Tuple.Create(Of Integer, Integer)(IDTurma, IDOfertaTurno))
        End Sub
        ''' <summary>
        ''' Replaces the whole list with the caller's own list instead of copying it, so later
        ''' changes the caller makes to that list show up here. Passing Nothing puts the property
        ''' back into its empty-on-read state.
        ''' </summary>
        Public Sub Add(d As List(Of Tuple(Of Integer, Integer)))
            _IDsTurmasEIDsOfertaTurno = d
        End Sub

    End Class

    ''' <summary>
    ''' Describes one discipline as taught to one class, with its curricular keys, teacher,
    ''' ordering, weekly hours, support-lesson flag, category and module flag. Only Abreviatura
    ''' computes anything; the other members store and return a value.
    ''' </summary>
    Public Class DTODisciplinasTurmaProfij
        Dim _PK_UnidadeCurricular As Integer
        Dim _FK_OfertaCurricular As Integer
        Dim _FK_MatrizCurricular As Integer
        Dim _FK_GrupoOpcaoDisciplinar As Integer
        Dim _FK_DistribuicaoCurricular As Integer
        Dim _Disciplina As String
        Dim _Abreviatura As String
        Dim _Ordem As Integer
        Dim _Professor As String
        Dim _Turno As Integer
        Dim _TurnoInicial As Integer
        ''' <summary>
        ''' Stored as Double so fractional weekly loads such as 1.5 are kept.
        ''' </summary>
        Dim _CargaHorariaSemanal As Double
        Dim _Aulas_Apoio As Boolean
        Dim _Categoria As String
        Dim _Modulo As Boolean
        Property PK_UnidadeCurricular As Integer
            Get
                Return _PK_UnidadeCurricular
            End Get
            Set(ByVal value As Integer)
                _PK_UnidadeCurricular = value
            End Set
        End Property
        Property FK_OfertaCurricular As Integer
            Get
                Return _FK_OfertaCurricular
            End Get
            Set(ByVal value As Integer)
                _FK_OfertaCurricular = value
            End Set
        End Property


        Property FK_MatrizCurricular As Integer
            Get
                Return _FK_MatrizCurricular
            End Get
            Set(ByVal value As Integer)
                _FK_MatrizCurricular = value
            End Set
        End Property
        Property FK_DistribuicaoCurricular As Integer
            Get
                Return _FK_DistribuicaoCurricular
            End Get
            Set(ByVal value As Integer)
                _FK_DistribuicaoCurricular = value
            End Set
        End Property
        Property FK_GrupoOpcaoDisciplinar As Integer
            Get
                Return _FK_GrupoOpcaoDisciplinar
            End Get
            Set(ByVal value As Integer)
                _FK_GrupoOpcaoDisciplinar = value
            End Set
        End Property
        Property Disciplina As String
            Get
                Return _Disciplina
            End Get
            Set(ByVal value As String)
                _Disciplina = value
            End Set
        End Property
        ''' <summary>
        ''' The getter normalises and writes the result back into the field, so the first read fixes
        ''' the abbreviation. Changing Disciplina after that does not alter it.
        ''' </summary>
        Property Abreviatura As String
            Get
                ' Visual Basic compares Nothing as equal to "", so both an empty and a missing
                ' abbreviation fall back to the first three characters of the name. Left returns
                ' the whole name when it is shorter than three characters and "" when the name is
                ' Nothing.
                If _Abreviatura = "" Then _Abreviatura = Left(_Disciplina, 3)
                ' Appends a dot only when one is missing. Name "Português" with no abbreviation
                ' gives "Por" and then "Por."; an abbreviation of "Mat." is left as it is; an
                ' empty name and abbreviation give ".".
                If Not _Abreviatura.EndsWith(".") Then _Abreviatura &= "."
                Return _Abreviatura
            End Get
            Set(ByVal value As String)
                ' Stores the value raw; the trailing dot is added on the next read, so setting
                ' "Fis" reads back as "Fis.".
                _Abreviatura = value
            End Set
        End Property
        Property Ordem As Integer
            Get
                Return _Ordem
            End Get
            Set(ByVal value As Integer)
                _Ordem = value
            End Set
        End Property
        Property Professor As String
            Get
                Return _Professor
            End Get
            Set(ByVal value As String)
                _Professor = value
            End Set
        End Property
        Property Turno As Integer
            Get
                Return _Turno
            End Get
            Set(ByVal value As Integer)
                _Turno = value
            End Set
        End Property
        Property TurnoInicial As Integer
            Get
                Return _TurnoInicial
            End Get
            Set(ByVal value As Integer)
                _TurnoInicial = value
            End Set
        End Property
        Property CargaHorariaSemanal As Double
            Get
                Return _CargaHorariaSemanal
            End Get
            Set(ByVal value As Double)
                _CargaHorariaSemanal = value
            End Set
        End Property
        Property Aulas_Apoio As Boolean
            Get
                Return _Aulas_Apoio
            End Get
            Set(ByVal value As Boolean)
                _Aulas_Apoio = value
            End Set
        End Property
        Property Categoria As String
            Get
                Return _Categoria
            End Get
            Set(ByVal value As String)
                _Categoria = value
            End Set
        End Property
        Public Property Modulo As Boolean
            Get
                Return _Modulo
            End Get
            Set(value As Boolean)
                _Modulo = value
            End Set
        End Property

        ''' <summary>
        ''' Arguments map one to one onto the fields in the order listed. DiscAbrev is stored
        ''' unnormalised, and CartegoriaMatriz goes into Categoria. Several adjacent Integer
        ''' parameters mean a swapped argument still compiles, so call sites must follow this order
        ''' exactly.
        ''' </summary>
        Public Sub New(PKUnidadeCurricular As Integer, FKOfertaCurricular As Integer, FKMatrizCurricular As Integer, FKDistribuicao As Integer, FKGrupoOpcaoDisciplinar As Integer, NomeDisciplina As String, DiscAbrev As String, OrdemDisciplina As Integer, NomeProfessor As String, NumeroTurno As Integer, NumTurnoInicial As Integer, HorasSemanais As Double, AulasApoio As Boolean, CartegoriaMatriz As String, eModulo As Boolean)
            _Categoria = CartegoriaMatriz
            _PK_UnidadeCurricular = PKUnidadeCurricular
            _FK_OfertaCurricular = FKOfertaCurricular
            _FK_MatrizCurricular = FKMatrizCurricular
            _FK_DistribuicaoCurricular = FKDistribuicao
            _FK_GrupoOpcaoDisciplinar = FKGrupoOpcaoDisciplinar
            _Disciplina = NomeDisciplina
            _Abreviatura = DiscAbrev
            _Ordem = OrdemDisciplina
            _Professor = NomeProfessor
            _Turno = NumeroTurno
            _TurnoInicial = NumTurnoInicial
            _CargaHorariaSemanal = HorasSemanais
            _Aulas_Apoio = AulasApoio
            _Modulo = eModulo
        End Sub

    End Class
    ''' <summary>
    ''' Describes one discipline of a course with its total hours and the hours and distribution key
    ''' for each of three fixed years. Nothing here checks that the three yearly loads add up to
    ''' CargaHorariaTotal.
    ''' </summary>
    Public Class DTODisciplinasTurmasCargasHorariasProfij
        Private _fk_Curso As Integer
        Private _fk_Disciplina As Integer
        Private _nomeExtenso As String
        Private _cargaHorariaTotal As Integer
        Private _fk_GrupoOpcaoDisciplinar As Integer
        Private _pk_MatrizCurricular As Integer
        ''' <summary>
        ''' Each yearly load pairs with the distribution key that follows it: CargaHoraria1Ano with
        ''' Pk_DistribuicaoCurricular1Ano, and the same for years 2 and 3.
        ''' </summary>
        Private _cargaHoraria1Ano As Integer
        Private _pk_DistribuicaoCurricular1Ano As Integer
        Private _cargaHoraria2Ano As Integer
        Private _pk_DistribuicaoCurricular2Ano As Integer
        Private _cargaHoraria3Ano As Integer
        Private _pk_DistribuicaoCurricular3Ano As Integer
        Private _ordem As Integer
        ''' <summary>
        ''' Filled from the constructor argument mostraDisciplinaPauta.
        ''' </summary>
        Private _mostraDisciplinaNaPauta As Boolean
        Private _eUmModulo As Boolean

        Property Fk_Curso As Integer
            Get
                Return _fk_Curso
            End Get
            Set(ByVal value As Integer)
                _fk_Curso = value
            End Set
        End Property
        Property Fk_Disciplina As Integer
            Get
                Return _fk_Disciplina
            End Get
            Set(ByVal value As Integer)
                _fk_Disciplina = value
            End Set
        End Property
        Property NomeExtenso As String
            Get
                Return _nomeExtenso
            End Get
            Set(ByVal value As String)
                _nomeExtenso = value
            End Set
        End Property
        Property CargaHorariaTotal As Integer
            Get
                Return _cargaHorariaTotal
            End Get
            Set(ByVal value As Integer)
                _cargaHorariaTotal = value
            End Set
        End Property
        Property Fk_GrupoOpcaoDisciplinar As Integer
            Get
                Return _fk_GrupoOpcaoDisciplinar
            End Get
            Set(ByVal value As Integer)
                _fk_GrupoOpcaoDisciplinar = value
            End Set
        End Property
        Property Pk_MatrizCurricular As Integer
            Get
                Return _pk_MatrizCurricular
            End Get
            Set(ByVal value As Integer)
                _pk_MatrizCurricular = value
            End Set
        End Property
        Property CargaHoraria1Ano As Integer
            Get
                Return _cargaHoraria1Ano
            End Get
            Set(ByVal value As Integer)
                _cargaHoraria1Ano = value
            End Set
        End Property
        Property Pk_DistribuicaoCurricular1Ano As Integer
            Get
                Return _pk_DistribuicaoCurricular1Ano
            End Get
            Set(ByVal value As Integer)
                _pk_DistribuicaoCurricular1Ano = value
            End Set
        End Property
        Property CargaHoraria2Ano As Integer
            Get
                Return _cargaHoraria2Ano
            End Get
            Set(ByVal value As Integer)
                _cargaHoraria2Ano = value
            End Set
        End Property
        Property Pk_DistribuicaoCurricular2Ano As Integer
            Get
                Return _pk_DistribuicaoCurricular2Ano
            End Get
            Set(ByVal value As Integer)
                _pk_DistribuicaoCurricular2Ano = value
            End Set
        End Property
        Property CargaHoraria3Ano As Integer
            Get
                Return _cargaHoraria3Ano
            End Get
            Set(ByVal value As Integer)
                _cargaHoraria3Ano = value
            End Set
        End Property
        Property Pk_DistribuicaoCurricular3Ano As Integer
            Get
                Return _pk_DistribuicaoCurricular3Ano
            End Get
            Set(ByVal value As Integer)
                _pk_DistribuicaoCurricular3Ano = value
            End Set
        End Property
        Property Ordem As Integer
            Get
                Return _ordem
            End Get
            Set(ByVal value As Integer)
                _ordem = value
            End Set
        End Property
        Property MostraDisciplinaNaPauta As Boolean
            Get
                Return _mostraDisciplinaNaPauta
            End Get
            Set(ByVal value As Boolean)
                _mostraDisciplinaNaPauta = value
            End Set
        End Property

        Property EUmModulo As Boolean
            Get
                Return _eUmModulo
            End Get
            Set(ByVal value As Boolean)
                _eUmModulo = value
            End Set
        End Property
        ''' <summary>
        ''' Fifteen positional arguments, twelve of them Integer, copied straight into the fields in
        ''' the same order. Swapping two integer arguments compiles without warning and silently
        ''' mixes yearly loads with distribution keys.
        ''' </summary>
        Public Sub New(fkCurso As Integer,
                       fkDisciplina As Integer,
                       nomeExtenso As String,
                       cargaHorariaTotal As Integer,
                       fkGrupoOpcaoDisciplinar As Integer,
                       pkMatrizCurricular As Integer,
                       cargaHoraria1Ano As Integer,
                       pkDistribuicaoCurricular1Ano As Integer,
                       cargaHoraria2Ano As Integer,
                       pkDistribuicaoCurricular2Ano As Integer,
                       cargaHoraria3Ano As Integer,
                       pkDistribuicaoCurricular3Ano As Integer,
                       ordem As Integer,
                       mostraDisciplinaPauta As Boolean,
                       eModulo As Boolean)
            _fk_Curso = fkCurso
            _fk_Disciplina = fkDisciplina
            _nomeExtenso = nomeExtenso
            _cargaHorariaTotal = cargaHorariaTotal
            _fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            _pk_MatrizCurricular = pkMatrizCurricular
            _cargaHoraria1Ano = cargaHoraria1Ano
            _pk_DistribuicaoCurricular1Ano = pkDistribuicaoCurricular1Ano
            _cargaHoraria2Ano = cargaHoraria2Ano
            _pk_DistribuicaoCurricular2Ano = pkDistribuicaoCurricular2Ano
            _cargaHoraria3Ano = cargaHoraria3Ano
            _pk_DistribuicaoCurricular3Ano = pkDistribuicaoCurricular3Ano
            _ordem = ordem
            _mostraDisciplinaNaPauta = mostraDisciplinaPauta
            _eUmModulo = eModulo
        End Sub

    End Class

    ''' <summary>
    ''' Holds one recovery-exam record for an enrolment and curricular matrix, with its date,
    ''' modality, grade text and the justified and unjustified absence counts it covers. ToDal turns
    ''' it into the data-layer entity used to persist it.
    ''' </summary>
    Public Class DTOEstatutoAlunoProvaRecuperacaoModulo
        Private _PK_EstatutoAlunoProvasRecuperacao As Integer
        Private _FK_Matricula As Integer
        Private _FK_MatrizCurricular As Integer
        Private _Data As Date
        Private _Modalidade As String
        Private _Avaliacao As String
        ''' <summary>
        ''' Justified and unjustified counts are kept as two separate integers and are never
        ''' combined or checked against each other here.
        ''' </summary>
        Private _FaltasJustificadasRecupera As Integer
        Private _FaltasInJustificadasRecupera As Integer


        Public Property PK_EstatutoAlunoProvasRecuperacao As Integer
            Get
                Return _PK_EstatutoAlunoProvasRecuperacao
            End Get
            Set(ByVal value As Integer)
                _PK_EstatutoAlunoProvasRecuperacao = value
            End Set
        End Property
        Public Property FK_Matricula As Integer
            Get
                Return _FK_Matricula
            End Get
            Set(ByVal value As Integer)
                _FK_Matricula = value
            End Set
        End Property
        Public Property FK_MatrizCurricular As Integer
            Get
                Return _FK_MatrizCurricular
            End Get
            Set(ByVal value As Integer)
                _FK_MatrizCurricular = value
            End Set
        End Property
        Public Property Data As Date
            Get
                Return _Data
            End Get
            Set(ByVal value As Date)
                _Data = value
            End Set
        End Property
        Public Property Modalidade As String
            Get
                Return _Modalidade
            End Get
            Set(ByVal value As String)
                _Modalidade = value
            End Set
        End Property
        Public Property Avaliacao As String
            Get
                Return _Avaliacao
            End Get
            Set(ByVal value As String)
                _Avaliacao = value
            End Set
        End Property
        Public Property FaltasJustificadasRecupera As Integer
            Get
                Return _FaltasJustificadasRecupera
            End Get
            Set(ByVal value As Integer)
                _FaltasJustificadasRecupera = value
            End Set
        End Property
        Public Property FaltasInJustificadasRecupera As Integer
            Get
                Return _FaltasInJustificadasRecupera
            End Get
            Set(ByVal value As Integer)
                _FaltasInJustificadasRecupera = value
            End Set
        End Property

        ''' <summary>
        ''' Copies all eight arguments into fields with no validation; string arguments may be
        ''' Nothing and are stored as given.
        ''' </summary>
        Public Sub New(pkEstatutoAlunoProvasRecuperacao As Integer,
                       fkMatricula As Integer,
                       fkMatrizCurricular As Integer,
                       data As Date,
                       modalidade As String,
                       avaliacao As String,
                       faltasJustificadasRecupera As Integer,
                       faltasInJustificadasRecupera As Integer)

            _PK_EstatutoAlunoProvasRecuperacao = pkEstatutoAlunoProvasRecuperacao
            _FK_Matricula = fkMatricula
            _FK_MatrizCurricular = fkMatrizCurricular
            _Data = data
            _Modalidade = modalidade
            _Avaliacao = avaliacao
            _FaltasJustificadasRecupera = faltasJustificadasRecupera
            _FaltasInJustificadasRecupera = faltasInJustificadasRecupera

        End Sub

        ''' <summary>
        ''' Builds a new data-layer entity on every call and copies each of the eight fields into
        ''' the member with the matching name. The entity uses Pk_/Fk_ casing where this class uses
        ''' PK_/FK_. Value fields are copied, so later changes to this object do not reach an entity
        ''' that was already returned.
        ''' </summary>
        Public Function ToDal() As InovarDal.DALENSINOBASICO.EstatutoAlunoProvasRecuperacao
            Dim res = New InovarDal.DALENSINOBASICO.EstatutoAlunoProvasRecuperacao()

            res.Pk_EstatutoAlunoProvasRecuperacao = _PK_EstatutoAlunoProvasRecuperacao
            res.Fk_Matricula = _FK_Matricula
            res.Fk_MatrizCurricular = _FK_MatrizCurricular
            res.Data = _Data
            res.Modalidade = _Modalidade
            res.Avaliacao = _Avaliacao
            ' The two absence counts are assigned in the reverse of their declaration order; each
            ' still goes to the member with the same name, which matters to keep when editing
            ' either line.
            res.FaltasInJustificadasRecupera = _FaltasInJustificadasRecupera
            res.FaltasJustificadasRecupera = _FaltasJustificadasRecupera


            Return res
        End Function
    End Class


    ''' <summary>
    ''' Describes one discipline row of a student's absence summary: discipline name, situation
    ''' text, six absence counters (one per type letter), two recovery counters, row keys and the
    ''' module flag.
    ''' </summary>
    Public Class DTOFaltasAlunoDirectorTurmaModulo

        Private _Disciplina As String
        ''' <summary>
        ''' Filled from the constructor argument SituacaoMatricula.
        ''' </summary>
        Private _SitDisciplina As String
        Private _FaltaI As Integer
        Private _FaltaJ As Integer
        Private _FaltaD As Integer
        Private _FaltaM As Integer
        Private _FaltaMi As Integer
        Private _FaltaMx As Integer
        ''' <summary>
        ''' IDDisciplina and IDLinhaMatricula are filled from the constructor's PKDisciplina and
        ''' PKLinhaMatricula arguments.
        ''' </summary>
        Private _IDDisciplina As Integer
        Private _IDLinhaMatricula As Integer
        Private _FK_GrupoOpcaoDisciplinar As Integer
        Private _FK_OfertaTurno As Integer
        Private _Faltas_RecuperaI As Integer
        Private _Faltas_RecuperaJ As Integer
        Private _EModulo As Boolean

        Public Property EModulo As Boolean
            Get
                Return _EModulo
            End Get
            Set(ByVal value As Boolean)
                _EModulo = value
            End Set
        End Property

        Public Property Disciplina As String
            Get
                Return _Disciplina
            End Get
            Set(ByVal value As String)
                _Disciplina = value
            End Set
        End Property
        Public Property SitDisciplina As String
            Get
                Return _SitDisciplina
            End Get
            Set(ByVal value As String)
                _SitDisciplina = value
            End Set
        End Property
        Public Property FaltaI As Integer
            Get
                Return _FaltaI
            End Get
            Set(ByVal value As Integer)
                _FaltaI = value
            End Set
        End Property
        Public Property FaltaJ As Integer
            Get
                Return _FaltaJ
            End Get
            Set(ByVal value As Integer)
                _FaltaJ = value
            End Set
        End Property
        Public Property FaltaD As Integer
            Get
                Return _FaltaD
            End Get
            Set(ByVal value As Integer)
                _FaltaD = value
            End Set
        End Property
        Public Property FaltaM As Integer
            Get
                Return _FaltaM
            End Get
            Set(ByVal value As Integer)
                _FaltaM = value
            End Set
        End Property
        Public Property FaltaMi As Integer
            Get
                Return _FaltaMi
            End Get
            Set(ByVal value As Integer)
                _FaltaMi = value
            End Set
        End Property
        Public Property FaltaMx As Integer
            Get
                Return _FaltaMx
            End Get
            Set(ByVal value As Integer)
                _FaltaMx = value
            End Set
        End Property
        Public Property IDDisciplina As Integer
            Get
                Return _IDDisciplina
            End Get
            Set(ByVal value As Integer)
                _IDDisciplina = value
            End Set
        End Property
        Public Property IDLinhaMatricula As Integer
            Get
                Return _IDLinhaMatricula
            End Get
            Set(ByVal value As Integer)
                _IDLinhaMatricula = value
            End Set
        End Property
        Public Property FK_GrupoOpcaoDisciplinar As Integer
            Get
                Return _FK_GrupoOpcaoDisciplinar
            End Get
            Set(ByVal value As Integer)
                _FK_GrupoOpcaoDisciplinar = value
            End Set
        End Property
        Public Property FK_OfertaTurno As Integer
            Get
                Return _FK_OfertaTurno
            End Get
            Set(ByVal value As Integer)
                _FK_OfertaTurno = value
            End Set
        End Property
        Public Property Faltas_RecuperaI As Integer
            Get
                Return _Faltas_RecuperaI
            End Get
            Set(ByVal value As Integer)
                _Faltas_RecuperaI = value
            End Set
        End Property
        Public Property Faltas_RecuperaJ As Integer
            Get
                Return _Faltas_RecuperaJ
            End Get
            Set(ByVal value As Integer)
                _Faltas_RecuperaJ = value
            End Set
        End Property

        ''' <summary>
        ''' Takes fifteen positional arguments, twelve of them consecutive Integer counters and
        ''' keys, and copies them in order. A swapped pair of counters compiles and silently moves
        ''' absences between types, so call sites must match this order.
        ''' </summary>
        Public Sub New(NomeDisciplina As String,
                       SituacaoMatricula As String,
                       TipoFaltaI As Integer,
                       TipoFaltaJ As Integer,
                       TipoFaltaD As Integer,
                       TipoFaltaM As Integer,
                       TipoFaltaMi As Integer,
                       TipoFaltaMx As Integer,
                       PKDisciplina As Integer,
                       PKLinhaMatricula As Integer,
                       fkGrupoOpcaoDisciplinar As Integer,
                       fkOfertaTurno As Integer,
                       FaltasRecuperaI As Integer,
                       FaltasRecuperaJ As Integer,
                       isModulo As Boolean)
            _Disciplina = NomeDisciplina
            _SitDisciplina = SituacaoMatricula
            _FaltaI = TipoFaltaI
            _FaltaJ = TipoFaltaJ
            _FaltaD = TipoFaltaD
            _FaltaM = TipoFaltaM
            _FaltaMi = TipoFaltaMi
            _FaltaMx = TipoFaltaMx
            _IDDisciplina = PKDisciplina
            _IDLinhaMatricula = PKLinhaMatricula
            _FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            _FK_OfertaTurno = fkOfertaTurno
            _Faltas_RecuperaI = FaltasRecuperaI
            _Faltas_RecuperaJ = FaltasRecuperaJ
            _EModulo = isModulo
        End Sub

    End Class

    ''' <summary>
    ''' Describes one teacher offer for a class and discipline, with school and year keys, a module
    ''' flag and a dictionary of groups whose values GrupoTexto joins into one display string.
    ''' </summary>
    Public Class DTOGrupoAulasConjuntasProfij
        Private _FK_OfertaProfessor As Integer
        Private _PK_Turma As Integer
        Private _Designacao As String
        Private _PK_Disciplina As Integer
        Private _NomeExtenso As String
        Private _Fk_Escola As Integer
        Private _Fk_Ano As Integer
        ''' <summary>
        ''' Holds the dictionary object passed to the constructor or setter, not a copy, so later
        ''' edits by the caller change what GrupoTexto returns.
        ''' </summary>
        Private _Grupos As Dictionary(Of Integer, String)
        ''' <summary>
        ''' A public auto-property whose name starts with an underscore; callers read and write it
        ''' as _ISModulo, and the constructor sets it from isModulo.
        ''' </summary>
        Public Property _ISModulo As Boolean

        Public Property FK_OfertaProfessor As Integer
            Get
                Return _FK_OfertaProfessor
            End Get
            Set(ByVal value As Integer)
                _FK_OfertaProfessor = value
            End Set
        End Property
        Public Property PK_Turma As Integer
            Get
                Return _PK_Turma
            End Get
            Set(ByVal value As Integer)
                _PK_Turma = value
            End Set
        End Property
        Public Property Designacao As String
            Get
                Return _Designacao
            End Get
            Set(ByVal value As String)
                _Designacao = value
            End Set
        End Property
        Public Property PK_Disciplina As Integer
            Get
                Return _PK_Disciplina
            End Get
            Set(ByVal value As Integer)
                _PK_Disciplina = value
            End Set
        End Property
        Public Property NomeExtenso As String
            Get
                Return _NomeExtenso
            End Get
            Set(ByVal value As String)
                _NomeExtenso = value
            End Set
        End Property

        Public Property Fk_Escola As Integer
            Get
                Return _Fk_Escola
            End Get
            Set(ByVal value As Integer)
                _Fk_Escola = value
            End Set
        End Property
        Public Property Fk_Ano As Integer
            Get
                Return _Fk_Ano
            End Get
            Set(ByVal value As Integer)
                _Fk_Ano = value
            End Set
        End Property

        Public Property Grupos As Dictionary(Of Integer, String)
            Get
                Return _Grupos
            End Get
            Set(ByVal value As Dictionary(Of Integer, String))
                _Grupos = value
            End Set
        End Property

        ''' <summary>
        ''' Requires Grupos to be set: with a Nothing dictionary the read of _Grupos.Values throws a
        ''' NullReferenceException.
        ''' </summary>
        ReadOnly Property GrupoTexto As String
            Get
                ' Joins the group names in the dictionary's enumeration order, which is not sorted
                ' by key, and trims only the outer whitespace. For example {1: "A", 2: "B"} gives
                ' "A, B".
                Dim texto = Trim(String.Join(", ", _Grupos.Values.ToArray))
                ' An empty dictionary, or one whose single value is blank, joins to "", and the
                ' text falls back to "0" so the display is never empty.
                If texto = "" Then texto = "0"
                Return texto
            End Get
        End Property


        ''' <summary>
        ''' Stores the grupos dictionary by reference; passing Nothing is accepted here but makes
        ''' GrupoTexto throw on its next read.
        ''' </summary>
        Public Sub New(fkOfertaProfessor As Integer, grupos As Dictionary(Of Integer, String), pkTurma As Integer, designacaoTurma As String, pkDisciplina As Integer, disciplina As String, fkEscola As Integer, fkAno As Integer, isModulo As Boolean)
            _FK_OfertaProfessor = fkOfertaProfessor
            _Grupos = grupos
            _PK_Turma = pkTurma
            _Designacao = designacaoTurma
            _PK_Disciplina = pkDisciplina
            _NomeExtenso = disciplina
            _Fk_Escola = fkEscola
            _Fk_Ano = fkAno
            _ISModulo = isModulo
        End Sub
    End Class

End Namespace
