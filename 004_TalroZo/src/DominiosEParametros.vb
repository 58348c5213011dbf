' Reads and writes per-student grades for curricular parameters and for the domains (areas) that
' group them, always tagged with `AppItem.MilaLia`. `GetDominiosEParametros` builds the structure
' of available parameters and their areas for one curricular matrix. `LoadParametrosEDominios`
' pairs that structure with each enrolled student's stored grades through `BuildDominiosAluno`,
' `ListaDominios`, `ListaSemDominios` and `BuildParametrosAluno`. The `GuardaAvaliacoes` overloads
' write the edited tree back and copy the new keys into the DTOs. Parameters whose area id is 0
' are gathered into a separate "Sem domínio" group, and the two instance lists decide when the
' year-level filter on parameters is skipped.
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

''' <summary>
''' Loads and saves assessment grades by domain and parameter for `AppItem.MilaLia`, including
''' grades for parameters with no domain.
''' </summary>
Public Class DominiosEParametros
    Implements IDominiosEParametros

    ''' <summary>
    ''' Year ids listed here and in `lIdAnos1Ciclo` make both structure loaders drop the
    ''' `Fk_AnoEscolar = idAno` condition, so parameters linked to any year of the matrix are
    ''' returned.
    ''' </summary>
    Private lIdAnosPre As List(Of Int32) = ({1, 2, 3, 4}).ToList
    Private lIdAnos1Ciclo As List(Of Int32) = ({5, 6, 7, 8}).ToList

    ''' <summary>
    ''' Returns the `Disponivel` flag of the availability row that links parameter `idParametro` to
    ''' year level `idNivel`. Unlike the structure loaders below, it applies no matrix, school-year
    ''' or app filter.
    ''' </summary>
    Public Shared Function VerificaSeParametroDisponivelParaAnoPre(idNivel As Int32, idParametro As Int32) As Boolean
        Return DB.Select(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Columns.Disponivel).From(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Schema).Where(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Columns.Fk_AnoEscolar).IsEqualTo(idNivel).And(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Columns.Fk_Parametro).IsEqualTo(idParametro).ExecuteScalar(Of Boolean)
    End Function

    ''' <summary>
    ''' Returns one `Avaliacao` per student whose enrolment line has status 1, ordered by student
    ''' name. Each carries the full domain and parameter tree of the matrix, filled with that
    ''' student's stored grades for `periodo`.
    ''' </summary>
    Public Function LoadParametrosEDominios(lIDOfertaTurno As List(Of Integer), periodo As Integer, anoLetivo As Integer, userIp As String, idAno As Int32) As List(Of DTODominiosEParametros.Avaliacao) Implements IDominiosEParametros.LoadParametrosEDominios
        Dim aval As New List(Of DTODominiosEParametros.Avaliacao)
        Dim util As New UtilService
        ' Joins matrix, offering, offering shift, enrolment line and enrolment, giving one row per
        ' enrolment line in the requested shifts whose enrolment status is in the enrolled set.
        ' The left join to `LinhaMatriculaNota` keeps lines that have no grade row yet.
        Dim dt As DataTable = DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, DALENSINOBASICO.Matricula.Columns.Pk_Matricula, DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, DALENSINOBASICO.LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula, DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular, DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma).From(DALENSINOBASICO.MatrizCurricular.Schema).InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).LeftOuterJoin(DALENSINOBASICO.LinhaMatriculaNota.Fk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn).Where(DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno).In(lIDOfertaTurno).And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).In(util.GetSituacoesMatriculado()).ExecuteDataSet.Tables(0)
        Dim param As DTODominiosEParametros.ParametrosDominiosMatriz

        ' With no enrolment rows, the method returns an empty list before any structure or grade
        ' query runs.
        If dt.Rows.Count = 0 Then Return aval

        ' The structure is taken from the first row's matrix only, so every student in the result
        ' is shown against that one matrix, even if the shifts span several.
        param = GetDominiosEParametros(DataRows.Try(dt.Rows(0), DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular, 0), anoLetivo, idAno)

        ' These grade-row ids drive the two bulk grade queries at 40 and 41. Rows created later in
        ' the loop are not in this list, but they have no grades yet, so nothing is missed.
        Dim lLMN As List(Of Int32) = DataTables.Distinct(dt, DALENSINOBASICO.LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota)

        Dim lAluno As List(Of Int32) = DataTables.Distinct(dt, DALENSINOBASICO.Matricula.Columns.Fk_Aluno)
        Dim listAlunos As DALIDENT.IdentAlunoCollection = New DALIDENT.IdentAlunoCollection().Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, Comparison.In, lAluno).Load

        ' Grades for all students are fetched in two queries. They are then matched in memory per
        ' grade row by `BuildParametrosAluno` and `ListaDominios`, avoiding one query per student.
        Dim parametros As List(Of DALENSINOBASICO.ProfessorSintesesAvaliacao) = GetParametrosMatricula(lLMN, periodo, AppItem.MilaLia)
        Dim dominios As List(Of DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao) = GetDominiosMatricula(lLMN, periodo, AppItem.MilaLia)

        ' Student ids from the query that have no `IdentAluno` record do not appear in the result.
        For Each ident As DALIDENT.IdentAluno In listAlunos.OrderBy(Function(x) x.Nome)
            Dim rows As DataRow() = dt.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " = " & ident.Pk_IdentAluno)
            Dim idxMatricula As Integer
            Dim idxMatriculaNota As Integer
            Dim idxSituacaoMatricula As Integer

            idxMatricula = 0
            idxMatriculaNota = 0

            If rows.Length = 0 Then Continue For

            ' Only the first matching row is used, so when a student has several enrolment lines
            ' in the requested shifts, the others are ignored.
            idxMatricula = DataRows.Try(rows.First, DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, 0)
            idxMatriculaNota = DataRows.Try(rows.First, DALENSINOBASICO.LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, 0)

            ' A zero here means the left join found no grade row. One is created and saved at
            ' once, so the student has a key under which `GuardaAvaliacoes` can later store
            ' grades. Loading therefore writes to the database.
            If idxMatriculaNota = 0 Then
                Dim lmn As New DALENSINOBASICO.LinhaMatriculaNota
                lmn.Fk_LinhaMatricula = idxMatricula
                lmn.Save(userIp)

                idxMatriculaNota = lmn.Pk_LinhaMatriculaNota
            End If

            ' The tree is built, and the grade row created, before the status check below. A
            ' student skipped at 69 still gets a new `LinhaMatriculaNota` row. Passing `False`
            ' places the "Sem domínio" group after the real domains.
            Dim listDominios As List(Of DTODominiosEParametros.Dominio) = BuildDominiosAluno(idxMatriculaNota, parametros, dominios, param, False)
            idxSituacaoMatricula = DataRows.Try(rows.First, DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula, 0)
            Dim sitMatr As String

            ' The query filtered on the enrolment's status. This check is on the enrolment line's
            ' own status, and only lines with value 1 reach the result, each marked with "X".
            If Not idxSituacaoMatricula = 1 Then
                Continue For
            Else
                sitMatr = "X"
            End If

            ' Enrolment, discipline, matrix and class-order values all come from the same first
            ' row used at 54.
            aval.Add(New DTODominiosEParametros.Avaliacao(ident.Pk_IdentAluno, DataRows.Try(rows.First, DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0), idxMatricula, idxMatriculaNota, DataRows.Try(rows.First, DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, 0), DataRows.Try(rows.First, DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular, 0), periodo, ident.Nome, ident.NumeroProcesso, DataRows.Try(rows.First, DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma, 0), sitMatr, listDominios))
        Next

        Return aval
    End Function

    ''' <summary>
    ''' Concatenates the grouped domains and the "Sem domínio" group. The flag only decides which
    ''' comes first; both lists are always built.
    ''' </summary>
    Public Shared Function BuildDominiosAluno(idLMN As Integer, parametros As List(Of DALENSINOBASICO.ProfessorSintesesAvaliacao), dominios As List(Of DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao), dominiosParametrosOriginais As DTODominiosEParametros.ParametrosDominiosMatriz, mostraSemDominiosNoInicio As Boolean) As List(Of DTODominiosEParametros.Dominio)
        Dim result As New List(Of DTODominiosEParametros.Dominio)

        If mostraSemDominiosNoInicio Then
            result = ListaSemDominios(idLMN, parametros, dominios, dominiosParametrosOriginais)
            result.AddRange(ListaDominios(idLMN, parametros, dominios, dominiosParametrosOriginais))

        Else
            result = ListaDominios(idLMN, parametros, dominios, dominiosParametrosOriginais)
            result.AddRange(ListaSemDominios(idLMN, parametros, dominios, dominiosParametrosOriginais))
        End If

        Return result
    End Function

    ''' <summary>
    ''' Produces one `Dominio` per area in `D`, in `OrdemArea` order, even when the student has no
    ''' grade for it. A missing domain grade yields ID 0 with empty grade fields, while its
    ''' parameters still carry their own stored grades.
    ''' </summary>
    Private Shared Function ListaDominios(ByVal idLMN As Integer, ByVal parametros As List(Of DALENSINOBASICO.ProfessorSintesesAvaliacao), ByVal dominios As List(Of DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao), ByVal dominiosParametrosOriginais As DTODominiosEParametros.ParametrosDominiosMatriz) As List(Of DTODominiosEParametros.Dominio)
        Dim lwDom As New List(Of DTODominiosEParametros.Dominio)

        For Each dp As DTOAreasParametrosCurriculos In dominiosParametrosOriginais.D.OrderBy(Function(x) x.OrdemArea)
            Dim listParams As List(Of DTODominiosEParametros.Parametro) = BuildParametrosAluno(dp.Pk_AreaParametroCurriculoDisciplina, idLMN, dominiosParametrosOriginais, parametros)
            ' The lookup requires both the grade row and the area to match, so the bulk `dominios`
            ' list can hold many students' rows.
            Dim dom As DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao = dominios.Find(Function(x) x.Fk_LinhaMatriculaNota = idLMN And x.Fk_AreaParametroCurriculoDisciplina = dp.Pk_AreaParametroCurriculoDisciplina)

            If dom Is Nothing Then
                lwDom.Add(New DTODominiosEParametros.Dominio(0, dp.Pk_AreaParametroCurriculoDisciplina, "", "", False, listParams, dp.Codigo))
            Else
                lwDom.Add(New DTODominiosEParametros.Dominio(dom.Pk_ProfessorSinteseDominioAvaliacao, dom.Fk_AreaParametroCurriculoDisciplina, dom.Nota, dom.NotaDescricao, dom.NotaPositiva, listParams, dp.Codigo))
            End If
        Next
        Return lwDom
    End Function

    ''' <summary>
    ''' Builds the pseudo-domain for parameters with area id 0. It returns an empty list when the
    ''' matrix has no such parameters, so no empty "Sem domínio" group is shown.
    ''' </summary>
    Private Shared Function ListaSemDominios(ByVal idLMN As Integer, ByVal parametros As List(Of DALENSINOBASICO.ProfessorSintesesAvaliacao), ByVal dominios As List(Of DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao), ByVal dominiosParametrosOriginais As DTODominiosEParametros.ParametrosDominiosMatriz) As List(Of DTODominiosEParametros.Dominio)
        Dim result As New List(Of DTODominiosEParametros.Dominio)
        Dim nodomPara As List(Of DTODominiosEParametros.Parametro) = BuildParametrosAluno(0, idLMN, dominiosParametrosOriginais, parametros)

        If nodomPara.Count > 0 Then
            ' A domain-level grade for this group is stored with area id 0, which is the value
            ' `GuardaAvaliacoes` writes from `IDDominio` for this group.
            Dim dom As DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao = dominios.Find(Function(x) x.Fk_LinhaMatriculaNota = idLMN And x.Fk_AreaParametroCurriculoDisciplina = 0)
            If dom Is Nothing Then
                result.Add(New DTODominiosEParametros.Dominio(0, 0, "", "", False, nodomPara, "Sem domínio"))
            Else
                result.Add(New DTODominiosEParametros.Dominio(dom.Pk_ProfessorSinteseDominioAvaliacao, dom.Fk_AreaParametroCurriculoDisciplina, dom.Nota, dom.NotaDescricao, dom.NotaPositiva, nodomPara, "Sem domínio"))
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Picks the matrix parameters of area `idDominio`, keeping the order of `P`, which
    ''' `GetDominiosEParametros` sorted by `OrdemParametro`, and attaches the student's stored grade
    ''' for each. For example, with `P` = [10 (area 3), 11 (area 0), 12 (area 0)], `idDominio` = 0
    ''' and a stored grade only for 12, the result is [11 with ID 0 and empty grade, 12 with its
    ''' stored key and grade].
    ''' </summary>
    Public Shared Function BuildParametrosAluno(idDominio As Integer, idLMN As Integer, dominiosParametrosOriginais As DTODominiosEParametros.ParametrosDominiosMatriz, parametrosMatriculas As List(Of DALENSINOBASICO.ProfessorSintesesAvaliacao)) As List(Of DTODominiosEParametros.Parametro)
        Dim found As List(Of DALENSINOBASICO.ParametroCurriculoDisciplina) = dominiosParametrosOriginais.P.FindAll(Function(x) x.Fk_AreaParametroCurriculoDisciplina = idDominio)
        Dim lstParams As New List(Of DTODominiosEParametros.Parametro)

        For Each p As DALENSINOBASICO.ParametroCurriculoDisciplina In found
            Dim par As DALENSINOBASICO.ProfessorSintesesAvaliacao = parametrosMatriculas.Find(Function(x) x.Fk_LinhaMatriculaNota = idLMN And x.Fk_ParametroCurriculoDisciplina = p.Pk_ParametroCurriculoDisciplina)

            If par Is Nothing Then
                lstParams.Add(New DTODominiosEParametros.Parametro(0, p.Pk_ParametroCurriculoDisciplina, "", "", False, p.Parametro))
            Else
                lstParams.Add(New DTODominiosEParametros.Parametro(par.Pk_ProfessorSinteseAvaliacao, par.Fk_ParametroCurriculoDisciplina, par.Nota, par.NotaDescricao, par.NotaPositiva, p.Parametro))
            End If
        Next

        Return lstParams
    End Function

    Public Shared Function GetParametrosMatricula(lIDLMN As List(Of Int32), periodo As Int32, app As AppItem) As List(Of DALENSINOBASICO.ProfessorSintesesAvaliacao)
        ' The single-period overload wraps `periodo` in a one-element list and delegates.
        Return GetParametrosMatricula(lIDLMN, {periodo}.ToList, app)
    End Function

    Public Shared Function GetParametrosMatricula(lIDLMN As List(Of Int32), periodos As List(Of Int32), app As AppItem) As List(Of DALENSINOBASICO.ProfessorSintesesAvaliacao)
        ' Returns every grade row matching any of the given grade-row ids and periods for the
        ' given app. The caller filters further by grade row and parameter.
        Return DB.Select.From(DALENSINOBASICO.ProfessorSintesesAvaliacao.Schema).Where(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Fk_LinhaMatriculaNota).In(lIDLMN).And(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Periodo).In(periodos).And(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.AppItem).IsEqualTo(app).ExecuteAsCollection(Of DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection).GetList
    End Function

    ''' <summary>
    ''' Same pattern as `GetParametrosMatricula`, but over the intercalary grade table, keyed by
    ''' `Fk_LinhaMatriculaNotasIntercalares`.
    ''' </summary>
    Public Shared Function GetParametrosMatriculaIntercalar(lIDLMNI As List(Of Int32), periodo As Int32, app As AppItem) As List(Of DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalar)
        Return GetParametrosMatriculaIntercalar(lIDLMNI, {periodo}.ToList, app)
    End Function

    Public Shared Function GetParametrosMatriculaIntercalar(lIDLMNI As List(Of Int32), periodos As List(Of Int32), app As AppItem) As List(Of DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalar)
        Return DB.Select.From(DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalar.Schema).Where(DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares).In(lIDLMNI).And(DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalar.Columns.Periodo).In(periodos).And(DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalar.Columns.AppItem).IsEqualTo(app).ExecuteAsCollection(Of DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalarCollection).GetList
    End Function

    Public Shared Function GetDominiosMatricula(lIDLMN As List(Of Int32), periodo As Int32, app As AppItem) As List(Of ProfessorSintesesDominiosAvaliacao)
        Return GetDominiosMatricula(lIDLMN, {periodo}.ToList, app)
    End Function

    ''' <summary>
    ''' Domain-level counterpart of `GetParametrosMatricula`: all stored domain grades for the given
    ''' grade rows, periods and app.
    ''' </summary>
    Public Shared Function GetDominiosMatricula(lIDLMN As List(Of Int32), periodos As List(Of Int32), app As AppItem) As List(Of ProfessorSintesesDominiosAvaliacao)
        Return DB.Select.From(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Schema).Where(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Fk_LinhaMatriculaNota).In(lIDLMN).And(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Periodo).In(periodos).And(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.AppItem).IsEqualTo(app).ExecuteAsCollection(Of DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection).GetList
    End Function

    ''' <summary>
    ''' Returns the matrix structure for one matrix and school year. `P` holds the distinct
    ''' available parameters in `OrdemParametro` order, and `D` holds the areas they belong to, as
    ''' returned by `CurriculosService`.
    ''' </summary>
    Public Function GetDominiosEParametros(idMatriz As Integer, anoLetivo As Integer, idAno As Int32) As DTODominiosEParametros.ParametrosDominiosMatriz
        ' The inner join yields one row per year-level availability row of each parameter. When
        ' the year condition at 172 is skipped, a parameter available for years 1 and 3 comes back
        ' twice, which is why duplicates are removed below.
        Dim qPar As SubSonic.SqlQuery = DB.Select.From(DALENSINOBASICO.ParametroCurriculoDisciplina.Schema).InnerJoin(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Fk_ParametroColumn, DALENSINOBASICO.ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn).Where(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.Fk_MatrizCurricular).IsEqualTo(idMatriz).And(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLetivo).And(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.AppItem).IsEqualTo(AppItem.MilaLia)

        If Not lIdAnosPre.Contains(idAno) AndAlso Not lIdAnos1Ciclo.Contains(idAno) Then
            qPar.And(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Columns.Fk_AnoEscolar).IsEqualTo(idAno)
        End If

        ' The availability flag is always required, whether or not the year condition is applied.
        qPar.And(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Columns.Disponivel).IsNotEqualTo(0)

        Dim params As List(Of DALENSINOBASICO.ParametroCurriculoDisciplina) = qPar.ExecuteAsCollection(Of DALENSINOBASICO.ParametroCurriculoDisciplinaCollection).OrderBy(Function(x) x.OrdemParametro).ToList
        ' The `OrderBy` on the primary key plus `GroupBy`/`First` keeps one row per parameter. The
        ' result is then sorted by `OrdemParametro`, so `BuildParametrosAluno` returns parameters
        ' in their configured order.
        Dim paramsDisp As IEnumerable(Of DALENSINOBASICO.ParametroCurriculoDisciplina) = params.OrderBy(Function(x) x.Pk_ParametroCurriculoDisciplina).GroupBy(Function(x) x.Pk_ParametroCurriculoDisciplina).Select(Function(x) x.First).OrderBy(Function(x) x.OrdemParametro)


        ' Area ids come from the undeduplicated list, which gives the same distinct set because
        ' duplicates share their area.
        Dim lIdArea As List(Of Integer) = params.Select(Function(x) x.Fk_AreaParametroCurriculoDisciplina).Distinct.ToList

        ' Appending -1 keeps the id list passed to the service non-empty even when no parameters
        ' were found.
        lIdArea.Add(-1)

        Dim areas As List(Of DTOAreasParametrosCurriculos) = (New CurriculosService()).DaListaAreasParametrosDisciplinaCurriculoByIds(lIdArea)

        Return New DTODominiosEParametros.ParametrosDominiosMatriz With {.D = areas.ToList, .P = paramsDisp.ToList}
    End Function

    ''' <summary>
    ''' Same parameter query as `GetDominiosEParametros`. The result is keyed by area entity, each
    ''' with its parameters in `OrdemParametro` order, and parameters with area id 0 go under a
    ''' synthetic "S/D" area.
    ''' </summary>
    Public Function GetDominiosEParametrosDic(idMatriz As Integer, anoLetivo As Integer, idAno As Int32) As Dictionary(Of DALENSINOBASICO.AreaParametroCurriculoDisciplina, List(Of DALENSINOBASICO.ParametroCurriculoDisciplina)) Implements IDominiosEParametros.GetDominiosEParametrosDic
        Dim qPar As SubSonic.SqlQuery = DB.Select.From(DALENSINOBASICO.ParametroCurriculoDisciplina.Schema).InnerJoin(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Fk_ParametroColumn, DALENSINOBASICO.ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn).Where(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.Fk_MatrizCurricular).IsEqualTo(idMatriz).And(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLetivo).And(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.AppItem).IsEqualTo(AppItem.MilaLia)
        Dim areaParams As New Dictionary(Of DALENSINOBASICO.AreaParametroCurriculoDisciplina, List(Of DALENSINOBASICO.ParametroCurriculoDisciplina))

        If Not lIdAnosPre.Contains(idAno) AndAlso Not lIdAnos1Ciclo.Contains(idAno) Then qPar.And(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Columns.Fk_AnoEscolar).IsEqualTo(idAno)
        qPar.And(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Columns.Disponivel).IsNotEqualTo(0)

        Dim params As List(Of DALENSINOBASICO.ParametroCurriculoDisciplina) = qPar.ExecuteAsCollection(Of DALENSINOBASICO.ParametroCurriculoDisciplinaCollection).OrderBy(Function(x) x.OrdemParametro).ToList
        ' No final sort by `OrdemParametro` is done here, because each area's list is sorted when
        ' it is put into the dictionary at 211.
        Dim paramsDisp As List(Of DALENSINOBASICO.ParametroCurriculoDisciplina) = params.OrderBy(Function(x) x.Pk_ParametroCurriculoDisciplina).GroupBy(Function(x) x.Pk_ParametroCurriculoDisciplina).Select(Function(x) x.First).ToList
        Dim lIdArea As List(Of Integer) = paramsDisp.Select(Function(x) x.Fk_AreaParametroCurriculoDisciplina).Distinct.ToList

        ' Appending -1 keeps the `In` list non-empty when no parameters were found.
        lIdArea.Add(-1)

        ' Areas are loaded in `OrdemArea` order, so the dictionary entries are added area by area
        ' in that order.
        Dim areas As DALENSINOBASICO.AreaParametroCurriculoDisciplinaCollection = New DALENSINOBASICO.AreaParametroCurriculoDisciplinaCollection().Where(DALENSINOBASICO.AreaParametroCurriculoDisciplina.Columns.Pk_AreaParametroCurriculoDisciplina, Comparison.In, lIdArea).OrderByAsc(DALENSINOBASICO.AreaParametroCurriculoDisciplina.Columns.OrdemArea).Load

        For Each dp As DALENSINOBASICO.AreaParametroCurriculoDisciplina In areas
            Dim onlyPars As List(Of DALENSINOBASICO.ParametroCurriculoDisciplina) = paramsDisp.FindAll(Function(x) x.Fk_AreaParametroCurriculoDisciplina = dp.Pk_AreaParametroCurriculoDisciplina)

            areaParams(dp) = paramsDisp.FindAll(Function(x) x.Fk_AreaParametroCurriculoDisciplina = dp.Pk_AreaParametroCurriculoDisciplina).OrderBy(Function(x) x.OrdemParametro).ToList()
        Next

        ' Parameters with area id 0 have no area entity loaded for them, so they are gathered here
        ' instead.
        Dim dominiosSemAreas As List(Of DALENSINOBASICO.ParametroCurriculoDisciplina) = paramsDisp.FindAll(Function(x) x.Fk_AreaParametroCurriculoDisciplina = 0)

        If dominiosSemAreas.Count > 0 Then
            ' This area entity is built in memory and never saved. It only serves as the
            ' dictionary key for the "Sem domínio" group, which is added after all real areas.
            Dim areaP As New DALENSINOBASICO.AreaParametroCurriculoDisciplina

            areaP.AbreviaturaArea = "S/D"
            areaP.DescricaoArea = "Sem domínio"

            areaParams(areaP) = dominiosSemAreas
        End If

        Return areaParams
    End Function

    ''' <summary>
    ''' Saves every parameter grade and domain grade in the tree for `a.Periodo`, addressing each
    ''' row by the ID held in its DTO. A DTO ID of 0, as produced by the builders for an ungraded
    ''' entry, is passed to the entity constructor unchanged.
    ''' </summary>
    Public Sub GuardaAvaliacoes(aval As List(Of DTODominiosEParametros.Avaliacao), userIp As String) Implements IDominiosEParametros.GuardaAvaliacoes
        For Each a As DTODominiosEParametros.Avaliacao In aval
            Dim idLMN As Integer = a.Aluno.IDLinhaMatriculaNota

            For Each d As DTODominiosEParametros.Dominio In a.Dominios
                For Each p As DTODominiosEParametros.Parametro In d.Parametros
                    ' Every grade field is overwritten from the DTO, so a blank grade in the DTO
                    ' clears a stored one.
                    Dim sp As New DALENSINOBASICO.ProfessorSintesesAvaliacao(p.ID)

                    sp.Fk_LinhaMatriculaNota = idLMN
                    sp.Fk_ParametroCurriculoDisciplina = p.IDParametro
                    sp.Nota = p.Nota
                    sp.Periodo = a.Periodo
                    sp.NotaDescricao = p.NotaDescritiva
                    sp.NotaPositiva = p.NotaPositiva
                    sp.AppItem = AppItem.MilaLia
                    sp.Save(userIp)
                    ' The saved key is written back into the DTO, so saving the same list again
                    ' addresses the same row.
                    p.ID = sp.Pk_ProfessorSinteseAvaliacao
                Next

                ' The domain grade is saved after its parameters. The "Sem domínio" group has
                ' `IDDominio` 0, so its grade is stored with area id 0, matching the lookup in
                ' `ListaSemDominios`.
                Dim dom As New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao(d.ID)

                dom.Fk_LinhaMatriculaNota = idLMN
                dom.Fk_AreaParametroCurriculoDisciplina = d.IDDominio
                dom.Nota = d.Nota
                dom.Periodo = a.Periodo
                dom.NotaDescricao = d.NotaDescritiva
                dom.NotaPositiva = d.NotaPositiva
                dom.AppItem = AppItem.MilaLia
                dom.Save(userIp)
                d.ID = dom.Pk_ProfessorSinteseDominioAvaliacao
            Next
        Next
    End Sub

    ''' <summary>
    ''' Unlike the two-argument overload, this one ignores the DTO IDs and finds each row by grade
    ''' row, parameter or area, period and app, creating it when absent. When `periodoClassico` is
    ''' non-zero, every grade is also copied to a second row for that period. For example,
    ''' `a.Periodo` = 2 and `periodoClassico` = 5 leave two rows per parameter and per domain, for
    ''' periods 2 and 5, with identical grade fields.
    ''' </summary>
    Public Sub GuardaAvaliacoes(aval As List(Of DTODominiosEParametros.Avaliacao), userIp As String, periodoClassico As Int32) Implements IDominiosEParametros.GuardaAvaliacoes
        Dim lDOM As New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection
        Dim lPAR As New DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection

        For Each a As DTODominiosEParametros.Avaliacao In aval
            Dim idLMN As Integer = a.Aluno.IDLinhaMatriculaNota

            For Each d As DTODominiosEParametros.Dominio In a.Dominios
                For Each p As DTODominiosEParametros.Parametro In d.Parametros
                    ' Each parameter costs one lookup and one save for its own period, plus one
                    ' more of each when the copy below runs.
                    Dim sp As DALENSINOBASICO.ProfessorSintesesAvaliacao = DB.Select.From(DALENSINOBASICO.ProfessorSintesesAvaliacao.Schema).Where(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Fk_LinhaMatriculaNota).IsEqualTo(idLMN).And(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Fk_ParametroCurriculoDisciplina).IsEqualTo(p.IDParametro).And(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Periodo).IsEqualTo(a.Periodo).And(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.AppItem).IsEqualTo(AppItem.MilaLia).ExecuteAsCollection(Of DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection).FirstOrDefault

                    If sp Is Nothing Then
                        sp = New DALENSINOBASICO.ProfessorSintesesAvaliacao
                    End If

                    sp.Fk_LinhaMatriculaNota = idLMN
                    sp.Fk_ParametroCurriculoDisciplina = p.IDParametro
                    sp.Nota = p.Nota
                    sp.Periodo = a.Periodo
                    sp.NotaDescricao = p.NotaDescritiva
                    sp.NotaPositiva = p.NotaPositiva
                    sp.AppItem = AppItem.MilaLia
                    sp.Save(userIp)
                    ' Only the key of the `a.Periodo` row goes back into the DTO. The copy's key
                    ' is not kept.
                    p.ID = sp.Pk_ProfessorSinteseAvaliacao

                    ' A `periodoClassico` of 0 turns the copy off.
                    If Not periodoClassico = 0 Then

                        Dim spc As DALENSINOBASICO.ProfessorSintesesAvaliacao = DB.Select.From(DALENSINOBASICO.ProfessorSintesesAvaliacao.Schema).Where(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Fk_LinhaMatriculaNota).IsEqualTo(idLMN).And(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Fk_ParametroCurriculoDisciplina).IsEqualTo(p.IDParametro).And(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Periodo).IsEqualTo(periodoClassico).And(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.AppItem).IsEqualTo(AppItem.MilaLia).ExecuteAsCollection(Of DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection).FirstOrDefault

                        If spc Is Nothing Then spc = New DALENSINOBASICO.ProfessorSintesesAvaliacao

                        spc.Fk_LinhaMatriculaNota = idLMN
                        spc.Fk_ParametroCurriculoDisciplina = p.IDParametro
                        spc.Nota = p.Nota
                        spc.NotaDescricao = p.NotaDescritiva
                        spc.NotaPositiva = p.NotaPositiva
                        spc.Periodo = periodoClassico

                        spc.AppItem = AppItem.MilaLia
                        spc.Save(userIp)
                    End If

                Next

                ' The domain lookup matches on `d.IDDominio`, so the "Sem domínio" group is found
                ' and saved under area id 0.
                Dim dom As DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao = DB.Select.From(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Schema).Where(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Fk_LinhaMatriculaNota).IsEqualTo(idLMN).And(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Fk_AreaParametroCurriculoDisciplina).IsEqualTo(d.IDDominio).And(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Periodo).IsEqualTo(a.Periodo).And(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.AppItem).IsEqualTo(AppItem.MilaLia).ExecuteAsCollection(Of DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection).FirstOrDefault

                If dom Is Nothing Then dom = New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao

                dom.Fk_LinhaMatriculaNota = idLMN
                dom.Fk_AreaParametroCurriculoDisciplina = d.IDDominio
                dom.Nota = d.Nota
                dom.Periodo = a.Periodo
                dom.NotaDescricao = d.NotaDescritiva
                dom.NotaPositiva = d.NotaPositiva
                dom.AppItem = AppItem.MilaLia
                dom.Save(userIp)
                d.ID = dom.Pk_ProfessorSinteseDominioAvaliacao

                ' The domain copy follows the same find-or-create rule as the parameter copy at
                ' 289. Its key is not written back to the DTO.
                If Not periodoClassico = 0 Then
                    Dim domc As DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao = DB.Select.From(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Schema).Where(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Fk_LinhaMatriculaNota).IsEqualTo(idLMN).And(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Fk_AreaParametroCurriculoDisciplina).IsEqualTo(d.IDDominio).And(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Periodo).IsEqualTo(periodoClassico).And(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.AppItem).IsEqualTo(AppItem.MilaLia).ExecuteAsCollection(Of DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection).FirstOrDefault

                    If domc Is Nothing Then domc = New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao

                    domc.Fk_LinhaMatriculaNota = idLMN
                    domc.Fk_AreaParametroCurriculoDisciplina = d.IDDominio
                    domc.Nota = d.Nota
                    domc.NotaDescricao = d.NotaDescritiva
                    domc.NotaPositiva = d.NotaPositiva
                    domc.Periodo = periodoClassico
                    domc.AppItem = AppItem.MilaLia
                    domc.Save(userIp)
                End If
            Next
        Next
    End Sub

    Public Function GetDominiosEParametrosDicSecundario(idMatriz As Integer, anoLetivo As Integer, idAno As Int32) As Dictionary(Of DALENSINOBASICO.AreaParametroCurriculoDisciplina, List(Of DALENSINOBASICO.ParametroSecundario)) Implements IDominiosEParametros.GetDominiosEParametrosDicSecundario
        Return Nothing
    End Function

    Public Function GetDominiosEParametrosDicProfissional(idMatriz As Integer, anoLetivo As Integer, idAno As Integer, numeroOfertaCurso As Integer) As Dictionary(Of DTOAreasParametrosCurriculos, List(Of DALENSINOBASICO.ParametroCurriculoDisciplina)) Implements IDominiosEParametros.GetDominiosEParametrosDicProfissional
        Return Nothing
    End Function

    Public Function LoadParametrosEDominiosProfissional(idTurma As Integer, idAno As Integer, numeroOfertaCurso As Integer, idDisciplina As Integer, idMatrizCurricular As Integer, idsOfertaTurno As List(Of Integer), porAluno As Boolean, idAluno As Integer, idMatricula As Integer, idLinhaMatricula As Integer, situacao As String, periodo As Integer, anoLetivo As Integer) As List(Of DTODominiosEParametros.Avaliacao) Implements IDominiosEParametros.LoadParametrosEDominiosProfissional
        Return Nothing
    End Function
End Class
