' Computes lesson and absence counts for one student enrolment in a term, and lists a class's
' absences with a suffix for each absence type. Most Da… entry points turn a period number into a
' date range from a six-entry list of term start and end dates, check the class level, then call a
' Get… helper for the lesson counts and a faltas service for the absence rows. The interim
' variants cut the range at a configured interim date, while the final variants can add up several
' terms. The helpers sum the stored planned and given counts for the enrolment and, when summaries
' are in use, replace the given count with a count of summary days for the whole class. Absence
' totals are sums of the Faltas column per Fk_TipoFalta, packed into DTOs.
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core

Namespace CadernetaDoAluno

''' <summary>
''' Holds no fields: every method creates its own services and entities on each call, so the methods
''' can be called in any order on any instance.
''' </summary>
Public Class AulasPrevistaEDadasIntercalaresCaderneta

  ''' <summary>
  ''' Builds the lesson and absence summary for one enrolment, discipline and option group in a
  ''' period. The date range comes from DaDatasLimiteMatriculaAluno over every period from the
  ''' requested one down to 1, and runs from the first returned date to the last. Planned lessons
  ''' come from the stored record for exactly this period, given lessons from class summaries or
  ''' that same record, and absences from one faltas query over the range.
  ''' </summary>
  Function DaPDAsEFaltasAlunoCaderneta(pkmatricula As Integer, pkDisciplina As Integer, periodo As Integer, pkGrupoOpcaoDisciplinar As Integer) As TalroZo.DALDTOs.DTOPDAFaltasAluno


    Dim uService As New TalroZo.EnsinoBasico.UtilService
    Dim matService As New TalroZo.EnsinoBasico.MatriculaService
    Dim fService As New TalroZo.EnsinoBasico.FaltasServiceNovoLayout

    Dim fPdas As New EnsinoBasico.ProfessorService

    ' The enrolment is loaded to reach its class, whose AnoLectivo is passed to the date-limit
    ' lookup and whose key is used for the summary count.
    Dim matricula As New GalmelioDal.DALENSINOBASICO.Matricula(pkmatricula)
    Dim turma As New GalmelioDal.DALENSINOBASICO.Turma(matricula.Fk_Turma)

    'verifica se a turma possui pdasPorDisciplina ou somente por turma
    Dim pdasPorDisciplina As Boolean = uService.VerificaSePDAsPorDisciplina(turma.Pk_Turma)

    ' Configuration is loaded by matching Fk_Escola to 1; only its UsaSumarios flag is read below.
    Dim conf As New GalmelioDal.DALENSINOBASICO.Configuracao(Configuracao.Columns.Fk_Escola, 1)

    Dim lTiposLinha As New List(Of Integer)

    Dim lDatas As List(Of DateTime)


    ' Collects period numbers in descending order, e.g. periodo 3 gives [3, 2, 1]; a periodo of 0
    ' or less leaves the list empty.
    For i = periodo To 1 Step -1

      lTiposLinha.Add(i)

    Next


    ' Basic-level enrolments use the overload without discipline and option group; other
    ' enrolments pass both, so their limits are tied to that discipline.
    If matService.IsBasico(pkmatricula) Then
      lDatas = uService.DaDatasLimiteMatriculaAluno(pkmatricula, lTiposLinha, turma.AnoLectivo, True, False)
    Else
      lDatas = uService.DaDatasLimiteMatriculaAluno(pkmatricula, pkDisciplina, lTiposLinha, turma.AnoLectivo, True,
                                                    pkGrupoOpcaoDisciplinar, False)

    End If


    ' The range bounds are taken with First and Last, so the returned list must not be empty or
    ' First throws; with a single date both bounds are the same day.
    Dim dInicio As DateTime = lDatas.First
    Dim dTermo As DateTime = lDatas.Last

    'inicializar as variaveis
    Dim aulasDadas As Integer = 0
    Dim aulasPrevistas As Integer = 0

    ' The enrolment line for this discipline and option group supplies the Fk_OfertaTurno that is
    ' sent back in the DTO.
    Dim idlmAluno As Integer = matService.DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(pkmatricula, pkDisciplina, pkGrupoOpcaoDisciplinar)

    'se tiver nível de ensino basico ele irá ter uma o tipo de linha preenchida para a linhaMatriculaAlunoDisciplia
    Dim tipoLinhaAluno As Integer = New LinhaMatricula(idlmAluno).Fk_OfertaTurno

    'Verificando se a escola usa sumarios
    Dim usaSumario As Boolean = conf.UsaSumarios

    'carregamento das faltas em momentosModalidade especial
    Dim dtFaltas As DataTable

    ' Absences are loaded once for the whole range and split by type further down.
    dtFaltas = fService.DaNumeroDiasFaltasPrePriCiclo(pkmatricula, dInicio, dTermo, False)

    ' Reads the single stored planned/given record for this enrolment and exactly this period, not
    ' the earlier periods listed in lTiposLinha.
    Dim prevdadas As PrevistasDadasPrePriCiclo = DB.Select().From(PrevistasDadasPrePriCiclo.Schema) _
      .Where(PrevistasDadasPrePriCiclo.Columns.Fk_Matricula).IsEqualTo(pkmatricula) _
      .And(PrevistasDadasPrePriCiclo.Columns.Periodo).IsEqualTo(periodo).ExecuteSingle(Of PrevistasDadasPrePriCiclo)

    ' When no record exists, a blank one is used so the property reads below do not dereference
    ' Nothing.
    If prevdadas Is Nothing Then
      prevdadas = New PrevistasDadasPrePriCiclo
    End If

    aulasPrevistas = prevdadas.AulasPrevistas


    'Preenchendo as aulas dadas
    If usaSumario Then
      ' With summaries enabled, given lessons are counted from the summary days of the whole class
      ' over the range instead of being taken from the stored record.
      aulasDadas = New PDAsService().DaNumeroDiasSumariosPrePriCiclo(matricula.Fk_Turma, dInicio, dTermo)
    Else
      aulasDadas = prevdadas.AulasDadas
    End If


    ' Sums the Faltas column per type: type 4 rows go into faltasProf, type 1 into faltasAlunofus
    ' and type 3 into faltasAlunopar; a type with no rows sums to 0.
    Dim faltasProf As Integer = (From x In dtFaltas.Select("FK_TipoFalta = 4") Select CInt(x("Faltas"))).Sum

    Dim faltasAlunofus As Integer = (From x In dtFaltas.Select("FK_TipoFalta = 1") Select CInt(x("Faltas"))).Sum
    Dim faltasAlunopar As Integer = (From x In dtFaltas.Select("FK_TipoFalta = 3") Select CInt(x("Faltas"))).Sum

    Return New DTOPDAFaltasAluno(pkmatricula, aulasPrevistas, aulasDadas, faltasProf, faltasAlunofus, faltasAlunopar,
                                 pkDisciplina, tipoLinhaAluno, pkGrupoOpcaoDisciplinar, False)


  End Function

  ''' <summary>
  ''' Returns one row per absence of any student in the class between the two dates, with student,
  ''' date, times, type, offer line and discipline, plus a TipoFalta text column that is filled with
  ''' a suffix for the absence type.
  ''' </summary>
  Public Function DaListaPksAlunosFaltaramDiaTemposLectivosDisciplinas(dataInicio As DateTime, dataTermo As DateTime, pkTurma As Integer, lPksDisciplina As List(Of Integer)) As DataTable
    Dim query As String

    ' The SubSonic builder produces only the SELECT with its joins; the WHERE clause is appended
    ' as text afterwards, so the dates and class key can be bound as named parameters.
    query = DB.Select(Matricula.Columns.Fk_Aluno & " AS Fk_Aluno",
                     MatriculaFaltum.Columns.DataFalta & " AS DataFalta",
                     MatriculaFaltum.Columns.HoraInicio & " AS HoraInicio",
                     MatriculaFaltum.Columns.HoraTermo & " AS HoraTermo",
                     MatriculaFaltum.Columns.Fk_TipoFalta & " AS Fk_Tipo ",
                     LinhaMatricula.Columns.Fk_OfertaTurno & " AS Fk_OfertaTurno",
                     MatrizCurricular.Columns.Fk_Disciplina & " AS Fk_Disciplina",
                     " CAST('' AS VARCHAR(10)) AS TipoFalta ") _
      .From(MatriculaFaltum.Schema) _
      .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn) _
      .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
      .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
      .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
      .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
      .BuildSqlStatement
    ' BETWEEN includes both end dates, and the class filter is on the enrolment's Fk_Turma, so
    ' every student enrolled in that class is covered.
    query &= " WHERE " & MatriculaFaltum.Columns.DataFalta & " BETWEEN @dataInicio AND  @dataTermo  AND " _
           & Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma "

    ' The discipline filter is added only when the class is not flagged Pre; Pre classes get
    ' absences for every discipline. The dictionary must hold the Pre key or the indexer throws.
    If Not New TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(pkTurma)(NivelEnsino.Pre) Then
      query &= " AND " & MatrizCurricular.Columns.Fk_Disciplina & " IN " &
             GLOBAL_.UtilService.BuildIN(lPksDisciplina, "")
    End If

    Dim dt As DataTable

    ' The three values are bound by name and run against the Basico provider; the discipline IN
    ' list is put into the query text by BuildIN.
    dt = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query,
               SQL.Parameter(Of Date)("dataInicio", dataInicio.Date),
               SQL.Parameter(Of Date)("dataTermo", dataTermo.Date),
               SQL.Parameter(Of Integer)("pkTurma", pkTurma))

    ' The result columns are made writable so that TipoFalta can be assigned in the loop.
    dt.ColumnsAsReadOnly(False)

    ' Type 1 adds (F), type 2 adds (1/2), type 3 adds (A) and type 4 adds (S); a missing type,
    ' read as the default 0, or any other value leaves the suffix empty. For example, Fk_Tipo 3
    ' turns the empty TipoFalta into (A).
    For Each dr As DataRow In dt.Rows
      Dim tpFalta As Int32 = dr.Try("Fk_Tipo", 0)
      Dim gopSigla As String = ""
      Select Case tpFalta.ToString()
        Case "1"
          gopSigla = "(F)"
        Case "2"
          gopSigla = "(1/2)"
        Case "3"
          gopSigla = "(A)"
        Case "4"
          gopSigla = "(S)"
      End Select

      dr("TipoFalta") = dr.Try("TipoFalta") + gopSigla
      ' AcceptChanges puts each edited row back in the Unchanged state, so the returned table
      ' carries no pending edits.
      dr.AcceptChanges()
    Next

    Return dt

  End Function

  ''' <summary>
  ''' Interim counts for one enrolment through the daily-summary services. The period chooses a
  ''' start and an end from lDatasPeriodos, and the end is replaced by the configured interim date
  ''' for that period when one is set. For classes flagged Pre or PriCiclo, counts come from the
  ''' interim stored table and the daily absence query; any other class gets a DTO of zeros.
  ''' </summary>
  Function DaAulasEFaltasAlunoIntercalarSumariosDiarios(pkMatricula As Integer, pkDisciplina As Integer, pkOfertaTurno As Integer, periodo As Integer, usaSumarios As Boolean, lDatasPeriodos As List(Of DateTime), anoLectivo As Integer) As TalroZo.DALDTOs.DTOAulasEFaltasAluno


    Dim pkTurma As Integer = New GalmelioDal.DALENSINOBASICO.Matricula(pkMatricula).Fk_Turma


    Dim dataTermo As String = ""

    'devo verificar antes se existe intercalar… caso tenha intercalar, as aulas previstas devem parar na data do último período da intercalar. Se não houver intercalares, prossiga com as regras abaixo:


    Dim bll As New CadernetaDoAluno.BusinessLayer.SintesesConfigsBll(pkTurma, anoLectivo)
    ' The settings carry one interim date per period as text; when that text is not empty it
    ' replaces the period end below.
    Dim configs As DtoConfiguracoesSintesesCaderneta = bll.GetDto


    'Verificando se o período é o primeiro ou o segundo ou o terceiro
    Dim dataInicio As DateTime
    Dim dataTermop As DateTime


    ' lDatasPeriodos holds start/end pairs: period p uses indexes 2p-2 and 2p-1, e.g. period 2
    ' reads indexes 2 and 3, so period 3 needs six entries. Any other period leaves both dates at
    ' their default value and dataTermo empty.
    Select Case periodo
      Case 1
        dataInicio = lDatasPeriodos(0)
        dataTermop = lDatasPeriodos(1)
        dataTermo = configs.Data1PeriodoIntercalar
      Case 2
        dataInicio = lDatasPeriodos(2)
        dataTermop = lDatasPeriodos(3)
        dataTermo = configs.Data2PeriodoIntercalar
      Case 3
        dataInicio = lDatasPeriodos(4)
        dataTermop = lDatasPeriodos(5)
        dataTermo = configs.Data3PeriodoIntercalar
    End Select

    Dim lVerNiv As Dictionary(Of NivelEnsino, Boolean) = New TurmaServiceNovoLayout() _
                                                         .VerificaAnoTurmaPelaTurma(pkTurma)

    ' Counts are computed only for classes flagged Pre or PriCiclo; both keys must be present in
    ' the dictionary or the indexer throws.
    Dim IsValid As Boolean = lVerNiv(NivelEnsino.Pre) Or lVerNiv(NivelEnsino.PriCiclo)

    Dim lAulasDadasEPrevistas As New List(Of Integer)
    Dim dtFaltasDadasEPrevistas As New DataTable

    ' The end is normalised to short-date text, preferring the interim date. It is converted back
    ' when passed to Date parameters, so the text must parse in the current culture.
    dataTermo = If(dataTermo <> "", GLOBAL_.UtilService.CDateMinha(dataTermo).ToShortDateString,
                   GLOBAL_.UtilService.CDateMinha(dataTermop.ToShortDateString).ToShortDateString)

    If IsValid Then
      ' The period is passed as a one-element list, so the helper sums only this period's interim
      ' rows.
      lAulasDadasEPrevistas = GetAulasDiariasPrevistasEDadasAlunoPrePriCicloIntercalar(pkMatricula, pkTurma, dataInicio,
                                                                                       dataTermo, New List(Of Integer) _
                                                                                      (New Integer() {periodo}), usaSumarios)
      ' The daily absence query takes a list of enrolments; here it holds just this one, over the
      ' same start and interim-cut end.
      dtFaltasDadasEPrevistas = New ProfessoresService().DaNumeroDiasFaltasDiariasPrePriCiclo _
               (New List(Of Integer)(New Integer() {pkMatricula}), dataInicio, dataTermo, True)
    End If

    Dim aulasPrevistas As Integer = 0
    Dim aulasDadas As Integer = 0

    Dim faltasAlunoFalta As Integer = 0
    Dim faltasAlunos As Integer = 0

    If IsValid Then
      aulasPrevistas = lAulasDadasEPrevistas(0)
      aulasDadas = lAulasDadasEPrevistas(1)

      ' Type 1 rows feed faltasAlunoFalta and type 4 rows feed faltasAlunos; the DTO takes
      ' faltasAlunos before faltasAlunoFalta.
      faltasAlunoFalta = (From x In dtFaltasDadasEPrevistas.Select("Fk_TipoFalta = 1") Select x.Try("Faltas", 0)).Sum
      faltasAlunos = (From x In dtFaltasDadasEPrevistas.Select("Fk_TipoFalta = 4") Select x.Try("Faltas", 0)).Sum

    End If

    Return New DTOAulasEFaltasAluno(aulasPrevistas, aulasDadas, faltasAlunos, faltasAlunoFalta)

  End Function

  ''' <summary>
  ''' Sums the stored planned and given interim lessons for the enrolment over the listed periods. A
  ''' SUM query without grouping yields a single row, whose values are read with a fallback of 0.
  ''' When summaries are used, the given count is replaced by daily summary days for the whole class
  ''' between the dates. Returns [planned, given] in that order, which callers read by index.
  ''' </summary>
  Public Function GetAulasDiariasPrevistasEDadasAlunoPrePriCicloIntercalar(pkMatricula As Integer, pkTurma As Integer,
                                                                           dataInicio As Date, dataTermo As Date,
                                                                           lperiodos As List(Of Integer),
                                                                           usaSumarios As Boolean) _
    As List(Of Integer)


    Dim dt = DB.Select(New Aggregate(PrevistasDadasPrePriCicloIntercalare.Columns.AulasPrevistas, "AulasPrevistas",
                                      AggregateFunction.Sum),
                        New Aggregate(PrevistasDadasPrePriCicloIntercalare.Columns.AulasDadas, "AulasDadas",
                                      AggregateFunction.Sum)).From(PrevistasDadasPrePriCicloIntercalare.Schema) _
          .Where(PrevistasDadasPrePriCicloIntercalare.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
          .And(PrevistasDadasPrePriCicloIntercalare.Columns.Periodo).In(lperiodos).ExecuteDataSet.Tables(0)

    Dim AulasPrevistas As Integer = 0
    Dim aulasDadas As Integer = 0

    If dt.Rows.Count > 0 Then
      Dim util As New GLOBAL_.UtilService()
      AulasPrevistas = util.TryGetValue(Of Integer)(dt.Rows(0)("AulasPrevistas"), 0)
      aulasDadas = util.TryGetValue(Of Integer)(dt.Rows(0)("AulasDadas"), 0)
    End If

    If usaSumarios Then
      aulasDadas = (New ProfessoresService).DaNumeroDiasSumariosDiariosPrePriCiclo(pkTurma, dataInicio, dataTermo)
    End If

    Return New List(Of Integer)(New Integer() {AulasPrevistas, aulasDadas})

  End Function

  ''' <summary>
  ''' Same query and summary substitution as
  ''' GetAulasDiariasPrevistasEDadasAlunoPrePriCicloIntercalar: interim table, daily summary count
  ''' when usaSumarios is set, and a result of [planned, given].
  ''' </summary>
  Public Function GetAulasDiariasPrevistasEDadasAlunoPrePriCicloIntercalarSumariosDiarios(pkMatricula As Integer,
                                                                                          pkTurma As Integer,
                                                                                          dataInicio As Date,
                                                                                          dataTermo As Date,
                                                                                          lperiodos As List(Of Integer),
                                                                                          usaSumarios As Boolean) _
    As List(Of Integer)


    Dim dt = DB.Select(New Aggregate(PrevistasDadasPrePriCicloIntercalare.Columns.AulasPrevistas, "AulasPrevistas",
                                      AggregateFunction.Sum),
                        New Aggregate(PrevistasDadasPrePriCicloIntercalare.Columns.AulasDadas, "AulasDadas",
                                      AggregateFunction.Sum)).From(PrevistasDadasPrePriCicloIntercalare.Schema) _
          .Where(PrevistasDadasPrePriCicloIntercalare.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
          .And(PrevistasDadasPrePriCicloIntercalare.Columns.Periodo).In(lperiodos).ExecuteDataSet.Tables(0)

    Dim AulasPrevistas As Integer = 0
    Dim aulasDadas As Integer = 0

    If dt.Rows.Count > 0 Then
      Dim util As New GLOBAL_.UtilService()
      AulasPrevistas = util.TryGetValue(Of Integer)(dt.Rows(0)("AulasPrevistas"), 0)
      aulasDadas = util.TryGetValue(Of Integer)(dt.Rows(0)("AulasDadas"), 0)
    End If

    If usaSumarios Then
      aulasDadas = (New ProfessoresService).DaNumeroDiasSumariosDiariosPrePriCiclo(pkTurma, dataInicio, dataTermo)
    End If

    Return New List(Of Integer)(New Integer() {AulasPrevistas, aulasDadas})

  End Function

  ''' <summary>
  ''' Like the interim helper, but sums the term table PrevistasDadasPrePriCiclo, so lperiodos can
  ''' name several periods; e.g. [1, 2, 3] adds up the three terms' planned and given lessons. The
  ''' daily summary count, when used, covers the whole date range passed in.
  ''' </summary>
  Public Function GetAulasDiariasPrevistasEDadasAlunoPrePriCicloFinalSumariosDiarios(pkMatricula As Integer,
                                                                                     pkTurma As Integer,
                                                                                     dataInicio As Date, dataTermo As Date,
                                                                                     lperiodos As List(Of Integer),
                                                                                     usaSumarios As Boolean) _
    As List(Of Integer)


    Dim dt = DB.Select(New Aggregate(PrevistasDadasPrePriCiclo.Columns.AulasPrevistas, "AulasPrevistas",
                                      AggregateFunction.Sum),
                        New Aggregate(PrevistasDadasPrePriCiclo.Columns.AulasDadas, "AulasDadas",
                                      AggregateFunction.Sum)).From(PrevistasDadasPrePriCiclo.Schema) _
          .Where(PrevistasDadasPrePriCiclo.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
          .And(PrevistasDadasPrePriCiclo.Columns.Periodo).In(lperiodos).ExecuteDataSet.Tables(0)

    Dim AulasPrevistas As Integer = 0
    Dim aulasDadas As Integer = 0

    If dt.Rows.Count > 0 Then
      Dim util As New GLOBAL_.UtilService()
      AulasPrevistas = util.TryGetValue(Of Integer)(dt.Rows(0)("AulasPrevistas"), 0)
      aulasDadas = util.TryGetValue(Of Integer)(dt.Rows(0)("AulasDadas"), 0)
    End If

    If usaSumarios Then
      aulasDadas = (New ProfessoresService).DaNumeroDiasSumariosDiariosPrePriCiclo(pkTurma, dataInicio, dataTermo)
    End If

    Return New List(Of Integer)(New Integer() {AulasPrevistas, aulasDadas})

  End Function

  ''' <summary>
  ''' Interim counts through the non-daily services. Dates are chosen as in
  ''' DaAulasEFaltasAlunoIntercalarSumariosDiarios, lessons come from
  ''' GetAulasPrevistasEDadasAlunoPrePriCicloIntercalar, and absences come from
  ''' FaltasServiceNovoLayout for this enrolment alone, with a third total for type 2.
  ''' </summary>
  Function DaAulasEFaltasAlunoIntercalar(pkMatricula As Integer, pkDisciplina As Integer, pkOfertaTurno As Integer,
                                         periodo As Integer,
                                         usaSumarios As Boolean, lDatasPeriodos As List(Of DateTime),
                                         anoLectivo As Integer) As TalroZo.DALDTOs.DTOAulasEFaltasAlunoCaderneta

    Dim pkTurma As Integer = New Matricula(pkMatricula).Fk_Turma

    Dim dataTermo As String = ""

    'devo verificar antes se existe intercalar… caso tenha intercalar, as aulas previstas devem parar na data do último período da intercalar. Se não houver intercalares, prossiga com as regras abaixo:


    Dim bll As New CadernetaDoAluno.BusinessLayer.SintesesConfigsBll(pkTurma, anoLectivo)
    Dim configs As DtoConfiguracoesSintesesCaderneta = bll.GetDto


    'Verificando se o período é o primeiro ou o segundo ou o terceiro
    Dim dataInicio As DateTime
    Dim dataTermop As DateTime


    Select Case periodo
      Case 1
        dataInicio = lDatasPeriodos(0)
        dataTermop = lDatasPeriodos(1)
        dataTermo = configs.Data1PeriodoIntercalar
      Case 2
        dataInicio = lDatasPeriodos(2)
        dataTermop = lDatasPeriodos(3)
        dataTermo = configs.Data2PeriodoIntercalar
      Case 3
        dataInicio = lDatasPeriodos(4)
        dataTermop = lDatasPeriodos(5)
        dataTermo = configs.Data3PeriodoIntercalar
    End Select

    Dim lVerNiv As Dictionary(Of NivelEnsino, Boolean) = New TurmaServiceNovoLayout() _
                                                         .VerificaAnoTurmaPelaTurma(pkTurma)

    Dim IsValid As Boolean = lVerNiv(NivelEnsino.Pre) Or lVerNiv(NivelEnsino.PriCiclo)

    Dim lAulasDadasEPrevistas As New List(Of Integer)
    Dim dtFaltasDadasEPrevistas As New DataTable

    ' As in the daily variant, a non-empty interim setting wins; otherwise the period end from
    ' lDatasPeriodos is used.
    dataTermo = If(dataTermo <> "", GLOBAL_.UtilService.CDateMinha(dataTermo).ToShortDateString,
                   GLOBAL_.UtilService.CDateMinha(dataTermop.ToShortDateString).ToShortDateString)

    If IsValid Then
      lAulasDadasEPrevistas = GetAulasPrevistasEDadasAlunoPrePriCicloIntercalar(pkMatricula, pkTurma, dataInicio,
                                                                                dataTermo, New List(Of Integer) _
                                                                                      (New Integer() {periodo}), usaSumarios)
      dtFaltasDadasEPrevistas = New FaltasServiceNovoLayout().DaNumeroDiasFaltasPrePriCiclo(pkMatricula, dataInicio,
                                                                                            dataTermo, False)
    End If

    Dim aulasPrevistas As Integer = 0
    Dim aulasDadas As Integer = 0

    Dim faltasAlunoFalta As Integer = 0
    Dim faltasAlunoSemAvaliacao As Integer = 0
    Dim faltasAlunos As Integer = 0

    If IsValid Then
      aulasPrevistas = lAulasDadasEPrevistas(0)
      aulasDadas = lAulasDadasEPrevistas(1)

      faltasAlunoFalta = (From x In dtFaltasDadasEPrevistas.Select("Fk_TipoFalta = 1") Select x.Try("Faltas", 0)).Sum
      faltasAlunos = (From x In dtFaltasDadasEPrevistas.Select("Fk_TipoFalta = 4") Select x.Try("Faltas", 0)).Sum
      ' Type 2 rows form the third total, which goes last into the DTO.
      faltasAlunoSemAvaliacao =
        (From x In dtFaltasDadasEPrevistas.Select("Fk_TipoFalta = 2") Select x.Try("Faltas", 0)).Sum

    End If

    Return New DTOAulasEFaltasAlunoCaderneta(aulasPrevistas, aulasDadas, faltasAlunos, faltasAlunoFalta,
                                             faltasAlunoSemAvaliacao)

  End Function

  ''' <summary>
  ''' Sums the interim table as the daily helpers do, but when summaries are used the given count
  ''' comes from PDAsService summary days for the class in the date range.
  ''' </summary>
  Public Function GetAulasPrevistasEDadasAlunoPrePriCicloIntercalar(pkMatricula As Integer,
                                                                    pkTurma As Integer, dataInicio As Date,
                                                                    dataTermo As Date, lperiodos As List(Of Integer),
                                                                    usaSumarios As Boolean) As List(Of Integer)

    Dim dt = DB.Select(New Aggregate(PrevistasDadasPrePriCicloIntercalare.Columns.AulasPrevistas, "AulasPrevistas",
                                      AggregateFunction.Sum),
                        New Aggregate(PrevistasDadasPrePriCicloIntercalare.Columns.AulasDadas, "AulasDadas",
                                      AggregateFunction.Sum)).From(PrevistasDadasPrePriCicloIntercalare.Schema) _
          .Where(PrevistasDadasPrePriCicloIntercalare.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
          .And(PrevistasDadasPrePriCicloIntercalare.Columns.Periodo).In(lperiodos).ExecuteDataSet.Tables(0)

    Dim AulasPrevistas As Integer = 0
    Dim aulasDadas As Integer = 0

    If dt.Rows.Count > 0 Then
      Dim util As New GLOBAL_.UtilService()
      AulasPrevistas = util.TryGetValue(Of Integer)(dt.Rows(0)("AulasPrevistas"), 0)
      aulasDadas = util.TryGetValue(Of Integer)(dt.Rows(0)("AulasDadas"), 0)
    End If

    If usaSumarios Then
      aulasDadas = (New TalroZo.EnsinoBasico.PDAsService).DaNumeroDiasSumariosPrePriCiclo(pkTurma, dataInicio,
                                                                                                 dataTermo)
    End If

    Return New List(Of Integer)(New Integer() {AulasPrevistas, aulasDadas})

  End Function


  ''' <summary>
  ''' Final term counts through the daily services, with no interim cut-off. Without accumulation
  ''' only the chosen period is summed over its own dates. With pdasAumuladas, period 2 sums periods
  ''' 1 and 2 from lDatasPeriodos(0) to lDatasPeriodos(3), and period 3 sums periods 1 to 3 from
  ''' index 0 to index 5; period 1 is never widened.
  ''' </summary>
  Public Function DaAulasEFaltasAlunoFinaisSumariosDiarios(pkMatricula As Integer, pkDisciplina As Integer,
                                                           pkOfertaTurno As Integer, periodo As Integer,
                                                           usaSumarios As Boolean, lDatasPeriodos As List(Of DateTime),
                                                           anoLectivo As Integer, Optional pdasAumuladas As Boolean = False) _
    As TalroZo.DALDTOs.DTOAulasEFaltasAluno

    Dim pkTurma As Integer = New GalmelioDal.DALENSINOBASICO.Matricula(pkMatricula).Fk_Turma

    'Verificando se o período é o primeiro ou o segundo ou o terceiro
    Dim dataInicio As DateTime
    Dim dataTermo As DateTime

    Dim lperiodos As New List(Of Integer)

    ' Worked case: period 3 accumulated gives lperiodos [1, 2, 3], dataInicio = lDatasPeriodos(0)
    ' and dataTermo = lDatasPeriodos(5). A period outside 1 to 3 leaves lperiodos empty and both
    ' dates at their default value.
    Select Case periodo
      Case 1
        dataInicio = lDatasPeriodos(0)
        dataTermo = lDatasPeriodos(1)
        lperiodos.Add(1)
      Case 2
        dataInicio = lDatasPeriodos(2)
        dataTermo = lDatasPeriodos(3)
        If pdasAumuladas Then
          dataInicio = lDatasPeriodos(0)
          dataTermo = lDatasPeriodos(3)
          lperiodos.AddRange(New Integer() {1, 2})
        Else

          lperiodos.Add(2)
        End If


      Case 3
        dataInicio = lDatasPeriodos(4)
        dataTermo = lDatasPeriodos(5)
        If pdasAumuladas Then
          lperiodos.AddRange(New Integer() {1, 2, 3})
          dataInicio = lDatasPeriodos(0)
          dataTermo = lDatasPeriodos(5)
        Else

          lperiodos.Add(3)
        End If

    End Select

    Dim lVerNiv As Dictionary(Of NivelEnsino, Boolean) = New TurmaServiceNovoLayout() _
                                                         .VerificaAnoTurmaPelaTurma(pkTurma)

    Dim IsValid As Boolean = lVerNiv(NivelEnsino.Pre) Or lVerNiv(NivelEnsino.PriCiclo)

    Dim lAulasDadasEPrevistas As New List(Of Integer)
    Dim dtFaltasDadasEPrevistas As New DataTable

    ' The lesson sums and the absence query use the same widened dates, so accumulated lessons and
    ' absences cover the same span.
    If IsValid Then
      lAulasDadasEPrevistas = GetAulasDiariasPrevistasEDadasAlunoPrePriCicloFinalSumariosDiarios(pkMatricula, pkTurma,
                                                                                                 dataInicio, dataTermo,
                                                                                                 lperiodos, usaSumarios)
      dtFaltasDadasEPrevistas = New ProfessoresService().DaNumeroDiasFaltasDiariasPrePriCiclo _
                                (New List(Of Integer)(New Integer() {pkMatricula}), dataInicio, dataTermo, True)
    End If

    Dim aulasPrevistas As Integer = 0
    Dim aulasDadas As Integer = 0

    Dim faltasAlunoFalta As Integer = 0
    Dim faltasAlunos As Integer = 0

    ' Only classes flagged Pre or PriCiclo fill the totals; any other class returns zeros.
    If IsValid Then
      aulasPrevistas = lAulasDadasEPrevistas(0)
      aulasDadas = lAulasDadasEPrevistas(1)

      faltasAlunoFalta = (From x In dtFaltasDadasEPrevistas.Select("Fk_TipoFalta = 1") Select x.Try("Faltas", 0)).Sum
      ' As in the other methods, the second total comes from type 4.
      faltasAlunos = (From x In dtFaltasDadasEPrevistas.Select("Fk_TipoFalta = 4") Select x.Try("Faltas", 0)).Sum

    End If

    Return New DTOAulasEFaltasAluno(aulasPrevistas, aulasDadas, faltasAlunos, faltasAlunoFalta)

  End Function

  ''' <summary>
  ''' Final term counts through the non-daily services. Period and accumulation rules match
  ''' DaAulasEFaltasAlunoFinaisSumariosDiarios, and the result adds a type 2 absence total for the
  ''' DTOAulasEFaltasAlunoCaderneta shape.
  ''' </summary>
  Public Function DaAulasEFaltasAlunoFinal(pkMatricula As Integer, pkDisciplina As Integer, pkOfertaTurno As Integer,
                                           periodo As Integer,
                                           usaSumarios As Boolean, lDatasPeriodos As List(Of DateTime),
                                           anoLectivo As Integer, Optional pdasAumuladas As Boolean = False) _
    As TalroZo.DALDTOs.DTOAulasEFaltasAlunoCaderneta

    Dim pkTurma As Integer = New GalmelioDal.DALENSINOBASICO.Matricula(pkMatricula).Fk_Turma

    Dim bll As New CadernetaDoAluno.BusinessLayer.SintesesConfigsBll(pkTurma, anoLectivo)
    Dim configs As DtoConfiguracoesSintesesCaderneta = bll.GetDto

    'Verificando se o período é o primeiro ou o segundo ou o terceiro
    Dim dataInicio As DateTime
    Dim dataTermo As DateTime

    Dim lperiodos As New List(Of Integer)


    Select Case periodo
      Case 1
        dataInicio = lDatasPeriodos(0)
        dataTermo = lDatasPeriodos(1)
        lperiodos.Add(1)
      Case 2
        dataInicio = lDatasPeriodos(2)
        dataTermo = lDatasPeriodos(3)
        If pdasAumuladas Then
          dataInicio = lDatasPeriodos(0)
          dataTermo = lDatasPeriodos(3)
          lperiodos.AddRange(New Integer() {1, 2})
        Else

          lperiodos.Add(2)
        End If

      Case 3
        dataInicio = lDatasPeriodos(4)
        dataTermo = lDatasPeriodos(5)
        If pdasAumuladas Then
          lperiodos.AddRange(New Integer() {1, 2, 3})
          dataInicio = lDatasPeriodos(0)
          dataTermo = lDatasPeriodos(5)
        Else

          lperiodos.Add(3)
        End If

    End Select

    Dim lVerNiv As Dictionary(Of NivelEnsino, Boolean) = New TurmaServiceNovoLayout() _
                                                         .VerificaAnoTurmaPelaTurma(pkTurma)

    Dim IsValid As Boolean = lVerNiv(NivelEnsino.Pre) Or lVerNiv(NivelEnsino.PriCiclo)

    Dim lAulasDadasEPrevistas As New List(Of Integer)
    Dim dtFaltasDadasEPrevistas As New DataTable

    If IsValid Then
      ' Lessons come from the term table over every listed period and absences from
      ' FaltasServiceNovoLayout over the same dates, so both follow the accumulation choice.
      lAulasDadasEPrevistas = GetAulasDiariasPrevistasEDadasAlunoPrePriCicloFinal(pkMatricula, pkTurma, dataInicio,
                                                                                  dataTermo, lperiodos, usaSumarios)
      dtFaltasDadasEPrevistas = New TalroZo.EnsinoBasico.FaltasServiceNovoLayout() _
                                .DaNumeroDiasFaltasPrePriCiclo(pkMatricula, dataInicio,
                                                               dataTermo, False)
    End If

    Dim aulasPrevistas As Integer = 0
    Dim aulasDadas As Integer = 0

    Dim faltasAlunoFalta As Integer = 0
    Dim faltasAlunoSemAvaliacao As Integer = 0
    Dim faltasAlunos As Integer = 0

    If IsValid Then
      aulasPrevistas = lAulasDadasEPrevistas(0)
      aulasDadas = lAulasDadasEPrevistas(1)

      faltasAlunoFalta = (From x In dtFaltasDadasEPrevistas.Select("Fk_TipoFalta = 1") Select x.Try("Faltas", 0)).Sum
      faltasAlunos = (From x In dtFaltasDadasEPrevistas.Select("Fk_TipoFalta = 4") Select x.Try("Faltas", 0)).Sum
      faltasAlunoSemAvaliacao =
        (From x In dtFaltasDadasEPrevistas.Select("Fk_TipoFalta = 2") Select x.Try("Faltas", 0)).Sum

    End If

    Return New DTOAulasEFaltasAlunoCaderneta(aulasPrevistas, aulasDadas, faltasAlunos, faltasAlunoFalta,
                                             faltasAlunoSemAvaliacao)

  End Function

  ''' <summary>
  ''' Sums the term-table planned and given lessons across lperiodos, with a fallback of 0 for each.
  ''' With summaries, given lessons become PDAsService summary days for the class in the date range.
  ''' Returns [planned, given].
  ''' </summary>
  Public Function GetAulasDiariasPrevistasEDadasAlunoPrePriCicloFinal(pkMatricula As Integer, pkTurma As Integer,
                                                                      dataInicio As Date, dataTermo As Date,
                                                                      lperiodos As List(Of Integer),
                                                                      usaSumarios As Boolean) As List(Of Integer)


    Dim dt = DB.Select(New Aggregate(PrevistasDadasPrePriCiclo.Columns.AulasPrevistas, "AulasPrevistas",
                                      AggregateFunction.Sum),
                        New Aggregate(PrevistasDadasPrePriCiclo.Columns.AulasDadas, "AulasDadas",
                                      AggregateFunction.Sum)).From(PrevistasDadasPrePriCiclo.Schema) _
          .Where(PrevistasDadasPrePriCiclo.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
          .And(PrevistasDadasPrePriCiclo.Columns.Periodo).In(lperiodos).ExecuteDataSet.Tables(0)

    Dim AulasPrevistas As Integer = 0
    Dim aulasDadas As Integer = 0

    If dt.Rows.Count > 0 Then
      Dim util As New GLOBAL_.UtilService()
      AulasPrevistas = util.TryGetValue(Of Integer)(dt.Rows(0)("AulasPrevistas"), 0)
      aulasDadas = util.TryGetValue(Of Integer)(dt.Rows(0)("AulasDadas"), 0)
    End If

    If usaSumarios Then
      aulasDadas = (New TalroZo.EnsinoBasico.PDAsService).DaNumeroDiasSumariosPrePriCiclo(pkTurma, dataInicio,
                                                                                                 dataTermo)
    End If

    Return New List(Of Integer)(New Integer() {AulasPrevistas, aulasDadas})

  End Function

End Class

End Namespace
