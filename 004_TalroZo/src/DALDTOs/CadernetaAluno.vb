' Plain data carriers that move caderneta, planning and synthesis data between layers; none holds
' logic beyond storing what its constructor receives. The planning types nest: a
' domain/objective/descriptor row carries a list of per-month entries, while per-period,
' daily-slot and weekly-day rows are flat records keyed by integer ids. The synthesis types hold
' three period texts per student, enrolment and year, keyed by discipline, domain or
' configuration, and inheritance reuses that shape. Every class defines only a parameterized
' constructor, so New without arguments does not compile, and every property keeps a public
' setter, so values can change after construction.
Namespace DALDTOs
    ''' <summary>
    ''' One domain/objective/descriptor combination together with its month-by-month planning
    ''' entries; the ids and their texts are set independently, so nothing checks that a text
    ''' matches its id.
    ''' </summary>
    Public Class DTODominiosObjetivosDescritoresMeses
        Public Property IDDominio As Integer
        Public Property IDObjetivo As Integer
        Public Property IDDescritor As Integer
        Public Property Dominio As String
        Public Property Objetivo As String
        Public Property Descritor As String
        Public Property IDDistribuicaoCurricular As Integer
        ''' <summary>
        ''' Holds the per-month entries (DTOPlanificacaoMesesMetas) for this descriptor; it can be
        ''' Nothing or empty, because the constructor stores whatever it receives.
        ''' </summary>
        Public Property LPlanificaoMesMeta As List(Of DTOPlanificacaoMesesMetas)

        ''' <summary>
        ''' The parameter order is domain id, objective id, descriptor id, then the three texts.
        ''' Several adjacent Integer and String parameters share a type, so a swapped argument
        ''' compiles silently and lands in the wrong property.
        ''' </summary>
        Sub New(ByVal idDominioMeta As Integer, ByVal idObjetivoMeta As Integer, ByVal idDescritorMetas As Integer, ByVal dominioMeta As String, ByVal objetivoMeta As String, ByVal descritorMetas As String, ByVal idDistribuicaoCurricular As Integer, ByVal lPlanificaoMesMeta As List(Of DTOPlanificacaoMesesMetas))
            IDDominio = idDominioMeta
            IDDescritor = idDescritorMetas
            IDObjetivo = idObjetivoMeta
            Dominio = dominioMeta
            Objetivo = objetivoMeta
            Descritor = descritorMetas
            Me.IDDistribuicaoCurricular = idDistribuicaoCurricular
            ' The list is a reference type, so the caller and this object share one list; adding
            ' to or clearing it from either side changes both.
            Me.LPlanificaoMesMeta = lPlanificaoMesMeta
        End Sub
    End Class

    ''' <summary>
    ''' One month entry for a descriptor, flagged by Ativo. IDDescritorMeta links it back to the
    ''' owning descriptor row.
    ''' </summary>
    Public Class DTOPlanificacaoMesesMetas
        Public Property IDDescritoreMesMeta As Integer
        Public Property IDDescritorMeta As Integer
        ''' <summary>
        ''' Mes is an Integer with no range check, so values outside 1 to 12, or zero, pass through
        ''' unchanged.
        ''' </summary>
        Public Property Mes As Integer
        Public Property Ativo As Boolean

        ''' <summary>
        ''' The assignments run in a different order from the parameters; the order has no effect,
        ''' because each parameter maps to exactly one property.
        ''' </summary>
        Sub New(ByVal iDDescritoreMesMeta As Integer, idDescritorMeta As Integer, mes As Integer, ativo As Boolean)
            Me.IDDescritoreMesMeta = iDDescritoreMesMeta
            Me.Ativo = ativo
            Me.Mes = mes
            Me.IDDescritorMeta = idDescritorMeta
        End Sub
    End Class

    ''' <summary>
    ''' Same shape as the month entry, keyed by Periodo instead of Mes. The explicit backing fields
    ''' behave like auto-properties: no validation, and the getter returns the last value set.
    ''' </summary>
    Public Class DTOPlanificacaoPeriodoMetas
        Private _IDDescritorePeriodoMeta As Integer
        Private _Periodo As Integer
        Private _Ativo As Boolean
        Private _IDDescritorMeta As Integer

        Public Property IDDescritorePeriodoMeta As Integer
            Get
                Return _IDDescritorePeriodoMeta
            End Get
            Set(value As Integer)
                _IDDescritorePeriodoMeta = value
            End Set
        End Property

        Public Property IDDescritorMeta As Integer
            Get
                Return _IDDescritorMeta
            End Get
            Set(value As Integer)
                _IDDescritorMeta = value
            End Set
        End Property

        Public Property Periodo As Integer
            Get
                Return _Periodo
            End Get
            Set(value As Integer)
                _Periodo = value
            End Set
        End Property
        Public Property Ativo As Boolean
            Get
                Return _Ativo
            End Get
            Set(value As Boolean)
                _Ativo = value
            End Set
        End Property

        ''' <summary>
        ''' The arguments are the row id, descriptor id, period and flag, in that order; Periodo
        ''' accepts any Integer.
        ''' </summary>
        Sub New(ByVal iDDescritorePeriodoMeta As Integer, ByVal iDDescritorMeta As Integer, ByVal periodo As Integer, ByVal ativo As Boolean)

            _IDDescritorePeriodoMeta = iDDescritorePeriodoMeta
            _Ativo = ativo
            _Periodo = periodo
            _IDDescritorMeta = iDDescritorMeta

        End Sub
    End Class

    ''' <summary>
    ''' A flattened row that ties a descriptor, with its domain, objective, discipline and class
    ''' ids, to one time slot of a daily plan and to a monthly plan, all in one object.
    ''' </summary>
    Public Class DtoTemposPlanificacaoDiariaMetas
        Public Property IDDominio As Integer
        Public Property IDObjetivo As Integer
        Public Property IDDescritor As Integer
        Public Property Dominio As String
        Public Property Objetivo As String
        Public Property Descritor As String
        Public Property IDDistribuicaoCurricular As Integer
        Public Property IDDisciplina As Integer
        Public Property Disciplina As String
        Public Property IDTurma As Integer
        Public Property IdTemposPlanificacaoDiaria As Integer
        Public Property IdPalnificacaoDiaria As Integer 'IdPlanificacaoDiaria
        Public Property Estado As Boolean
        ''' <summary>
        ''' HoraInicio and HoraTermo are plain strings with no parsing or format check, so comparing
        ''' or sorting them as times is left to whoever reads them.
        ''' </summary>
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property IdPlanificacaoMes As Integer
        Public Property SiglaDisciplina As String

        ''' <summary>
        ''' This constructor takes seventeen positional arguments in an order that differs from the
        ''' property order. After the six descriptor fields come the curricular distribution id,
        ''' class id, daily plan id, state, start time, end time, time-slot id, monthly plan id,
        ''' discipline id, discipline name and discipline abbreviation. Most neighbours share a
        ''' type, so a misplaced argument compiles silently.
        ''' </summary>
        Sub New(ByVal idDominioMeta As Integer, ByVal idObjetivoMeta As Integer, ByVal idDescritorMetas As Integer, _
                ByVal dominioMeta As String, ByVal objetivoMeta As String, ByVal descritorMetas As String, _
                ByVal idDistribuicaoCurricular As Integer, ByVal idTurmas As Integer, ByVal idPlanificacaoDiaria2 As Integer, _
                ByVal estado As Boolean, ByVal horaInicio As String, ByVal horaTermo As String, ByVal idTempoPlanificacaoDiaria As Integer, _
                ByVal idPlanificacaoMes As Integer, ByVal idDisciplina As Integer, ByVal disciplina As String, ByVal siglaDiscipla As String)

            IDDominio = idDominioMeta
            IDDescritor = idDescritorMetas
            IDObjetivo = idObjetivoMeta
            Dominio = dominioMeta
            Objetivo = objetivoMeta
            Descritor = descritorMetas
            Me.IDDistribuicaoCurricular = idDistribuicaoCurricular
            ' The idTurmas parameter becomes the singular IDTurma.
            IDTurma = idTurmas
            IdTemposPlanificacaoDiaria = idTempoPlanificacaoDiaria
            ' The idPlanificacaoDiaria2 argument goes into IdPalnificacaoDiaria, and
            ' idTempoPlanificacaoDiaria into IdTemposPlanificacaoDiaria; the names differ between
            ' parameter and property.
            IdPalnificacaoDiaria = idPlanificacaoDiaria2
            Me.Estado = estado
            Me.HoraInicio = horaInicio
            Me.HoraTermo = horaTermo
            Me.IdPlanificacaoMes = idPlanificacaoMes
            Me.IDDisciplina = idDisciplina
            Me.Disciplina = disciplina
            SiglaDisciplina = siglaDiscipla
        End Sub

    End Class

    ''' <summary>
    ''' One day entry of a weekly plan, linked to a monthly plan through IdPlanificacaoMensal and
    ''' switched on or off by Estado.
    ''' </summary>
    Public Class DtoDiasPlanificacaoSemanal
        Private _idDiasPlanificacaoSemanal As Integer
        Private _idPalnificacaoMensal As Integer
        ''' <summary>
        ''' The day and month are kept as strings, unlike the Integer Mes in
        ''' DTOPlanificacaoMesesMetas, so moving values between the two types needs an explicit
        ''' conversion.
        ''' </summary>
        Private _diaMes As String
        Private _mes As String
        Private _estado As Boolean

        Public Property Mes As String
            Get
                Return _mes
            End Get
            Set(value As String)
                _mes = value
            End Set
        End Property

        Public Property IdDiasPlanificacaoSemanal As Integer
            Get
                Return _idDiasPlanificacaoSemanal
            End Get
            Set(value As Integer)
                _idDiasPlanificacaoSemanal = value
            End Set
        End Property

        Public Property IdPlanificacaoMensal As Integer
            Get
                Return _idPalnificacaoMensal
            End Get
            Set(value As Integer)
                _idPalnificacaoMensal = value
            End Set
        End Property

        Public Property Estado As Boolean
            Get
                Return _estado
            End Get
            Set(value As Boolean)
                _estado = value
            End Set
        End Property

        Public Property DiaMes As String
            Get
                Return _diaMes
            End Get
            Set(value As String)
                _diaMes = value
            End Set
        End Property

        ''' <summary>
        ''' Estado comes before DiaMes and Mes in the argument list, although it is declared after
        ''' them.
        ''' </summary>
        Public Sub New(ByVal idDiasPlanificacaoSemanal As Integer, ByVal idPlanificacaoMensal As Integer, ByVal estado As Boolean, ByVal diaMes As String, mes As String)

            _idDiasPlanificacaoSemanal = idDiasPlanificacaoSemanal
            _diaMes = diaMes
            _idPalnificacaoMensal = idPlanificacaoMensal
            _estado = estado
            _mes = mes
        End Sub
    End Class

    ''' <summary>
    ''' A single global synthesis text for one domain, student, enrolment and school year, unlike
    ''' the per-period types below that carry three texts.
    ''' </summary>
    Public Class DtoSinteseDominioCaderneta
        Private _idSinteseGlobal As Integer
        Private _idAluno As Integer
        Private _idDominio As Integer
        Private _idMatricula As Integer
        Private _anoLectivo As Integer
        Private _descricaoSinteseGlobal As String

        Public Property AnoLectivo() As Integer
            Get
                Return _anoLectivo
            End Get
            Set(ByVal value As Integer)
                _anoLectivo = value
            End Set
        End Property


        Public Property IdMatricula() As Integer
            Get
                Return _idMatricula
            End Get
            Set(ByVal value As Integer)
                _idMatricula = value
            End Set
        End Property

        Public Property IdDominio() As Integer
            Get
                Return _idDominio
            End Get
            Set(ByVal value As Integer)
                _idDominio = value
            End Set
        End Property


        Public Property IdAluno() As Integer
            Get
                Return _idAluno
            End Get
            Set(ByVal value As Integer)
                _idAluno = value
            End Set
        End Property

        Public Property IdSinteseGlobal() As Integer
            Get
                Return _idSinteseGlobal
            End Get
            Set(ByVal value As Integer)
                _idSinteseGlobal = value
            End Set
        End Property


        Public Property DescricaoSinteseGlobal() As String
            Get
                Return _descricaoSinteseGlobal
            End Get
            Set(ByVal value As String)
                _descricaoSinteseGlobal = value
            End Set
        End Property

        ''' <summary>
        ''' The first argument, named idSinteseDominio, is stored in _idSinteseGlobal and read back
        ''' through IdSinteseGlobal.
        ''' </summary>
        Public Sub New(ByVal idSinteseDominio As Integer, ByVal idAluno As Integer, ByVal idDominio As Integer, ByVal idMatricula As Integer, ByVal anoLectivo As Integer, ByVal sinteseGlobal As String)

            _idSinteseGlobal = idSinteseDominio
            _idAluno = idAluno
            _idDominio = idDominio
            _idMatricula = idMatricula
            _anoLectivo = anoLectivo
            _descricaoSinteseGlobal = sinteseGlobal

        End Sub
    End Class

    ''' <summary>
    ''' Adds no members: the object is identical in data to its base and differs only by type. Code
    ''' can therefore tell final from intercalar records with TypeOf, and a final record is accepted
    ''' anywhere the intercalar type is expected.
    ''' </summary>
    Public Class DtoSinteseFinalDisciplinaCaderneta
        Inherits DtoSinteseIntecalarDisciplinaCaderneta
        Public Sub New(ByVal idSinteseDiciplinas As Integer, ByVal idAluno As Integer, ByVal idDisciplina As Integer, ByVal idMatricula As Integer, ByVal anoLectivo As Integer, ByVal Sintese1Periodo As String, ByVal Sintese2Periodo As String, ByVal Sintese3Periodo As String)
            ' The base type has no parameterless constructor, so this explicit MyBase.New call is
            ' required, and every argument is forwarded unchanged.
            MyBase.New(idSinteseDiciplinas, idAluno, idDisciplina, idMatricula, anoLectivo, Sintese1Periodo, Sintese2Periodo, Sintese3Periodo)
        End Sub
    End Class
    ''' <summary>
    ''' Three period synthesis texts for one discipline, student, enrolment and year. It is the base
    ''' of both DtoSinteseFinalDisciplinaCaderneta and DtoSintesesDisciplinaIntercalarFinal.
    ''' </summary>
    Public Class DtoSinteseIntecalarDisciplinaCaderneta
        Private _idSinteseDisciplinas As Integer
        Private _idAluno As Integer
        Private _idDisciplina As Integer
        Private _idMatricula As Integer
        Private _anoLectivo As Integer
        Private _descricaoSintese1Periodo As String
        Private _descricaoSintese2Periodo As String
        Private _descricaoSintese3Periodo As String

        Public Property AnoLectivo() As Integer
            Get
                Return _anoLectivo
            End Get
            Set(ByVal value As Integer)
                _anoLectivo = value
            End Set
        End Property


        Public Property IdMatricula() As Integer
            Get
                Return _idMatricula
            End Get
            Set(ByVal value As Integer)
                _idMatricula = value
            End Set
        End Property

        Public Property IdDisciplina() As Integer
            Get
                Return _idDisciplina
            End Get
            Set(ByVal value As Integer)
                _idDisciplina = value
            End Set
        End Property


        Public Property IdAluno() As Integer
            Get
                Return _idAluno
            End Get
            Set(ByVal value As Integer)
                _idAluno = value
            End Set
        End Property

        ''' <summary>
        ''' IdSinteseSiciplinas reads and writes _idSinteseDisciplinas; derived types and callers
        ''' reach the record id under this property name.
        ''' </summary>
        Public Property IdSinteseSiciplinas() As Integer
            Get
                Return _idSinteseDisciplinas
            End Get
            Set(ByVal value As Integer)
                _idSinteseDisciplinas = value
            End Set
        End Property

        Public Property DescricaoSintese1Periodo() As String
            Get
                Return _descricaoSintese1Periodo
            End Get
            Set(ByVal value As String)
                _descricaoSintese1Periodo = value
            End Set
        End Property

        Public Property DescricaoSintese2Periodo() As String
            Get
                Return _descricaoSintese2Periodo
            End Get
            Set(ByVal value As String)
                _descricaoSintese2Periodo = value
            End Set
        End Property

        Public Property DescricaoSintese3Periodo() As String
            Get
                Return _descricaoSintese3Periodo
            End Get
            Set(ByVal value As String)
                _descricaoSintese3Periodo = value
            End Set
        End Property

        ''' <summary>
        ''' Any of the three period texts can be Nothing or empty, since they are stored as given.
        ''' </summary>
        Public Sub New(ByVal idSinteseDiciplinas As Integer, ByVal idAluno As Integer, ByVal idDisciplina As Integer, ByVal idMatricula As Integer, ByVal anoLectivo As Integer, ByVal Sintese1Periodo As String, ByVal Sintese2Periodo As String, ByVal Sintese3Periodo As String)

            _idSinteseDisciplinas = idSinteseDiciplinas
            _idAluno = idAluno
            _idDisciplina = idDisciplina
            _idMatricula = idMatricula
            _anoLectivo = anoLectivo
            _descricaoSintese1Periodo = Sintese1Periodo
            _descricaoSintese2Periodo = Sintese2Periodo
            _descricaoSintese3Periodo = Sintese3Periodo

        End Sub

    End Class

    ''' <summary>
    ''' Same layout as the discipline type but keyed by IdDominio. It does not inherit from it, so
    ''' the two types cannot be used in place of each other.
    ''' </summary>
    Public Class DtoSinteseIntecalarDominioCaderneta
        Private _idSinteseDominio As Integer
        Private _idAluno As Integer
        Private _idDominio As Integer
        Private _idMatricula As Integer
        Private _anoLectivo As Integer
        Private _descricaoSintese1Periodo As String
        Private _descricaoSintese2Periodo As String
        Private _descricaoSintese3Periodo As String

        Public Property AnoLectivo() As Integer
            Get
                Return _anoLectivo
            End Get
            Set(ByVal value As Integer)
                _anoLectivo = value
            End Set
        End Property


        Public Property IdMatricula() As Integer
            Get
                Return _idMatricula
            End Get
            Set(ByVal value As Integer)
                _idMatricula = value
            End Set
        End Property

        Public Property IdDominio() As Integer
            Get
                Return _idDominio
            End Get
            Set(ByVal value As Integer)
                _idDominio = value
            End Set
        End Property


        Public Property IdAluno() As Integer
            Get
                Return _idAluno
            End Get
            Set(ByVal value As Integer)
                _idAluno = value
            End Set
        End Property

        ''' <summary>
        ''' Despite the shared property name, the getter returns _idSinteseDominio here.
        ''' </summary>
        Public Property IdSinteseSiciplinas() As Integer
            Get
                Return _idSinteseDominio
            End Get
            Set(ByVal value As Integer)
                _idSinteseDominio = value
            End Set
        End Property

        Public Property DescricaoSintese1Periodo() As String
            Get
                Return _descricaoSintese1Periodo
            End Get
            Set(ByVal value As String)
                _descricaoSintese1Periodo = value
            End Set
        End Property

        Public Property DescricaoSintese2Periodo() As String
            Get
                Return _descricaoSintese2Periodo
            End Get
            Set(ByVal value As String)
                _descricaoSintese2Periodo = value
            End Set
        End Property

        Public Property DescricaoSintese3Periodo() As String
            Get
                Return _descricaoSintese3Periodo
            End Get
            Set(ByVal value As String)
                _descricaoSintese3Periodo = value
            End Set
        End Property

        Public Sub New(ByVal idSinteseDominio As Integer, ByVal idAluno As Integer, ByVal idDominio As Integer, ByVal idMatricula As Integer, ByVal anoLectivo As Integer, ByVal Sintese1Periodo As String, ByVal Sintese2Periodo As String, ByVal Sintese3Periodo As String)

            _idSinteseDominio = idSinteseDominio
            _idAluno = idAluno
            _idDominio = idDominio
            _idMatricula = idMatricula
            _anoLectivo = anoLectivo
            _descricaoSintese1Periodo = Sintese1Periodo
            _descricaoSintese2Periodo = Sintese2Periodo
            _descricaoSintese3Periodo = Sintese3Periodo

        End Sub

    End Class

    ''' <summary>
    ''' Pairs intercalar and final texts for all three periods in one object; the inherited
    ''' DescricaoSintese1Periodo to DescricaoSintese3Periodo properties hold the intercalar values.
    ''' </summary>
    Public Class DtoSintesesDisciplinaIntercalarFinal
        Inherits DtoSinteseIntecalarDisciplinaCaderneta
        Private _Sintese1PeriodoFinal As String
        Private _Sintese2PeriodoFinal As String
        Private _Sintese3PeriodoFinal As String

        Public Property Sintese1PeriodoFinal() As String
            Get
                Return _Sintese1PeriodoFinal
            End Get
            Set(ByVal value As String)
                _Sintese1PeriodoFinal = value
            End Set
        End Property

        Public Property Sintese2PeriodoFinal() As String
            Get
                Return _Sintese2PeriodoFinal
            End Get
            Set(ByVal value As String)
                _Sintese2PeriodoFinal = value
            End Set
        End Property

        Public Property Sintese3PeriodoFinal() As String
            Get
                Return _Sintese3PeriodoFinal
            End Get
            Set(ByVal value As String)
                _Sintese3PeriodoFinal = value
            End Set
        End Property
        Public Sub New(ByVal idSinteseDiciplinas As Integer, ByVal idAluno As Integer, ByVal idDisciplina As Integer, ByVal idMatricula As Integer, ByVal anoLectivo As Integer, ByVal Sintese1PeriodoInt As String, ByVal Sintese2PeriodoInt As String, ByVal Sintese3PeriodoInt As String, ByVal Sintese1PeriodoFinal As String, ByVal Sintese2PeriodoFinal As String, ByVal Sintese3PeriodoFinal As String)
            ' The three "Int" arguments go to the base constructor and end up in the inherited
            ' DescricaoSintese properties, so they are read back under those names, not under the
            ' "Int" names.
            MyBase.New(idSinteseDiciplinas, idAluno, idDisciplina, idMatricula, anoLectivo, Sintese1PeriodoInt, Sintese2PeriodoInt, Sintese3PeriodoInt)

            ' The final texts live only in this derived type; copying the object as its base type
            ' drops them.
            _Sintese1PeriodoFinal = Sintese1PeriodoFinal
            _Sintese2PeriodoFinal = Sintese2PeriodoFinal
            _Sintese3PeriodoFinal = Sintese3PeriodoFinal

        End Sub


    End Class

    ''' <summary>
    ''' Three period synthesis texts per student, enrolment and year, keyed by IdConfiguracoes
    ''' instead of a discipline or domain.
    ''' </summary>
    Public Class DtoSintesesFinalGlobal
        Private _idSinteseFinalGlobal As Integer
        Private _idAluno As Integer
        Private _idConfiguracoes As Integer
        Private _idMatricula As Integer
        Private _anoLectivo As Integer
        Private _descricaoSintese1Periodo As String
        Private _descricaoSintese2Periodo As String
        Private _descricaoSintese3Periodo As String

        Public Property AnoLectivo() As Integer
            Get
                Return _anoLectivo
            End Get
            Set(ByVal value As Integer)
                _anoLectivo = value
            End Set
        End Property


        Public Property IdMatricula() As Integer
            Get
                Return _idMatricula
            End Get
            Set(ByVal value As Integer)
                _idMatricula = value
            End Set
        End Property

        Public Property IdConfiguracoes() As Integer
            Get
                Return _idConfiguracoes
            End Get
            Set(ByVal value As Integer)
                _idConfiguracoes = value
            End Set
        End Property


        Public Property IdAluno() As Integer
            Get
                Return _idAluno
            End Get
            Set(ByVal value As Integer)
                _idAluno = value
            End Set
        End Property

        Public Property IdSinteseFinalGlobal() As Integer
            Get
                Return _idSinteseFinalGlobal
            End Get
            Set(ByVal value As Integer)
                _idSinteseFinalGlobal = value
            End Set
        End Property

        Public Property DescricaoSintese1Periodo() As String
            Get
                Return _descricaoSintese1Periodo
            End Get
            Set(ByVal value As String)
                _descricaoSintese1Periodo = value
            End Set
        End Property

        Public Property DescricaoSintese2Periodo() As String
            Get
                Return _descricaoSintese2Periodo
            End Get
            Set(ByVal value As String)
                _descricaoSintese2Periodo = value
            End Set
        End Property

        Public Property DescricaoSintese3Periodo() As String
            Get
                Return _descricaoSintese3Periodo
            End Get
            Set(ByVal value As String)
                _descricaoSintese3Periodo = value
            End Set
        End Property

        ''' <summary>
        ''' The first argument, named idSinteseDiciplinas, becomes _idSinteseFinalGlobal, exposed as
        ''' IdSinteseFinalGlobal.
        ''' </summary>
        Public Sub New(ByVal idSinteseDiciplinas As Integer, ByVal idAluno As Integer, ByVal idConfiguracoes As Integer, ByVal idMatricula As Integer, ByVal anoLectivo As Integer, ByVal Sintese1Periodo As String, ByVal Sintese2Periodo As String, ByVal Sintese3Periodo As String)

            _idSinteseFinalGlobal = idSinteseDiciplinas
            _idAluno = idAluno
            _idConfiguracoes = idConfiguracoes
            _idMatricula = idMatricula
            _anoLectivo = anoLectivo
            _descricaoSintese1Periodo = Sintese1Periodo
            _descricaoSintese2Periodo = Sintese2Periodo
            _descricaoSintese3Periodo = Sintese3Periodo

        End Sub

    End Class

    ''' <summary>
    ''' Inherits from the final global type and adds nothing, so an intercalar object can be passed
    ''' where DtoSintesesFinalGlobal is expected, but not the other way round.
    ''' </summary>
    Public Class DtoSintesesItercalarGlobal
        Inherits DtoSintesesFinalGlobal
        Public Sub New(ByVal idSinteseDiciplinas As Integer, ByVal idAluno As Integer, ByVal idConfiguracoes As Integer, ByVal idMatricula As Integer, ByVal anoLectivo As Integer, ByVal Sintese1Periodo As String, ByVal Sintese2Periodo As String, ByVal Sintese3Periodo As String)
            ' The explicit MyBase.New call is required because the base type declares only this
            ' parameterized constructor.
            MyBase.New(idSinteseDiciplinas, idAluno, idConfiguracoes, idMatricula, anoLectivo, Sintese1Periodo, Sintese2Periodo, Sintese3Periodo)
        End Sub
    End Class
End Namespace
