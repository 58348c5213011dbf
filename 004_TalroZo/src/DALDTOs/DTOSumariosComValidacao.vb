' Gathers one lesson summary from any of several source records into a single object that also
' carries the outcome of its validation: a regular class lesson, an individual support session, a
' non-teaching activity, a vocational-mode lesson or support session, or a generic summary. Every
' constructor first runs the parameterless one to set defaults, then copies only the fields its
' source kind has. ECargo, EApoio and ETurma classify the record from which fields ended up
' filled. Each ToDTO method converts back to its own kind and returns Nothing when the
' classification or teaching mode does not match. NumeroSumario fetches a missing number for class
' lessons through SumariosService and keeps it. GuardaValidacaoSumario and NovoSumarioInvalido
' record whether the summary may be opened, edited or used to mark absences.
Imports TalroZo.EnsinoBasico
Imports MilaLia.Core.Extensions

Namespace DALDTOs
''' <summary>
''' A record counts as a non-teaching activity first (ECargo), then as support (EApoio), and as a
''' class lesson (ETurma) only when it is neither, so which constructor filled which keys decides
''' the conversions that work.
''' </summary>
Public Class DTOSumariosComValidacao
    ''' <summary>
    ''' Zero keys, empty strings and empty lists are the "not set" values the classification methods
    ''' test. The lists exist so the constructors can call Add on OfertasTurno and Grupos. PodeAbrir
    ''' and PodeEditar start True, so a record is usable until GuardaValidacaoSumario says
    ''' otherwise. _NumeroSumario is not touched here and keeps its initial -1.
    ''' </summary>
    Public Sub New()
        PK_Sumario = 0
        FK_Professor = 0
        FK_Turma = 0
        FK_Disciplina = 0
        DataSumario = Date.MinValue
        DescricaoSumario = ""
        DataGravacao = Date.MinValue
        FK_OfertaTurno = 0
        FK_GrupoOpcaoDisciplinar = 0
        FK_TipoDisciplina = 0
        FK_Modulo = 0
        FKs_Professor = New List(Of Integer)
        MateriaDaDisciplina = False
        SumarioAulasConjuntas = ""
        NumeroSumarioAoModulo = 0
        NumeroTemposDoModulo = 0.0
        EUmGrupoSubEntendido = False
        HorasSumario = ""
        NumeroTurno = 0
        HoraInicio = ""
        HoraTermo = ""
        NumeroModulo = 0
        OfertasTurno = New List(Of Tuple(Of Integer, Integer))
        Fks_PlanificacaoConteudosEscolhidos = New List(Of Integer)
        UsaPlanificacao = False
        SemNumeracao = False
        SemNumeracaoPelaGestao = False
        FK_ProfessorQueFoiSubstituido = 0
        FK_DisciplinaQueFoiSubstituida = 0
        FK_OfertaTurnoDiscSubstituida = 0
        Fk_ProfessorAulasApoio = 0
        Grupo = ""
        Disciplina = ""
        Grupos = New List(Of String)
        FK_ActividadeNaoLectiva = 0
        AlunosInscritos = ""
        AtividadeAberta = False
        ' Default application value; only the vocational support constructor and the activity
        ' constructor replace it, and ToDTOSumarioApoioIndividualProfissional requires the
        ' Profissional value.
        Aplicacao = MilaLia.Core.Shared.AppItem.EnsinoBasico
        FK_ProfessorActividadeNaoLectiva = 0
        FK_TempoLectivo = 0
        FK_Modulo = 0
        TipoSumario = 0
        ' Regular unless a vocational or generic constructor changes it; the Profissional value
        ' turns off the service lookup in NumeroSumario and enables ToDTOSumariosProfissional.
        TipoDeEnsino = ModalidadeDeEnsino.Regular
        ComNovoLimite = False
        PodeMarcarFaltas = False
        PodeAbrir = True
        PodeEditar = True
        Erros = New List(Of String)
        AulaComParteAssincrona = 0
    End Sub

    ''' <summary>
    ''' Me.New() must come first so fields this source lacks keep their defaults. TypeOf ... Is is
    ''' False for Nothing, so a Nothing argument yields a default object that classifies as a class
    ''' lesson.
    ''' </summary>
    Public Sub New(sumarioAula As DTOSumarios)
        Me.New()
        If TypeOf sumarioAula Is DTOSumarios Then
            PK_Sumario = sumarioAula.PK_ProfessorSumario
            FK_Professor = sumarioAula.FK_Professor
            FK_Turma = sumarioAula.FK_Turma
            FK_Disciplina = sumarioAula.FK_Disciplina
            DataSumario = sumarioAula.DataSumario
            DescricaoSumario = sumarioAula.DescricaoSumario
            DataGravacao = sumarioAula.DataGravacao
            ' Writes the backing field: a number of 0 or more from the source stops the getter
            ' from querying the service, while a negative one leaves the lookup enabled.
            _NumeroSumario = sumarioAula.NumeroSumario
            FK_OfertaTurno = sumarioAula.FK_OfertaTurno
            FK_GrupoOpcaoDisciplinar = sumarioAula.FK_GrupoOpcaoDisciplinar
            FK_TipoDisciplina = sumarioAula.FK_TipoDisciplina
            FK_Modulo = sumarioAula.FK_MatrizModuloVocacional
            ' The source's list instance is assigned here, not a copy; ToDTOSumarios builds a new
            ' list from it.
            FKs_Professor = sumarioAula.FKs_Professor
            MateriaDaDisciplina = sumarioAula.MateriaDaDisciplina
            SumarioAulasConjuntas = sumarioAula.SumarioAulasConjuntas
            NumeroSumarioAoModulo = sumarioAula.NumeroSumarioAoModulo
            NumeroTemposDoModulo = sumarioAula.NumeroTemposDoModulo
            EUmGrupoSubEntendido = sumarioAula.EUmGrupoSubEntendido
            HorasSumario = sumarioAula.HorasSumario
            NumeroTurno = sumarioAula.NumeroTurno
            HoraInicio = sumarioAula.HoraInicio
            HoraTermo = sumarioAula.HoraTermo
            NumeroModulo = sumarioAula.NumeroModulo
            ' Built from the two fields copied just above, so it must stay after them; the result
            ' is a single (turma, oferta) pair.
            OfertasTurno.Add(Tuple.Create(FK_Turma, FK_OfertaTurno))
            SemNumeracao = sumarioAula.sumarioSemNumeracao
            SemNumeracaoPelaGestao = sumarioAula.sumarioSemNumeracaoPelaGestao
            FK_ProfessorQueFoiSubstituido = sumarioAula.FK_ProfessorQueFoiSubstituido
            FK_DisciplinaQueFoiSubstituida = sumarioAula.FK_DisciplinaQueFoiSubstituida
            FK_OfertaTurnoDiscSubstituida = sumarioAula.FK_OfertaTurnoDiscSubstituida
            ' Stored under the asynchronous-part name and handed back to DTOSumarios by
            ' ToDTOSumarios.
            AulaComParteAssincrona = sumarioAula.SessaoSincrona

        End If
    End Sub

    ''' <summary>
    ''' The record classifies as support only if the source gives a non-zero Fk_ProfessorAulasApoio
    ''' or a non-blank Grupo; otherwise ETurma is True and the number lookup may run.
    ''' </summary>
    Public Sub New(sumarioApoio As DtoSumarioApoioIndividual)
        Me.New()
        If TypeOf sumarioApoio Is DtoSumarioApoioIndividual Then
            PK_Sumario = sumarioApoio.Pk_SumarioApoio
            FK_Professor = sumarioApoio.Fk_Professor
            FK_Disciplina = sumarioApoio.Fk_Disciplina
            DataSumario = sumarioApoio.DataSumario
            DescricaoSumario = sumarioApoio.DescricaoSumario
            DataGravacao = sumarioApoio.DataGravacao
            _NumeroSumario = sumarioApoio.NumeroSumario
            HoraInicio = sumarioApoio.HoraInicio
            HoraTermo = sumarioApoio.HoraTermo
            Fk_ProfessorAulasApoio = sumarioApoio.Fk_ProfessorAulasApoio
            Grupo = sumarioApoio.Grupo
            Disciplina = sumarioApoio.Disciplina
            ' Adds the group copied just above, so Grupos holds exactly one entry, which may be an
            ' empty string.
            Grupos.Add(Grupo)
            'Valor que Indica se sumário tem número do sumário
            SemNumeracao = sumarioApoio.sumarioSemNumeracao
            SemNumeracaoPelaGestao = sumarioApoio.sumarioSemNumeracaoPelaGestao
        End If
    End Sub

    ''' <summary>
    ''' A non-zero activity key or activity-teacher key makes ECargo True, which takes precedence
    ''' over the support and class-lesson classifications.
    ''' </summary>
    Public Sub New(sumarioActividade As DTOSumariosActividadesNaoLectivas)
        Me.New()
        If TypeOf sumarioActividade Is DTOSumariosActividadesNaoLectivas Then
            PK_Sumario = sumarioActividade.PK_SumarioActividadeNaoLectiva
            FK_Professor = sumarioActividade.FK_Professor
            FK_Turma = sumarioActividade.FK_Turma
            DataSumario = sumarioActividade.DataSumario
            DescricaoSumario = sumarioActividade.DescricaoSumario
            DataGravacao = sumarioActividade.DataGravacao
            _NumeroSumario = sumarioActividade.NumeroSumario
            HoraInicio = sumarioActividade.HoraInicio
            HoraTermo = sumarioActividade.HoraTermo
            FK_ActividadeNaoLectiva = sumarioActividade.FK_ActividadeNaoLectiva
            AlunosInscritos = sumarioActividade.AlunosInscritos
            AtividadeAberta = sumarioActividade.AtividadeAberta
            ' The application is taken from the source here instead of keeping the EnsinoBasico
            ' default.
            Aplicacao = sumarioActividade.Aplicacao
            FK_ProfessorActividadeNaoLectiva = sumarioActividade.FK_ProfessorActividadeNaoLectiva
            'Valor que Indica se sumário tem número do sumário
            SemNumeracao = sumarioActividade.sumarioSemNumeracao
            SemNumeracaoPelaGestao = sumarioActividade.sumarioSemNumeracaoPelaGestao
        End If
    End Sub

    ''' <summary>
    ''' The mode is set before the type check, so even a Nothing argument produces a Profissional
    ''' record. In this mode NumeroSumario returns the stored value without querying the service.
    ''' </summary>
    Public Sub New(sumarioAula As TalroZo.GLOBAL_.DALDTOsProfissional.DTOSumarios)
        Me.New()
        TipoDeEnsino = ModalidadeDeEnsino.Profissional
        If TypeOf sumarioAula Is TalroZo.GLOBAL_.DALDTOsProfissional.DTOSumarios Then
            PK_Sumario = sumarioAula.PK_ProfessorSumario
            FK_Professor = sumarioAula.FK_Professor
            FK_Turma = sumarioAula.FK_Turma
            FK_Disciplina = sumarioAula.FK_Disciplina
            DataSumario = sumarioAula.DataSumario
            DescricaoSumario = sumarioAula.DescricaoSumario
            DataGravacao = sumarioAula.DataGravacao
            _NumeroSumario = sumarioAula.NumeroSumario
            FK_OfertaTurno = sumarioAula.FK_OfertaTurno
            NumeroSumarioAoModulo = sumarioAula.NumeroSumarioAoModulo
            NumeroTemposDoModulo = sumarioAula.NumeroTemposDoModulo
            HorasSumario = sumarioAula.HorasSumario
            NumeroTurno = sumarioAula.NumeroTurno
            HoraInicio = sumarioAula.HoraInicio
            HoraTermo = sumarioAula.HoraTermo
            NumeroModulo = sumarioAula.NumeroModulo
            OfertasTurno.Add(Tuple.Create(FK_Turma, FK_OfertaTurno))
            FK_TempoLectivo = sumarioAula.FK_TempoLectivo
            ' The module key comes from the source's distribution-module field, not from a
            ' matrix-module field as in the regular constructor.
            FK_Modulo = sumarioAula.FK_DistribuicaoModulo
            TipoSumario = sumarioAula.TipoSumario
            SumarioAulasConjuntas = sumarioAula.SumarioAulasConjuntas
            SemNumeracao = sumarioAula._SumarioNaoNumerado
        End If
    End Sub

    ''' <summary>
    ''' The hours come from the extra parameters, not from the source. Only Aplicacao is set to
    ''' Profissional; TipoDeEnsino stays Regular, and ToDTOSumarioApoioIndividualProfissional needs
    ''' both to be Profissional.
    ''' </summary>
    Public Sub New(sumarioApoio As BriteRix.DALDTOs.DTOSumarioApoioIndividual,
                   horaInicioApoio As String,
                   horaTermoApoio As String)

        Me.New()
        Aplicacao = MilaLia.Core.Shared.AppItem.Profissional
        If TypeOf sumarioApoio Is BriteRix.DALDTOs.DTOSumarioApoioIndividual Then
            PK_Sumario = sumarioApoio.Pk_SumarioApoio
            FK_Professor = sumarioApoio.Fk_Professor
            FK_Disciplina = sumarioApoio.Fk_Disciplina
            FK_TempoLectivo = sumarioApoio.Fk_TempoLectivo
            DataSumario = sumarioApoio.DataSumario
            DataGravacao = sumarioApoio.DataGravacao
            DescricaoSumario = sumarioApoio.DescricaoSumario
            Grupo = sumarioApoio.Grupo
            ' Goes through the property setter, which stores the value exactly as writing
            ' _NumeroSumario would.
            NumeroSumario = sumarioApoio.NumeroSumario
            HoraInicio = horaInicioApoio
            HoraTermo = horaTermoApoio
            SemNumeracao = sumarioApoio.SemNumeracao
            SemNumeracaoPelaGestao = sumarioApoio.NumeracaoCanceladaPelaGestao
        End If
    End Sub

    ''' <summary>
    ''' Class, discipline and shift-offer keys come from the parameters. This constructor checks for
    ''' Nothing directly rather than with TypeOf, and the mode is set even when the summary is
    ''' Nothing.
    ''' </summary>
    Public Sub New(sumarioAula As TalroZo.DALDTOs.DTOSumario,
                   modalidade As ModalidadeDeEnsino,
                   idTurma As Integer,
                   idDisciplina As Integer,
                   idOfertaTurno As Integer)
        Me.New()
        TipoDeEnsino = modalidade
        If sumarioAula IsNot Nothing Then
            PK_Sumario = sumarioAula.Pk_Sumario
            FK_Professor = sumarioAula.fkProfessor
            FK_Turma = idTurma
            FK_Disciplina = idDisciplina
            DataSumario = sumarioAula.Data
            DescricaoSumario = sumarioAula.Sumario
            _NumeroSumario = sumarioAula.NumSumario
            FK_OfertaTurno = idOfertaTurno
            ' Times are stored as text in hour:minute form, with "HH" giving 24-hour two-digit
            ' hours, for example 14:05.
            HoraInicio = sumarioAula.HoraInicio.ToString("HH:mm")
            HoraTermo = sumarioAula.HoraFim.ToString("HH:mm")
            FK_Modulo = sumarioAula.Fk_Modulo
        End If
    End Sub

