' Builds the list of interim (intercalar) assessment moments for a class, and reads and writes the
' teacher's interim syntheses, their absence totals and the pedagogical team's global synthesis
' with its qualitative ratings. GetListaMomentosAvaliacao reads the class's DadosExtra
' configuration either as three fixed periods or as configurable semesters, and two private
' helpers build the nested list of earlier moments that each returned moment carries. Reads use
' hand-built SQL through SQL.Q or the DB.Select query builder and skip rows with DeletedOn set.
' Writes go through DAL entities whose Save receives the user log string. Absence totals are
' either recounted live from the absence records or loaded from rows saved earlier, depending on
' whether the synthesis already has a key.
Option Infer On

#Region "   Imports "

Imports MilaLia.Auxilio
Imports InovarDal.DataStructRegular
Imports BriteRix
Imports BriteRix.DAL
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports TalroZo.PeriodosConfiguraveis
Imports InovarDal.IdentOrmModel

#End Region

Namespace Profissional

    ''' <summary>
    ''' Holds no fields; each call creates its own service and DAL objects, so calls share no state
    ''' through the instance.
    ''' </summary>
    Public Class SintesesIntercalaresService

#Region "Métodos Síntese Intercalar pelo PROFESSOR"

        '28/04/2025
        'o Ano - Semestre não vem preenchido de acordo
        'Por causa da migração NÃO FAZ SENTIDO
        'E....é preciso ou dar o valor de -9999 ou ver pelo DadosExtra CONFIG de como estão definidos e
        '... fazer uma 'máquina de estados'
        Public Function GetListaMomentosAvaliacao(FKTurma As Integer, MomentoBasePeriodo As Integer, MomentoBasePeriodoDescricao As String,
                                                  MomentoBaseSemestre As Integer, MomentoBaseSemestreDescricao As String,
                                                  IncluirMomentosBase As Boolean, ParaImportacaoPropostas As Boolean) As List(Of DTOMomentoAvalIntercalar)

            ' Returns moments in a fixed order: the period intercalar when MomentoBasePeriodo > 0,
            ' then the semester intercalars when the semester argument is -9999, then at most one
            ' base row. Example: MomentoBasePeriodo = 2, semester 0 and IncluirMomentosBase True
            ' give "PERI#2" followed by "PERI#0".
            Dim Ret As New List(Of DTOMomentoAvalIntercalar)

            ' The incoming semester value is kept here because MomentoBaseSemestre may be replaced
            ' in the semester branch. The later -9999 tests and the base row's fourth argument use
            ' this copy, while the base row's first argument uses the possibly replaced value.
            Dim AUX_MomentoBaseSemestre As Integer = MomentoBaseSemestre   '28/04/2025 - > inserir um AUX..MUDAR O VALOR DE -9999 (este só)

            Dim ServiceExtra As New DadosExtraTurmaProfissionalService
            Dim _Turma = New DAL.Turma(FKTurma)
            ' No moment can be built without configuration, so the list comes back empty even when
            ' IncluirMomentosBase is set.
            If _Turma.DadosExtra Is DBNull.Value OrElse _Turma.DadosExtra Is Nothing Then Return Ret

            If MomentoBasePeriodo > 0 Then

                ' Period mode reads the configuration as ConfigTurmaAvaliacao, which has fixed
                ' fields for up to three periods.
                Dim _ConfigTurma = ServiceExtra.Get(Of ConfigTurmaAvaliacao)(_Turma.DadosExtra)

                Dim AVINicio, AVIFim As DateTime
                AVINicio = System.DateTime.MinValue
                AVIFim = System.DateTime.MinValue

                Dim ParaPublicar = False
                Dim ParaBloquear = False

                ' Each period starts the day after the previous intercalar date and ends on its
                ' own intercalar date, and period 1 starts at Inicio1P. Any value outside 1 to 3
                ' leaves both dates at DateTime.MinValue and leaves publish and lock False.
                Select Case MomentoBasePeriodo
                    Case 1
                        AVINicio = _ConfigTurma.Inicio1P.Date
                        AVIFim = _ConfigTurma.Intercalar1P.Date
                        ParaPublicar = _ConfigTurma.PublicarSintesesIntercalares1P
                        ParaBloquear = _ConfigTurma.BloquearSinteses1PIntercalar
                    Case 2
                        AVINicio = DateAdd(DateInterval.Day, 1, _ConfigTurma.Intercalar1P).Date
                        AVIFim = _ConfigTurma.Intercalar2P.Date
                        ParaPublicar = _ConfigTurma.PublicarSintesesIntercalares2P
                        ParaBloquear = _ConfigTurma.BloquearSinteses2PIntercalar
                    Case 3
                        AVINicio = DateAdd(DateInterval.Day, 1, _ConfigTurma.Intercalar2P).Date
                        AVIFim = _ConfigTurma.Intercalar3P.Date
                        ParaPublicar = _ConfigTurma.PublicarSintesesIntercalares3P
                        ParaBloquear = _ConfigTurma.BloquearSinteses3PIntercalar
                End Select

                ' The nested list holds every period intercalar from 1 up to the chosen one, so
                ' period 3 carries PERI#1, PERI#2 and PERI#3.
                Dim LMomentosPerioro = GetListaMomentosAval_MomentoPeriodo(MomentoBasePeriodo, _ConfigTurma)
                ' The first argument is the period number only when importing proposals, and 0
                ' otherwise. Example: period 3 gives key "PERI#3", short text "3.º Intercalar" and
                ' long text "Intercalar de 3.º período".
                Dim NovoMomentoPeriodo = New DTOMomentoAvalIntercalar(
                    If(ParaImportacaoPropostas, MomentoBasePeriodo, 0),
                    "PERI#" & MomentoBasePeriodo,
                    MomentoBasePeriodo,
                    0, MomentoBasePeriodo & ".º Intercalar", AVINicio, AVIFim,
                    True, ParaPublicar, ParaBloquear,
                    False, False, True, LMomentosPerioro) With {._DescricaoExtensoMomento = "Intercalar de " & MomentoBasePeriodo & ".º período"}
                Ret.Add(NovoMomentoPeriodo)

            End If

            ' Semester mode runs only for this exact original value; any other semester argument
            ' adds no semester moments.
            If AUX_MomentoBaseSemestre = -9999 Then

                'NOVA
                '28/04/2025
                'Igual à sprocLoadMomentosAvaliacaoProf

                Dim _ConfigTurmaProf = ServiceExtra.Get(Of ConfigTurmaAvaliacaoSemestres)(_Turma.DadosExtra)
                ' ToDictionary throws ArgumentException if two ConfigExtra entries share an
                ' IdPeriodo. The dictionary supplies per-period publish and lock flags here and in
                ' the semester helper.
                Dim _DicPeriodos = _ConfigTurmaProf.ConfigExtra.ToDictionary(Function(x) x.IdPeriodo, Function(f) f)

                Dim FKOrganizacaoReferencia As String = ""
                ' The reference organisation comes from the first configured period with a
                ' non-empty Organizacao. If none has one, the string stays empty, and the lookup
                ' below then matches only periods whose Organizacao is empty.
                Dim AVI_OrganizacaoAtual = _ConfigTurmaProf.Periodos.FirstOrDefault(Function(x) x.Organizacao <> "")

                ' This default start is kept when the base semester is not found below, and the
                ' semester helper treats a period start equal to it as missing.
                Dim DataInicioSemestre As DateTime = New Date(1900, 1, 1).Date
                If AVI_OrganizacaoAtual IsNot Nothing Then
                    FKOrganizacaoReferencia = AVI_OrganizacaoAtual.Organizacao
                End If

                ' Configurable periods for the class's school year are flattened across all
                ' organisations. The first active, non-intercalar period of the reference
                ' organisation becomes the base semester id.
                Dim _Orgs = PeriodosLetivosConfiguraveisService.GetByAnoLetivo(_Turma.AnoLectivo)

                Dim nPeriodoSemestreBase = _Orgs.SelectMany(Function(x) x.Periodos).FirstOrDefault(Function(y) y.Organizacao = FKOrganizacaoReferencia _
                                                                                                                   AndAlso Not y.Intercalar _
                                                                                                                       AndAlso y.Ativo)

                ' When no such period exists, MomentoBaseSemestre keeps its incoming value, so the
                ' filters below search for that id.
                If nPeriodoSemestreBase IsNot Nothing Then
                    MomentoBaseSemestre = nPeriodoSemestreBase.Id
                End If

                ' The base semester's start in the class's own configuration becomes the fallback
                ' start for intercalars that lack one.
                Dim PeriodoInicial = _ConfigTurmaProf.Periodos.FirstOrDefault(Function(x) x.Id = MomentoBaseSemestre AndAlso
                                                                                              Not x.Intercalar)
                If PeriodoInicial IsNot Nothing Then
                    DataInicioSemestre = PeriodoInicial.Inicio.Date
                End If

                ' Ordinal counter for the descriptions; it counts only this base semester's
                ' intercalars, in start-date order.
                Dim Nv_NSInterc = 1

                '20/02/2025 -> O algoritmo era apenas por Semestre / Intercalar !!!!!
                'Para ficar/obter a sequência dos Intercalares !!!
                For Each Periodo In _ConfigTurmaProf.Periodos.FindAll(Function(x) x.IdOrganizacaoPeriodoBase = MomentoBaseSemestre AndAlso x.Intercalar) _
                                                             .OrderBy(Function(x) x.Inicio)

                    ' Only intercalar periods whose IdOrganizacaoPeriodoBase equals the base
                    ' semester are listed, sorted by Inicio. The period id is both the first
                    ' argument and the key suffix, so id 57 gives "SEME#57".
                    Dim FKMOmentoPeriodo = Periodo.Id

                    Dim nConfigPeriodo = _DicPeriodos.Try(FKMOmentoPeriodo, Nothing)

                    Dim PublicarP = False
                    Dim BloquearP = False

                    ' A period with no ConfigExtra entry keeps publish and lock False.
                    If nConfigPeriodo IsNot Nothing Then
                        PublicarP = nConfigPeriodo.PublicarSinteses
                        BloquearP = nConfigPeriodo.BloquearSinteses
                    End If

                    ' Example: for Designacao "1.º Semestre", the second pass produces "1.º
                    ' Semestre - 2.ª Intercalar" and the long form "2.ª intercalar do 1.º
                    ' semestre".
                    Dim periodoDescricao = Periodo.Designacao & " - " & Nv_NSInterc & ".ª Intercalar"

                    ' Called with the same arguments on every pass, so each semester moment
                    ' receives an equal nested list of all intercalars up to the base semester.
                    Dim LMomentosSemestre = GetListaMomentosAval_MomentoSemestre(MomentoBaseSemestre, DataInicioSemestre, _ConfigTurmaProf, _DicPeriodos)

                    ' Unlike period mode, the first argument here is the period id whatever
                    ' ParaImportacaoPropostas is, and Ativo and Intercalar come from the
                    ' configured period.
                    Dim NovoMomentoPeriodo = New DTOMomentoAvalIntercalar(
                    FKMOmentoPeriodo,
                    "SEME#" & FKMOmentoPeriodo, 0,
                    MomentoBaseSemestre, 'Id_SemestresIntercalaresTurma,
                    periodoDescricao, 'DescricaoIntercalar,
                    Periodo.Inicio.Date, Periodo.Fim.Date, 'periodoFim,
                    Periodo.Ativo, 'Ativo,
                    PublicarP, BloquearP, False, False, Periodo.Intercalar, LMomentosSemestre) With {._DescricaoExtensoMomento = Nv_NSInterc & ".ª intercalar do " & Periodo.Designacao.ToLowerInvariant()}

                    Ret.Add(NovoMomentoPeriodo)

                    Nv_NSInterc += 1

                Next

            End If

            ' The two base rows exclude each other. The period row wins when MomentoBasePeriodo >
            ' 0, and the semester row is added only otherwise and only when the original argument
            ' was -9999. Both rows use DateTime.MinValue dates and no nested list, with keys
            ' "PERI#0" and "SEME#0".
            If IncluirMomentosBase AndAlso MomentoBasePeriodo > 0 Then
                Ret.Add(New DTOMomentoAvalIntercalar(
                    If(ParaImportacaoPropostas, MomentoBasePeriodo, 0),
                    "PERI#0",
                    MomentoBasePeriodo,
                    0,
                    MomentoBasePeriodoDescricao,
                    System.DateTime.MinValue,
                    System.DateTime.MinValue,
                    False,
                    False,
                    False,
                    True,
                    False,
                    False,
                    Nothing))
            ElseIf IncluirMomentosBase AndAlso AUX_MomentoBaseSemestre = -9999 Then
                ' The first argument may already be the id found among the configurable periods,
                ' while the fourth argument keeps the original value.
                Ret.Add(New DTOMomentoAvalIntercalar(
                    If(ParaImportacaoPropostas, MomentoBaseSemestre, 0),
                    "SEME#0",
                    0,
                    AUX_MomentoBaseSemestre,
                    MomentoBaseSemestreDescricao,
                    System.DateTime.MinValue,
                    System.DateTime.MinValue,
                    False, False, False, False, True, False, Nothing))
            End If

            Return Ret

        End Function

        ''' <summary>
        ''' Builds one entry per period from 1 to MomentoBasePeriodo, using the caller's date rules.
        ''' For 0 or a negative value the loop never runs and the list is empty. Because the date
        ''' and flag variables live outside the loop, numbers above 3 repeat the period-3 dates and
        ''' flags. Entries have first argument 0 and no nested list.
        ''' </summary>
        Private Function GetListaMomentosAval_MomentoPeriodo(MomentoBasePeriodo As Integer, config As ConfigTurmaAvaliacao) As List(Of DTOMomentoAvalIntercalar)
            'O intercalar do semestre de base
            Dim Ret As New List(Of DTOMomentoAvalIntercalar)

            Dim AVINicio, AVIFim As DateTime
            AVINicio = System.DateTime.MinValue
            AVIFim = System.DateTime.MinValue

            Dim ParaPublicar = False
            Dim ParaBloquear = False

            For nPeriodo = 1 To MomentoBasePeriodo

                Select Case nPeriodo
                    Case 1
                        AVINicio = config.Inicio1P.Date
                        AVIFim = config.Intercalar1P.Date
                        ParaPublicar = config.PublicarSintesesIntercalares1P
                        ParaBloquear = config.BloquearSinteses1PIntercalar
                    Case 2
                        AVINicio = DateAdd(DateInterval.Day, 1, config.Intercalar1P).Date
                        AVIFim = config.Intercalar2P.Date
                        ParaPublicar = config.PublicarSintesesIntercalares2P
                        ParaBloquear = config.BloquearSinteses2PIntercalar
                    Case 3
                        AVINicio = DateAdd(DateInterval.Day, 1, config.Intercalar2P).Date
                        AVIFim = config.Intercalar3P.Date
                        ParaPublicar = config.PublicarSintesesIntercalares3P
                        ParaBloquear = config.BloquearSinteses3PIntercalar
                End Select

                Ret.Add(New DTOMomentoAvalIntercalar(
                    0,
                    "PERI#" & nPeriodo,
                    nPeriodo,
                    0,
                    nPeriodo & ".º Intercalar",
                    AVINicio, AVIFim,
                    True, ParaPublicar, ParaBloquear, False, False, True, Nothing))

            Next

            Return Ret
        End Function

        ''' <summary>
        ''' Lists intercalar periods whose base id is at most MomentoBaseSemestre, sorted by start.
        ''' Publish and lock come from configPubBloq and descriptions from
        ''' DesignacaoExtensaIntercalarCurta. The comparison is numeric on ids, so intercalars
        ''' attached to any lower base id are included too.
        ''' </summary>
        Private Function GetListaMomentosAval_MomentoSemestre(MomentoBaseSemestre As Integer, DataInicioSemestre As Date, config As ConfigTurmaAvaliacaoSemestres, configPubBloq As Dictionary(Of Integer, ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)) As List(Of DTOMomentoAvalIntercalar)
            'Os intercalares dos semestres posteriores
            Dim Ret As New List(Of DTOMomentoAvalIntercalar)

            Dim Nv_NSInterc = 1
            For Each Periodo In config.Periodos.FindAll(Function(x) x.IdOrganizacaoPeriodoBase <= MomentoBaseSemestre AndAlso
                                                                                                    x.Intercalar) _
                                                       .OrderBy(Function(x) x.Inicio)

                Dim FKMOmentoPeriodo = Periodo.Id

                Dim nConfigPeriodo = configPubBloq.Try(FKMOmentoPeriodo, Nothing)

                Dim PublicarP = False
                Dim BloquearP = False

                If nConfigPeriodo IsNot Nothing Then
                    PublicarP = nConfigPeriodo.PublicarSinteses
                    BloquearP = nConfigPeriodo.BloquearSinteses
                End If

                Dim periodoDescricao = Periodo.DesignacaoExtensaIntercalarCurta
                Dim periodoInicio = Periodo.Inicio.Date
                ' A period whose start equals the default placeholder takes DataInicioSemestre
                ' instead, so it begins with the base semester.
                If periodoInicio = (New Date(1900, 1, 1)).Date Then periodoInicio = DataInicioSemestre

                ' The fourth argument is each period's own base id rather than
                ' MomentoBaseSemestre, so entries from earlier semesters keep their own base.
                Ret.Add(New DTOMomentoAvalIntercalar(
                    FKMOmentoPeriodo,
                    "SEME#" & FKMOmentoPeriodo, 0,
                    Periodo.IdOrganizacaoPeriodoBase, 'Id_SemestresIntercalaresTurma,
                    periodoDescricao, 'DescricaoIntercalar,
                    periodoInicio, Periodo.Fim.Date, 'periodoFim,
                    Periodo.Ativo, 'Ativo,
                    PublicarP, BloquearP, False, False, Periodo.Intercalar, Nothing))
                Nv_NSInterc += 1
            Next

            Return Ret
        End Function

        ''' <summary>
        ''' Returns one DTO per element of LFKLinhaMatricula, in list order, including lines with no
        ''' saved synthesis. Those lines get key 0, empty texts and absence totals recounted for
        ''' DataInicio to DataTermo.
        ''' </summary>
        Public Function GetSinteseIntercalarProfessor(FKMomentoIntercalar As String, LFKLinhaMatricula As List(Of Integer), DataInicio As DateTime, DataTermo As DateTime) As List(Of DTOSinteseIntercalar)

            Dim Ret As New List(Of DTOSinteseIntercalar)

            'Obter as Sinteses Intercalares
            Dim SQLStr = "SELECT " & ProfessorSinteseIntercalar.Pk_ProfessorSinteseIntercalarColumn.QualifiedName & ", " & ProfessorSinteseIntercalar.DificuldadeColumn.QualifiedName & ", " & ProfessorSinteseIntercalar.EstrategiaColumn.QualifiedName & ", "
            SQLStr &= ProfessorSinteseIntercalar.ObservacoesColumn.QualifiedName & ", " & ProfessorSinteseIntercalar.ModifiedOnColumn.QualifiedName & ", " & ProfessorSinteseIntercalar.Fk_LinhaMatriculaColumn.QualifiedName & " "
            SQLStr &= "FROM " & Tables.ProfessorSinteseIntercalar & " "
            ' Only the moment key is bound as a parameter; the enrolment ids are written into the
            ' text by UtilService.BuildIN, and soft-deleted rows are excluded.
            SQLStr &= "WHERE (" & ProfessorSinteseIntercalar.Fk_SinteseIntercalarMomentoColumn.QualifiedName & " = @FKMomentoIntercalar) AND " &
                   "(" & ProfessorSinteseIntercalar.Fk_LinhaMatriculaColumn.QualifiedName & " IN " & UtilService.BuildIN(LFKLinhaMatricula, "") & ") AND " &
                   "(DeletedOn IS NULL) "

            Dim dt = SQL.Q(BdItem.DB, SQLStr, SQL.Parameter("FKMomentoIntercalar", FKMomentoIntercalar))

            For Each FKLinhaMatricula In LFKLinhaMatricula
                ' A single query serves all lines, and its rows are split in memory per line. When
                ' several rows match one line, only the first is used.
                Dim RowsLinhaMatricula = dt.Select("FK_LinhaMatricula = " & FKLinhaMatricula)

                ' The DTO starts with key 0 and empty texts, so a line without a saved row still
                ' produces an entry.
                Dim _NewDtoSint = New DTOSinteseIntercalar(0, FKLinhaMatricula, "", "", "", New List(Of DTOSinteseIntercalarFalta), "")

                If RowsLinhaMatricula Is Nothing OrElse RowsLinhaMatricula.Count = 0 Then
                Else

                    _NewDtoSint._PKSinteseIntercalar = RowsLinhaMatricula(0).Try("Pk_ProfessorSinteseIntercalar", 0)
                    _NewDtoSint._Dificuldade = RowsLinhaMatricula(0).Try("Dificuldade", "")
                    _NewDtoSint._Estrategia = RowsLinhaMatricula(0).Try("Estrategia", "")
                    _NewDtoSint._Observacoes = RowsLinhaMatricula(0).Try("Observacoes", "")
                    ' A row without ModifiedOn gets a fixed default timestamp, which
                    ' To_ddmmyyyyhhmmss then formats as text.
                    _NewDtoSint._UltimaGravacao = RowsLinhaMatricula(0).Try("ModifiedOn", New DateTime(1900, 1, 1, 0, 0, 0)).To_ddmmyyyyhhmmss

                End If

                ' Absences are loaded only after the synthesis key is known, because that key
                ' decides between stored rows and a live recount.
                _NewDtoSint._RegistoFaltas = GetSinteseIntercalarFaltas(_NewDtoSint._PKSinteseIntercalar, FKLinhaMatricula, DataInicio, DataTermo)

                Ret.Add(_NewDtoSint)

            Next

            Return Ret

        End Function

        ''' <summary>
        ''' Key 0 means nothing is saved yet, so totals are recounted from the raw absence records
        ''' for this one line between the two dates. Otherwise the absence rows saved with the
        ''' synthesis are returned, with their stored totals and the type letter joined from
        ''' TipoFaltum.
        ''' </summary>
        Private Function GetSinteseIntercalarFaltas(FKSinteseIntercalar As Integer, FKLinhaMatricula As Integer, DataInicio As DateTime, DataTermo As DateTime) As List(Of DTOSinteseIntercalarFalta)

            Dim Ret As New List(Of DTOSinteseIntercalarFalta)

            If FKSinteseIntercalar = 0 Then

                Dim DicFaltasLMIntercalar As Dictionary(Of Integer, List(Of DTOSinteseIntercalarFalta)) = GenerateTotalFaltasIntercalares(DataInicio.Date, DataTermo.Date, {FKLinhaMatricula}.ToList)
                ' GenerateTotalFaltasIntercalares adds an entry for every requested line, so this
                ' yields the four I/M/D/J rows even when every count is zero.
                If DicFaltasLMIntercalar.ContainsKey(FKLinhaMatricula) Then Ret = DicFaltasLMIntercalar(FKLinhaMatricula)

            Else

                Dim SQLFaltas = "SELECT " & ProfessorSinteseFaltaIntercalar.Pk_ProfessorSinteseFaltaIntercalarColumn.QualifiedName & ", " & ProfessorSinteseFaltaIntercalar.Fk_TipoFaltaColumn.QualifiedName & ", " & ProfessorSinteseFaltaIntercalar.TotalDiasColumn.QualifiedName & ", "
                SQLFaltas &= ProfessorSinteseFaltaIntercalar.TotalHorasColumn.QualifiedName & ", " & TipoFaltum.LetraColumn.QualifiedName & " "
                SQLFaltas &= "FROM " & Tables.ProfessorSinteseFaltaIntercalar & " INNER JOIN "
                SQLFaltas &= Tables.TipoFaltum & " ON " & ProfessorSinteseFaltaIntercalar.Fk_TipoFaltaColumn.QualifiedName & " = " & TipoFaltum.Pk_TipoFaltaColumn.QualifiedName & " "
                SQLFaltas &= "WHERE (" & ProfessorSinteseFaltaIntercalar.Fk_ProfessorSinteseIntercalarColumn.QualifiedName & " = @FKSinteseIntercalar) AND (" & ProfessorSinteseFaltaIntercalar.DeletedOnColumn.QualifiedName & " IS NULL) "

                Dim dt = SQL.Q(BdItem.DB, SQLFaltas, SQL.Parameter("FKSinteseIntercalar", FKSinteseIntercalar))

                For Each RowFalta As DataRow In dt.Rows
                    Ret.Add(New DTOSinteseIntercalarFalta(
                        RowFalta.Try("Pk_ProfessorSinteseFaltaIntercalar", 0),
                        RowFalta.Try("Fk_TipoFalta", 0),
                        RowFalta.Try("Letra", ""),
                        RowFalta.Try("TotalDias", 0.0),
                        RowFalta.Try("TotalHoras", 0.0)
                        ))
                Next

            End If

            Return Ret

        End Function

        ''' <summary>
        ''' The synthesis row is saved first, and its absences are then saved with the key the
        ''' entity holds after Save. This lets the absence rows point at the synthesis even when
        ''' Dto._PKSinteseIntercalar was 0.
        ''' </summary>
        Public Sub SaveSinteseIntercalar(Dto As DTOSinteseIntercalar, FKLinhaMatricula As Integer, FKMomentoAvaliacao As String, RecalculouFaltas As Boolean, UtilizadorLOG As String)

            Dim NewB = New DAL.ProfessorSinteseIntercalar(Dto._PKSinteseIntercalar)
            NewB.Fk_SinteseIntercalarMomento = FKMomentoAvaliacao
            NewB.Fk_LinhaMatricula = FKLinhaMatricula
            NewB.Dificuldade = Dto._Dificuldade
            NewB.Estrategia = Dto._Estrategia
            NewB.Observacoes = Dto._Observacoes
            NewB.Save(UtilizadorLOG)

            SaveSinteseIntercalarFaltas(NewB.Pk_ProfessorSinteseIntercalar, Dto._RegistoFaltas, RecalculouFaltas, UtilizadorLOG)

        End Sub

        Private Sub SaveSinteseIntercalarFaltas(FKSinteseIntecalar As Integer, Ldto As List(Of DTOSinteseIntercalarFalta), RecalculouFaltas As Boolean, UtilizadorLOG As String)

            ' On a recount, every existing absence row of the synthesis is soft-deleted first. The
            ' deleter text is prefixed and cut to 250 characters by Left.
            If RecalculouFaltas Then DeleteSinteseIntercalarFaltas(FKSinteseIntecalar, Left("RECALCULOU FALTAS - " & UtilizadorLOG, 250))

            For Each Dto In Ldto
                ' Resetting the key makes each DTO load a fresh entity instead of the rows just
                ' deleted. It also changes the caller's DTOs in place.
                If RecalculouFaltas Then Dto._PKSinteseIntercalarFalta = 0
                Dim NewF = New DAL.ProfessorSinteseFaltaIntercalar(Dto._PKSinteseIntercalarFalta)
                NewF.Fk_ProfessorSinteseIntercalar = FKSinteseIntecalar
                NewF.Fk_TipoFalta = Dto._FKTipoFalta
                NewF.TotalDias = Dto._TotalDias
                NewF.TotalHoras = Dto._TotalHoras
                NewF.Save(UtilizadorLOG)
            Next

        End Sub

        ''' <summary>
        ''' Soft-deletes the synthesis by setting DeletedOn and DeletedBy, then soft-deletes its
        ''' absences. A key that loads as IsNew returns without touching anything.
        ''' </summary>
        Private Sub DeleteSinteseIntercalar(FKSinteseIntercalar As Integer, UtilizadorLOG As String)

            Dim NewB = New DAL.ProfessorSinteseIntercalar(FKSinteseIntercalar)
            If NewB.IsNew Then Exit Sub
            NewB.DeletedOn = Date.Now
            NewB.DeletedBy = UtilizadorLOG
            NewB.Save(UtilizadorLOG)

            DeleteSinteseIntercalarFaltas(FKSinteseIntercalar, UtilizadorLOG)

        End Sub

        Private Sub DeleteSinteseIntercalarFaltas(FKSinteseIntercalar As Integer, UtilizadorLOG As String)

            ' Selects every absence row of the synthesis, including rows already marked deleted,
            ' and stamps each one with the current time and user.
            Dim SQLFaltas = "SELECT " & ProfessorSinteseFaltaIntercalar.Pk_ProfessorSinteseFaltaIntercalarColumn.QualifiedName & " "
            SQLFaltas &= "FROM " & Tables.ProfessorSinteseFaltaIntercalar & " "
            SQLFaltas &= "WHERE (" & ProfessorSinteseFaltaIntercalar.Fk_ProfessorSinteseIntercalarColumn.QualifiedName & " = @FKSinteseIntercalar)"
            Dim dt = SQL.Q(BdItem.DB, SQLFaltas, SQL.Parameter("FKSinteseIntercalar", FKSinteseIntercalar))

            For Each RowFalta As DataRow In dt.Rows
                Dim FKFalta = RowFalta.Try("Pk_ProfessorSinteseFaltaIntercalar", 0)
                Dim NewF = New DAL.ProfessorSinteseFaltaIntercalar(FKFalta)
                NewF.DeletedOn = Date.Now
                NewF.DeletedBy = UtilizadorLOG
                NewF.Save(UtilizadorLOG)
            Next

        End Sub

        ''' <summary>
        ''' Builds, for each distinct enrolment line, exactly four totals in the fixed order I, M,
        ''' D, J, with FKTipoFalta 1 to 4. Lines with no absences in the range still get four zero
        ''' rows. Counts are the number of TempoTipoFaltum rows, and hours are summed hour spans.
        ''' </summary>
        Public Function GenerateTotalFaltasIntercalares(DataInicio As DateTime, DataFim As DateTime, LIDLinhaMatricula As List(Of Integer)) As Dictionary(Of Integer, List(Of DTOSinteseIntercalarFalta))

            Dim Ret As New Dictionary(Of Integer, List(Of DTOSinteseIntercalarFalta))

            Dim UtilServ As New UtilService

            ' DATEDIFF(hh) counts hour boundaries crossed, and any time that is not exactly five
            ' characters after trimming becomes '00:00'. Example: 08:30 to 10:00 counts 2, 09:50
            ' to 10:10 counts 1, and a start stored as "9:00" becomes 00:00, so with a 10:00 end
            ' it counts 10.
            Dim SQLFaltas = "SELECT " & LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn.QualifiedName & ", " &
                TipoFaltum.LetraColumn.QualifiedName & ", " &
                " COUNT(" & TempoTipoFaltum.Pk_TempoTipoFaltaColumn.QualifiedName & ") AS TotalFaltas, " &
                "SUM(DATEDIFF(hh, " &
                "case when (len(RTRIM(LTRIM(" & TempoTipoFaltum.Columns.HoraInicio & "))) <> 5) then '00:00' else " & TempoTipoFaltum.Columns.HoraInicio & " end, " &
                "case when (len(RTRIM(LTRIM(" & TempoTipoFaltum.Columns.HoraTermo & "))) <> 5) then '00:00' else " & TempoTipoFaltum.Columns.HoraTermo & " end)) AS TotalFaltasHoras "
            SQLFaltas &= "FROM " & Tables.LinhaMatriculaFaltum & " INNER JOIN "
            SQLFaltas &= Tables.TempoTipoFaltum & " ON " & LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn.QualifiedName & " = " & TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn.QualifiedName & " INNER JOIN "
            SQLFaltas &= Tables.TipoFaltum & " ON " & TempoTipoFaltum.Fk_TipoFaltaColumn.QualifiedName & " = " & TipoFaltum.Pk_TipoFaltaColumn.QualifiedName & " "
            ' DataFalta is compared through UtilServ.SQLIsBetweenParam, with both bounds passed as
            ' date-only parameters. Grouping by line and letter gives at most one row per letter
            ' per line.
            SQLFaltas &= "WHERE (" & UtilServ.SQLIsBetweenParam(LinhaMatriculaFaltum.DataFaltaColumn.QualifiedName, "@DataInicio", "@DataFim") & ") AND " &
                "(" & LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn.QualifiedName & " IN " & UtilService.BuildIN(LIDLinhaMatricula, "") & ") "
            SQLFaltas &= "GROUP BY " & LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn.QualifiedName & ", " & TipoFaltum.LetraColumn.QualifiedName & " "

            Dim dt = SQL.Q(BdItem.DB, SQLFaltas, SQL.Parameter("DataInicio", DataInicio.Date), SQL.Parameter("DataFim", DataFim.Date))

            ' Distinct drops repeated ids, so each line appears once in the dictionary.
            For Each _IDLM In LIDLinhaMatricula.Distinct.ToList
                If Ret.ContainsKey(_IDLM) Then Continue For

                Dim nSobreTotalMat As Integer = 0
                Dim nTotalFaltasJ As Integer = 0
                Dim nTotalFaltasD As Integer = 0
                Dim nTotalFaltasM As Integer = 0
                Dim nSobreTotalMat_Horas As Double = 0.0
                Dim nTotalFaltasJ_Horas As Double = 0.0
                Dim nTotalFaltasD_Horas As Double = 0.0
                Dim nTotalFaltasM_Horas As Double = 0.0

                Dim RowsLM = dt.Select("FK_LinhaMatricula = " & _IDLM)
                For Each R In RowsLM
                    Dim _TipoFalta = R.Try("Letra", "")

                    ' Rows with any letter other than I, M, D or J add to no total.
                    Select Case _TipoFalta
                        Case "I"
                            nSobreTotalMat += R.Try("TotalFaltas", 0)
                            nSobreTotalMat_Horas += R.Try("TotalFaltasHoras", 0)
                        Case "M"
                            nTotalFaltasM += R.Try("TotalFaltas", 0)
                            nTotalFaltasM_Horas += R.Try("TotalFaltasHoras", 0)
                        Case "D"
                            nTotalFaltasD += R.Try("TotalFaltas", 0)
                            nTotalFaltasD_Horas += R.Try("TotalFaltasHoras", 0)
                        Case "J"
                            nTotalFaltasJ += R.Try("TotalFaltas", 0)
                            nTotalFaltasJ_Horas += R.Try("TotalFaltasHoras", 0)
                    End Select

                Next

                Dim LFaltasLMIntercalar = New List(Of DTOSinteseIntercalarFalta)

                ' The type keys 1 to 4 and the letters are fixed here rather than read from
                ' TipoFaltum. Each row has key 0, matching the reset SaveSinteseIntercalarFaltas
                ' applies on a recount.
                LFaltasLMIntercalar.Add(New DTOSinteseIntercalarFalta(0, 1, "I", nSobreTotalMat, UtilService.Arredonda(nSobreTotalMat_Horas, 2)))
                LFaltasLMIntercalar.Add(New DTOSinteseIntercalarFalta(0, 2, "M", nTotalFaltasM, UtilService.Arredonda(nTotalFaltasM_Horas, 2)))
                LFaltasLMIntercalar.Add(New DTOSinteseIntercalarFalta(0, 3, "D", nTotalFaltasD, UtilService.Arredonda(nTotalFaltasD_Horas, 2)))
                LFaltasLMIntercalar.Add(New DTOSinteseIntercalarFalta(0, 4, "J", nTotalFaltasJ, UtilService.Arredonda(nTotalFaltasJ_Horas, 2)))

                Ret.Add(_IDLM, LFaltasLMIntercalar)

            Next

            Return Ret

        End Function

#End Region

#Region "Métodos Síntese GLOBAL Intercalar"

        ''' <summary>
        ''' Looks up the team's synthesis for one moment, enrolment, class and student. Without a
        ''' matching live row the key stays 0 and the texts stay empty, and the ratings fall back to
        ''' the school's qualitative items.
        ''' </summary>
        Public Function GetDadosSinteseGlobalIntercalar(FKMomentoAvaliacao As String, FKMatricula As Integer, FKAluno As Integer, FKTurma As Integer, IdEscola As Integer) As DTOSinteseGlobalIntercalar

            Dim _PK As Integer = 0
            Dim _Observacoes As String = ""
            Dim _UltimaGravacao = ""

            Dim SQLStr = "SELECT " & EquipaPedagSinteseIntercalar.Pk_EquipaPedagSinteseIntercalarColumn.QualifiedName & ", " & EquipaPedagSinteseIntercalar.ObservacoesColumn.QualifiedName & ", " & EquipaPedagSinteseIntercalar.ModifiedOnColumn.QualifiedName & " "
            SQLStr &= "FROM " & Tables.EquipaPedagSinteseIntercalar & " "
            SQLStr &= "WHERE (" & EquipaPedagSinteseIntercalar.Fk_SinteseIntercalarMomentoColumn.QualifiedName & " = @FKMomentoAvaliacao ) AND " &
                          "(" & EquipaPedagSinteseIntercalar.Fk_MatriculaColumn.QualifiedName & " = @FKMatricula) "
            SQLStr &= "AND (" & EquipaPedagSinteseIntercalar.Fk_TurmaColumn.QualifiedName & " = @FKTurma ) AND " &
                 "(" & EquipaPedagSinteseIntercalar.Fk_AlunoColumn.QualifiedName & " = @FKAluno) AND " &
                      "(" & EquipaPedagSinteseIntercalar.DeletedOnColumn.QualifiedName & " IS NULL) "

            Dim dt = SQL.Q(BdItem.DB, SQLStr, SQL.Parameter("FKMomentoAvaliacao", FKMomentoAvaliacao), SQL.Parameter("FKMatricula", FKMatricula), SQL.Parameter("FKTurma", FKTurma), SQL.Parameter("FKAluno", FKAluno))

            ' When several rows match, only the first returned is used.
            If dt.Rows.Count > 0 Then
                _PK = dt.Rows(0).Try("Pk_EquipaPedagSinteseIntercalar", 0)
                _Observacoes = dt.Rows(0).Try("Observacoes", "")
                _UltimaGravacao = dt.Rows(0).Try("ModifiedOn", New DateTime(1900, 1, 1, 0, 0, 0)).To_ddmmyyyyhhmmss
            End If

            Dim nvListQualitativa = GetAvaliacaoSinteseGlobalIntercalar(_PK, IdEscola)

            Return New DTOSinteseGlobalIntercalar(_PK, _Observacoes, nvListQualitativa, _UltimaGravacao)

        End Function

        ''' <summary>
        ''' Returns the saved ratings of a global synthesis or, when none exist, one unrated entry
        ''' per qualitative item of the school. The four constants 1 to 4 are passed into every DTO
        ''' as the type keys that SaveSinteseGlobal writes back.
        ''' </summary>
        Public Function GetAvaliacaoSinteseGlobalIntercalar(FKSinteseGlobal As Integer, IdEscola As Integer) As List(Of DTOAvaliacaoQualitativaIntercalar)

            Dim Ret As New List(Of DTOAvaliacaoQualitativaIntercalar)

            'Constantes 
            Dim R_NaoRevela As Integer = 1
            Dim R_RevelaPorVezes As Integer = 2
            Dim R_Revela As Integer = 3
            Dim R_NaoObservado As Integer = 4

            ' The left join keeps ratings whose type does not resolve; their Tipo reads as 0, so
            ' no flag is set.
            Dim appDT As System.Data.DataSet = DB.Select(EquipaPedagSinteseAvalIntercalar.Pk_EquipaPedagSinteseAvalIntercalarColumn.QualifiedName,
                                                  EquipaPedagSinteseAvalIntercalar.Fk_AvaliacaoQualitativaColumn.QualifiedName,
                                                  AvaliacaoQualitativa.DescricaoColumn.QualifiedName,
                                                  EquipaPedagSinteseAvalIntercalar.Fk_TipoAvaliacaoQualitativaColumn.QualifiedName,
                                                  TipoAvaliacaoQualitativa.TipoColumn.QualifiedName) _
                                            .From(EquipaPedagSinteseAvalIntercalar.Schema) _
                                            .InnerJoin(AvaliacaoQualitativa.Pk_AvaliacaoQualitativaColumn, EquipaPedagSinteseAvalIntercalar.Fk_AvaliacaoQualitativaColumn) _
                                            .LeftOuterJoin(TipoAvaliacaoQualitativa.Pk_TipoAvaliacaoQualitativaColumn, EquipaPedagSinteseAvalIntercalar.Fk_TipoAvaliacaoQualitativaColumn) _
                                            .Where(EquipaPedagSinteseAvalIntercalar.Columns.Fk_EquipaPedagSinteseIntercalar).IsEqualTo(FKSinteseGlobal) _
                                            .OrderAsc(AvaliacaoQualitativa.TipoColumn.QualifiedName) _
                                            .ExecuteDataSet

            For Each R As DataRow In appDT.Tables(0).Rows
                Dim _NR As Boolean = False
                Dim _RP As Boolean = False
                Dim _R As Boolean = False
                Dim _NO As Boolean = False
                ' Tipo values 1 to 4 each set one flag, in the same numbering as the constants
                ' above.
                Select Case R.Try("Tipo", 0)
                    Case 1 : _NR = True : Exit Select
                    Case 2 : _RP = True : Exit Select
                    Case 3 : _R = True : Exit Select
                    Case 4 : _NO = True : Exit Select
                End Select

                Ret.Add(New DTOAvaliacaoQualitativaIntercalar(
                    R.Try("Pk_EquipaPedagSinteseAvalIntercalar", 0), R.Try("Fk_AvaliacaoQualitativa", 0), R.Try("Descricao", ""),
                    _NR, _RP, _R, _NO, R_NaoRevela, R_RevelaPorVezes, R_Revela, R_NaoObservado))
            Next

            ' An empty result also covers FKSinteseGlobal = 0. A student with no saved synthesis
            ' then gets the school's items ordered by Tipo, each with key 0 and all flags False.
            If Ret.Count = 0 Then
                appDT = DB.Select().From(AvaliacaoQualitativa.Schema) _
                    .Where(AvaliacaoQualitativa.Columns.Fk_Escola).IsEqualTo(IdEscola) _
                    .OrderAsc(AvaliacaoQualitativa.Columns.Tipo) _
                    .ExecuteDataSet

                For Each R As DataRow In appDT.Tables(0).Rows
                    Ret.Add(New DTOAvaliacaoQualitativaIntercalar(
                    0, R.Try("Pk_AvaliacaoQualitativa", 0), R.Try("Descricao", ""),
                    False, False, False, False, R_NaoRevela, R_RevelaPorVezes, R_Revela, R_NaoObservado))
                Next
            End If

            Return Ret

        End Function

        ''' <summary>
        ''' The parent synthesis is saved first so that each rating row can reference its key. Each
        ''' rating is then saved with its qualitative item, the item description and the chosen
        ''' type, with the type stored both as a key and as text.
        ''' </summary>
        Public Sub SaveSinteseGlobal(PKSinteseGlobal As Integer, Lista As List(Of DTOAvaliacaoQualitativaIntercalar), IDAluno As Integer, IDTurma As Integer, IDMatricula As Integer, FKMomentoAvaliacao As String, Observacoes As String, UtilizadorLOG As String)

            Dim _FKSinteseIntercalarGLOBAL = GravaEDaPkEquipaPedagSinteseIntercalar(PKSinteseGlobal, IDAluno, IDTurma, IDMatricula, FKMomentoAvaliacao, Observacoes, UtilizadorLOG)

            For Each RegistoAQEGlobal In Lista

                Dim NewSinteseAV_AQ = New EquipaPedagSinteseAvalIntercalar(RegistoAQEGlobal._PKEquipaPedagogicaSinteseAvaliacao)
                Dim FKTipoAQ As Integer = 0
                Dim DescrTipoAQ As String = ""
                ' Select Case True takes the first true flag in the order: not revealed, revealed
                ' at times, revealed, not observed. If no flag is set, the type key stays 0 and
                ' the description stays empty.
                Select Case True
                    Case RegistoAQEGlobal._NaoRevela
                        FKTipoAQ = RegistoAQEGlobal._FKNaoRevela
                        DescrTipoAQ = "Não revela"
                    Case RegistoAQEGlobal._RevelaPorVezes
                        FKTipoAQ = RegistoAQEGlobal._FKRevelaPorVezes
                        DescrTipoAQ = "Revela por vezes"
                    Case RegistoAQEGlobal._Revela
                        FKTipoAQ = RegistoAQEGlobal._FKRevela
                        DescrTipoAQ = "Revela"
                    Case RegistoAQEGlobal._NaoObservado
                        FKTipoAQ = RegistoAQEGlobal._FKNaoObservado
                        DescrTipoAQ = "Não observado"
                End Select
                NewSinteseAV_AQ.Fk_EquipaPedagSinteseIntercalar = _FKSinteseIntercalarGLOBAL

                NewSinteseAV_AQ.Fk_AvaliacaoQualitativa = RegistoAQEGlobal._FKAvaliacaoQualitativa
                NewSinteseAV_AQ.DescrAvaliacaoQualitativa = RegistoAQEGlobal._Descricao
                NewSinteseAV_AQ.Fk_TipoAvaliacaoQualitativa = FKTipoAQ
                NewSinteseAV_AQ.DescrTipoAvaliacaoQualitativa = DescrTipoAQ
                NewSinteseAV_AQ.Save(UtilizadorLOG)
            Next

        End Sub

        ''' <summary>
        ''' Creates or updates the team synthesis header and returns the key the entity holds after
        ''' Save; SaveSinteseGlobal uses it as the parent of the rating rows.
        ''' </summary>
        Public Function GravaEDaPkEquipaPedagSinteseIntercalar(PKSinteseGlobal As Integer, IDAluno As Integer, IDTurma As Integer, IDMatricula As Integer, FKMomentoAvaliacao As String,
                                                               Observacoes As String,
                                                               UtilizadorLOG As String) As Integer

            Dim NewSinteseIntercalar = New EquipaPedagSinteseIntercalar(PKSinteseGlobal)
            NewSinteseIntercalar.Fk_SinteseIntercalarMomento = FKMomentoAvaliacao
            NewSinteseIntercalar.Fk_Matricula = IDMatricula
            NewSinteseIntercalar.Fk_Turma = IDTurma
            NewSinteseIntercalar.Fk_Aluno = IDAluno
            NewSinteseIntercalar.Observacoes = Observacoes
            NewSinteseIntercalar.Save(UtilizadorLOG)

            Return NewSinteseIntercalar.Pk_EquipaPedagSinteseIntercalar

        End Function

        ''' <summary>
        ''' Unlike the overload with dates, this returns only lines that have a live synthesis, in
        ''' query row order, with no absences and no last-save text.
        ''' </summary>
        Public Function GetSinteseIntercalarProfessor(FKMomentoIntercalar As String, LFKLinhaMatricula As List(Of Integer)) As List(Of DTOSinteseIntercalar)

            Dim Ret As New List(Of DTOSinteseIntercalar)

            Dim SQLStr = "SELECT " & ProfessorSinteseIntercalar.Pk_ProfessorSinteseIntercalarColumn.QualifiedName & ", " & ProfessorSinteseIntercalar.DificuldadeColumn.QualifiedName & ", " & ProfessorSinteseIntercalar.EstrategiaColumn.QualifiedName & ", "
            SQLStr &= ProfessorSinteseIntercalar.ObservacoesColumn.QualifiedName & ", " & ProfessorSinteseIntercalar.ModifiedOnColumn.QualifiedName & ", " & ProfessorSinteseIntercalar.Fk_LinhaMatriculaColumn.QualifiedName & " "
            SQLStr &= "FROM " & Tables.ProfessorSinteseIntercalar & " "
            SQLStr &= "WHERE (" & ProfessorSinteseIntercalar.Fk_SinteseIntercalarMomentoColumn.QualifiedName & " = @FKMomentoIntercalar) AND " &
                   "(" & ProfessorSinteseIntercalar.Fk_LinhaMatriculaColumn.QualifiedName & " IN " & UtilService.BuildIN(LFKLinhaMatricula, "") & ") AND " &
                   "(DeletedOn IS NULL) "

            Dim dt = SQL.Q(BdItem.DB, SQLStr, SQL.Parameter("FKMomentoIntercalar", FKMomentoIntercalar))

            ' A missing or empty result yields an empty list instead of one placeholder per
            ' requested line.
            If dt Is Nothing OrElse dt.Rows Is Nothing OrElse dt.Rows.Count = 0 Then Return Ret

            For Each r As DataRow In dt.Rows
                Dim newSint = New DTOSinteseIntercalar(0, 0, "", "", "", New List(Of DTOSinteseIntercalarFalta), "")

                newSint._FKLinhaMatricula = r.Try("FK_LinhaMatricula", 0)
                newSint._PKSinteseIntercalar = r.Try("Pk_ProfessorSinteseIntercalar", 0)
                newSint._Dificuldade = r.Try(ProfessorSinteseIntercalar.Columns.Dificuldade, "")
                newSint._Estrategia = r.Try(ProfessorSinteseIntercalar.Columns.Estrategia, "")
                newSint._Observacoes = r.Try(ProfessorSinteseIntercalar.Columns.Observacoes, "")

                Ret.Add(newSint)
            Next

            Return Ret

        End Function

#End Region

    End Class

End Namespace