#Region "Propriedades"
    Public Property PK_Sumario As Integer
    Public Property FK_Professor As Integer
    Public Property FK_Turma As Integer
    Public Property FK_Disciplina As Integer
    Public Property DataSumario As Date
    ''' <summary>
    ''' Recomputed from DataSumario on every read; the support and activity conversions pass it as
    ''' their date-text argument.
    ''' </summary>
    Public ReadOnly Property DataSumarioTexto As String
        Get
            Return DataSumario.To_ddmmyyyy_ZeroPadded()
        End Get
    End Property
    Public Property DescricaoSumario As String
    ''' <summary>
    ''' True only for class lessons with non-blank joint-lesson text; it decides which service call
    ''' NumeroSumario uses.
    ''' </summary>
    Public ReadOnly Property AulaConjunta As Boolean
        Get
            Return ETurma() AndAlso Not String.IsNullOrWhiteSpace(SumarioAulasConjuntas)
        End Get
    End Property
    Public Property DataGravacao As Date
    ''' <summary>
    ''' -1 means "number not known yet"; any value of 0 or more is treated as known and cached.
    ''' </summary>
    Private _NumeroSumario As Integer = -1
    Public Property NumeroSumario As Integer
        Get
            ' A known number is returned as is, and so is the stored value for support, activity
            ' or Profissional records, even when it is -1. Example: a support record with no
            ' number returns -1 and no query is made.
            If _NumeroSumario >= 0 OrElse Not ETurma() OrElse TipoDeEnsino = ModalidadeDeEnsino.Profissional Then
                Return _NumeroSumario
            End If

            ' A new service object is created for each lookup. A result of 0 or more is kept, so
            ' later reads skip the query; a negative result means the next read queries again.
            Dim service As New SumariosService

            If Not AulaConjunta Then
                _NumeroSumario = service.Get_NumeroSumario(PK_Sumario)
            Else
                ' Joint lessons are numbered from the joint-lesson text instead of the summary
                ' key.
                _NumeroSumario = service.Get_NumeroSumarioConjunto(SumarioAulasConjuntas)
            End If

            Return _NumeroSumario

        End Get
        Set(value As Integer)
            ' Setting a negative value makes a class-lesson record look its number up again on the
            ' next read.
            _NumeroSumario = value
        End Set
    End Property
    Public Property FK_OfertaTurno As Integer
    Public Property FK_GrupoOpcaoDisciplinar As Integer
    Public Property FK_TipoDisciplina As Integer
    Public Property FKs_Professor As List(Of Integer)
    Public Property MateriaDaDisciplina As Boolean
    Public Property SumarioAulasConjuntas As String
    Public Property NumeroSumarioAoModulo As Integer
    Public Property NumeroTemposDoModulo As Double
    Public Property EUmGrupoSubEntendido As Boolean
    Public Property HorasSumario As String
    Public Property NumeroTurno As Integer
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    Public Property NumeroModulo As Integer
    Public Property OfertasTurno As List(Of Tuple(Of Integer, Integer))
    Public Property Fks_PlanificacaoConteudosEscolhidos As List(Of Integer)
    Public Property UsaPlanificacao As Boolean
    ''' <summary>
    ''' No constructor sets this, so it stays Nothing until a caller assigns it.
    ''' </summary>
    Public Property Planificacao As Dictionary(Of Integer, Boolean)
    Public Property SemNumeracao As Boolean
    Public Property SemNumeracaoPelaGestao As Boolean
    Public Property FK_ProfessorQueFoiSubstituido As Integer
    Public Property FK_DisciplinaQueFoiSubstituida As Integer
    Public Property FK_OfertaTurnoDiscSubstituida As Integer
    Public Property Fk_ProfessorAulasApoio As Integer
    Public Property Grupo As String
    Public Property Disciplina As String
    Public Property Grupos As List(Of String)
    Public Property FK_ActividadeNaoLectiva As Integer
    ''' <summary>
    ''' Either activity key above zero is enough; for example FK_ProfessorActividadeNaoLectiva = 7
    ''' with FK_ActividadeNaoLectiva = 0 still counts.
    ''' </summary>
    Public Function ECargo() As Boolean
        Return FK_ActividadeNaoLectiva > 0 OrElse FK_ProfessorActividadeNaoLectiva > 0
    End Function
    Public Property AlunosInscritos As String
    Public Property AtividadeAberta As Boolean
    Public Property Aplicacao As MilaLia.Core.Shared.AppItem
    Public Property FK_ProfessorActividadeNaoLectiva As Integer
    Public Property FK_TempoLectivo As Integer
    Public Property FK_Modulo As Integer
    Public Property TipoSumario As Integer
    ''' <summary>
    ''' A Grupo made only of whitespace does not count, so the support key then decides.
    ''' </summary>
    Public Function EApoio() As Boolean
        Return Fk_ProfessorAulasApoio > 0 OrElse Not String.IsNullOrWhiteSpace(Grupo)
    End Function

    ''' <summary>
    ''' Example: all activity keys 0, Fk_ProfessorAulasApoio 0 and Grupo "" gives True. A record
    ''' whose keys were never filled is therefore a class lesson.
    ''' </summary>
    Public Function ETurma() As Boolean
        Return Not ECargo() AndAlso Not EApoio()
    End Function
    Public Property ComNovoLimite As Boolean
    Public Property PodeMarcarFaltas As Boolean
    Public Property PodeAbrir As Boolean
    Public Property PodeEditar As Boolean
    Public Property Erros As List(Of String)
    ''' <summary>
    ''' Erros is a public settable property and can be Nothing, which this treats the same as an
    ''' empty list.
    ''' </summary>
    Public Function TemErros() As Boolean
        Return Not IsNothing(Erros) AndAlso Erros.Any()
    End Function
    Public Property TipoDeEnsino As ModalidadeDeEnsino
#End Region

    ''' <summary>
    ''' The parameters share the property names, so Me. is needed to reach the properties.
    ''' </summary>
    Public Sub GuardaValidacaoSumario(PodeAbrir As Boolean,
                                      PodeEditar As Boolean,
                                      ComNovoLimite As Boolean,
                                      PodeMarcarFaltas As Boolean,
                                      Erros As IEnumerable(Of String))

        Me.PodeAbrir = PodeAbrir
        Me.PodeEditar = PodeEditar
        Me.ComNovoLimite = ComNovoLimite
        ' Absences can only be marked under the new limit: ComNovoLimite False with
        ' PodeMarcarFaltas True stores False.
        Me.PodeMarcarFaltas = If(Not ComNovoLimite, False, PodeMarcarFaltas)
        ' A Nothing error list keeps the current list. ToList stores a separate list, so later
        ' changes to the caller's sequence are not seen.
        If Not IsNothing(Erros) Then
            Me.Erros = Erros.ToList
        End If

    End Sub

    Public Property PodeForcarGravacao As Boolean
    Public Property ForcarGravacao As Boolean


    ''' <summary>
    ''' Returns Nothing for support and activity records. The trailing 0 is passed as a fixed last
    ''' argument.
    ''' </summary>
    Public Function ToDTOSumarios() As DTOSumarios
        If Not ETurma() Then Return Nothing

        Dim newSumario = New DTOSumarios(PK_Sumario,
                                         FK_Professor,
                                         DataSumario,
                                         FK_Turma,
                                         FK_Disciplina,
                                         DescricaoSumario,
                                         DataGravacao,
                                         FK_OfertaTurno,
                                         MateriaDaDisciplina,
                                         FK_ProfessorQueFoiSubstituido,
                                         FK_DisciplinaQueFoiSubstituida,
                                         FK_OfertaTurnoDiscSubstituida,
                                         SumarioAulasConjuntas,
                                         HoraInicio,
                                         HoraTermo,
                                         NumeroTurno,
                                         FK_Modulo,
                                         NumeroModulo,
                                         NumeroSumarioAoModulo,
                                         NumeroTemposDoModulo,
                                         AulaComParteAssincrona,
                                         0)

        ' A new list is built so later changes to either object's teacher keys do not affect the
        ' other.
        newSumario.FKs_Professor = New List(Of Integer)(FKs_Professor)
        newSumario.EUmGrupoSubEntendido = EUmGrupoSubEntendido
        'Caso seja um professor coadjuvante a lecionar não tem de guardar o número do Sumário
        If _NumeroSumario >= 0 Then
            newSumario.NumeroSumario = _NumeroSumario
        End If
        'Valor que Indica se sumário tem número do sumário
        newSumario.sumarioSemNumeracao = SemNumeracao
        newSumario.sumarioSemNumeracaoPelaGestao = SemNumeracaoPelaGestao
        Return newSumario

    End Function

    ''' <summary>
    ''' Returns Nothing unless EApoio. Because support records are never class lessons, reading
    ''' NumeroSumario here returns the stored value without a query. The support-teacher key goes in
    ''' the second position and FK_Professor further down.
    ''' </summary>
    Public Function ToDTOSumarioApoio() As DtoSumarioApoioIndividual
        If Not EApoio() Then Return Nothing

        Dim newSumarioApoio = New DtoSumarioApoioIndividual(PK_Sumario,
                                                            Fk_ProfessorAulasApoio,
                                                            DataSumario,
                                                            DataSumarioTexto,
                                                            NumeroSumario,
                                                            DescricaoSumario,
                                                            DataGravacao,
                                                            Grupo,
                                                            FK_Professor,
                                                            FK_Disciplina,
                                                            HoraInicio,
                                                            HoraTermo,
                                                            Disciplina)
        'Valor que Indica se sumário tem número do sumário
        newSumarioApoio.sumarioSemNumeracao = SemNumeracao
        newSumarioApoio.sumarioSemNumeracaoPelaGestao = SemNumeracaoPelaGestao
        Return newSumarioApoio

    End Function

    ''' <summary>
    ''' The field is passed directly; for activity records this matches what the property would
    ''' return, since the lookup only runs for class lessons.
    ''' </summary>
    Public Function ToDTOSumariosActividadesNaoLectivas() As DTOSumariosActividadesNaoLectivas
        If Not ECargo() Then Return Nothing

        Dim newSumarioActivNLect = New DTOSumariosActividadesNaoLectivas(PK_Sumario,
                                                                         DataSumario,
                                                                         DataSumarioTexto,
                                                                         _NumeroSumario,
                                                                         DescricaoSumario,
                                                                         DataGravacao,
                                                                         HoraInicio,
                                                                         HoraTermo,
                                                                         FK_ActividadeNaoLectiva,
                                                                         FK_Professor,
                                                                         FK_Turma,
                                                                         AlunosInscritos,
                                                                         FK_ProfessorActividadeNaoLectiva,
                                                                         Aplicacao)
        newSumarioActivNLect.AtividadeAberta = AtividadeAberta
        'Valor que Indica se sumário tem número do sumário
        newSumarioActivNLect.sumarioSemNumeracao = SemNumeracao
        newSumarioActivNLect.sumarioSemNumeracaoPelaGestao = SemNumeracaoPelaGestao
        Return newSumarioActivNLect
    End Function

    ''' <summary>
    ''' Only the teaching mode is checked, not ETurma or EApoio, so any Profissional record
    ''' converts. NumeroSumario returns the stored value here because of the Profissional check in
    ''' its getter.
    ''' </summary>
    Public Function ToDTOSumariosProfissional() As TalroZo.GLOBAL_.DALDTOsProfissional.DTOSumarios
        If TipoDeEnsino <> ModalidadeDeEnsino.Profissional Then Return Nothing

        Dim newSumario = New TalroZo.GLOBAL_.DALDTOsProfissional.DTOSumarios(PK_Sumario,
                                                                                    FK_Professor,
                                                                                    DataSumario,
                                                                                    FK_TempoLectivo,
                                                                                    FK_Turma,
                                                                                    FK_OfertaTurno,
                                                                                    FK_Disciplina,
                                                                                    NumeroSumario,
                                                                                    DescricaoSumario,
                                                                                    DataGravacao,
                                                                                    FK_Modulo,
                                                                                    HoraInicio,
                                                                                    HoraTermo,
                                                                                    SumarioAulasConjuntas,
                                                                                    Me.TipoSumario,
                                                                                    SemNumeracao)

        Return newSumario

    End Function

    ''' <summary>
    ''' Both the teaching mode and the application must be Profissional. The absence list always
    ''' starts empty, whatever absences existed before.
    ''' </summary>
    Public Function ToDTOSumarioApoioIndividualProfissional() As BriteRix.DALDTOs.DTOSumarioApoioIndividual
        If TipoDeEnsino <> ModalidadeDeEnsino.Profissional OrElse
            Aplicacao <> MilaLia.Core.Shared.AppItem.Profissional Then Return Nothing

        Dim newSumarioApoio = New BriteRix.DALDTOs.DTOSumarioApoioIndividual
        newSumarioApoio.Pk_SumarioApoio = PK_Sumario
        newSumarioApoio.Fk_Professor = FK_Professor
        newSumarioApoio.Fk_Disciplina = FK_Disciplina
        newSumarioApoio.Fk_TempoLectivo = FK_TempoLectivo
        newSumarioApoio.DataSumario = DataSumario
        newSumarioApoio.DataGravacao = DataGravacao
        newSumarioApoio.DescricaoSumario = DescricaoSumario
        newSumarioApoio.Grupo = Grupo
        newSumarioApoio.NumeroSumario = NumeroSumario
        newSumarioApoio.ListaFaltas = New List(Of BriteRix.DALDTOs.DTOSumarioFaltaApoio)
        newSumarioApoio.SemNumeracao = SemNumeracao
        newSumarioApoio.NumeracaoCanceladaPelaGestao = SemNumeracaoPelaGestao

        Return newSumarioApoio

    End Function

    ''' <summary>
    ''' Wraps the single message in a one-element array and delegates to the list overload.
    ''' </summary>
    Public Shared Function NovoSumarioInvalido(erro As String) As DTOSumariosComValidacao
        Return NovoSumarioInvalido({erro})
    End Function

    ''' <summary>
    ''' The result has default keys, classifies as a class lesson, and cannot be opened, edited or
    ''' used to mark absences. TemErros is True only if erros had at least one item; a Nothing or
    ''' empty erros leaves the empty default list.
    ''' </summary>
    Public Shared Function NovoSumarioInvalido(erros As IEnumerable(Of String)) As DTOSumariosComValidacao
        Dim sumarioErro = New DTOSumariosComValidacao()
        sumarioErro.GuardaValidacaoSumario(PodeAbrir:=False,
                                           PodeEditar:=False,
                                           ComNovoLimite:=False,
                                           PodeMarcarFaltas:=False,
                                           Erros:=erros)
        Return sumarioErro
    End Function

    Public Property IdAlunosDisciplinaProfessor As Integer
    ''' <summary>
    ''' Filled from the source's SessaoSincrona in the regular class-lesson constructor and passed
    ''' back to DTOSumarios by ToDTOSumarios.
    ''' </summary>
    Public Property AulaComParteAssincrona As Integer
End Class
End Namespace
