' Copies the curriculum parameter setup of the previous school year into a given year, and adds
' small queries over curriculum data. Both copy methods first add any missing areas and build a
' map from each old area pk to its current-year pk. They then copy each parameter not yet present,
' pointing it at the mapped area, and return how many rows they inserted. The secondary version
' also copies each parameter's school-year links and saves row by row, while the general version
' collects new rows and saves them in one batch. The other members check whether a year has
' parameters, split a class discipline's hours, delegate to other services, and hand a course's
' classes to the routine that adds disciplines.
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports InovarDal.DALENSINOBASICO
Imports System.Linq
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Namespace EnsinoBasico
Partial Public Class CurriculosServiceNovoLayout


    ''' <summary>
    ''' Copies from anoLectivo - 1 into anoLectivo and returns the count of new areas plus new
    ''' parameters. For example, 2 missing areas and 5 missing parameters return 7. Rows already
    ''' present and the cloned year links are not counted.
    ''' </summary>
    Public Function CopiaParametrosSecundarioAnoPassadoParaAnoActual(ByVal anoLectivo As Integer, ByVal user As String, ByVal ip As String) As Integer

        Dim anoLectivoPassado As Integer = anoLectivo - 1
        Dim countRegistos As Integer = 0


        ' Built once and passed to every Save in this method.
        Dim userSubsonic As String = UtilService.BuildBySubSonic(user, ip, 50)


        'Verificar AreaDisciplina
        Dim areasCollection As AreaParametroCurriculoDisciplinaCollection = DB.Select().From(AreaParametroCurriculoDisciplina.Schema).Where(AreaParametroCurriculoDisciplina.Columns.AnoLectivoAreaParametro).IsEqualTo(anoLectivoPassado).ExecuteAsCollection(Of AreaParametroCurriculoDisciplinaCollection)()
        ' Current-year areas are loaded once into a DataTable, so each comparison below is an
        ' in-memory Select rather than one query per area.
        Dim dtAreasAnoCorrente As DataTable = DB.Select().From(AreaParametroCurriculoDisciplina.Schema).Where(AreaParametroCurriculoDisciplina.Columns.AnoLectivoAreaParametro).IsEqualTo(anoLectivo).ExecuteDataSet().Tables(0)
        ' Every old area gets an entry here, either an existing current-year match or the newly
        ' saved row, and parameters below are re-pointed through it.
        Dim dcNovasAreasParametro As New Dictionary(Of Integer, Integer) 'key = pk area ano passado, value = pk area ano actual


        'Guardas as areas que faltam
        For Each aa In areasCollection
            Dim existe As Boolean = False

            ' An area counts as present when abbreviation, code, description, school and level all
            ' match. Single quotes are doubled so that DataTable.Select can parse text containing
            ' apostrophes, and the numeric keys go in unquoted.
            Dim filter As String = AreaParametroCurriculoDisciplina.Columns.AbreviaturaArea + " = '" + Replace(aa.AbreviaturaArea, "'", "''") + "' AND " + AreaParametroCurriculoDisciplina.Columns.Codigo + " = '" + Replace(aa.Codigo, "'", "''") + "' AND " + AreaParametroCurriculoDisciplina.Columns.DescricaoArea + " = '" + Replace(aa.DescricaoArea, "'", "''") + "' AND " + AreaParametroCurriculoDisciplina.Columns.Fk_Escola + " = " + CType(aa.Fk_Escola, String) + " AND " + AreaParametroCurriculoDisciplina.Columns.Fk_NivelEnsino + " = " + CType(aa.Fk_NivelEnsino, String)

            Dim areasActuais() As DataRow = dtAreasAnoCorrente.Select(filter)
            ' If several current rows match, the dictionary keeps the pk of the last one.
            For Each ac As DataRow In areasActuais
                If CType(ac.Item(AreaParametroCurriculoDisciplina.Columns.AnoLectivoAreaParametro), String) = CType(anoLectivo, String) Then
                    dcNovasAreasParametro(aa.Pk_AreaParametroCurriculoDisciplina) = ac.Item(AreaParametroCurriculoDisciplina.Columns.Pk_AreaParametroCurriculoDisciplina)
                End If
                existe = True
            Next

            ' Only unmatched areas are inserted, so running again for the same year adds no
            ' duplicate areas.
            If existe = False Then
                Dim newArea As New AreaParametroCurriculoDisciplina
                newArea.AbreviaturaArea = aa.AbreviaturaArea
                newArea.AnoLectivoAreaParametro = anoLectivo
                newArea.Codigo = aa.Codigo
                newArea.DescricaoArea = aa.DescricaoArea
                newArea.Fk_Escola = aa.Fk_Escola
                newArea.Fk_NivelEnsino = aa.Fk_NivelEnsino
                newArea.Save(userSubsonic)
                ' Read after Save, so it holds the pk of the row just inserted.
                dcNovasAreasParametro(aa.Pk_AreaParametroCurriculoDisciplina) = newArea.Pk_AreaParametroCurriculoDisciplina

                countRegistos += 1
            End If
        Next


        'Paremtros secudnarios ano actual
        Dim AllParametrosSecundariosAnoPassado As ParametroSecundarioCollection = DB.Select().From(ParametroSecundario.Schema).Where(ParametroSecundario.Columns.AnoLectivo).IsEqualTo(anoLectivoPassado).ExecuteAsCollection(Of ParametroSecundarioCollection)()
        ' With no old parameters the child query is skipped and an empty list is used, so no IN
        ' clause with zero values is built. Otherwise all year links of the old parameters are
        ' fetched at once and filtered in memory per parameter.
        Dim AllParametroSecundarioAnoEscolar As List(Of ParametroSecundarioAnoEscolar) = If(AllParametrosSecundariosAnoPassado.Count = 0, New List(Of ParametroSecundarioAnoEscolar)(), (New ParametroSecundarioAnoEscolarCollection()).Where(ParametroSecundarioAnoEscolar.Columns.Fk_Parametro, SubSonic.Comparison.In, AllParametrosSecundariosAnoPassado.Distinct(ParametroSecundario.Columns.Pk_ParametroSecundario)).Load().GetList())
        ' Current-year parameters, used only for the duplicate check below.
        Dim dsParamtros As DataSet = DB.Select().From(ParametroSecundario.Schema).Where(ParametroSecundario.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet()


        For Each ps In AllParametrosSecundariosAnoPassado
            Dim existe As Boolean = False

            'existe area para associar

            Dim idArea As Integer = 0
            ' An old parameter whose area has no entry keeps idArea 0, and that 0 is used both in
            ' the filter and on the new row.
            If dcNovasAreasParametro.ContainsKey(ps.Fk_AreaParametro) Then
                idArea = dcNovasAreasParametro(ps.Fk_AreaParametro)
            End If

            ' A parameter is treated as existing when the current year already has one with the
            ' same discipline and mapped area. Text, code, group and type are not compared.
            Dim filterParam As String = ParametroSecundario.Columns.Fk_Disciplina + " = " + CType(ps.Fk_Disciplina, String) + " AND " + ParametroSecundario.Columns.Fk_AreaParametro + " = " + CType(idArea, String)
            If dsParamtros.Tables(0).Select(filterParam).Count > 0 Then
                existe = True
            End If


            If existe = False Then

                Dim newPS As New ParametroSecundario
                newPS.AnoLectivo = anoLectivo
                newPS.Fk_AreaParametro = idArea
                newPS.Fk_Disciplina = ps.Fk_Disciplina
                newPS.Parametro = ps.Parametro
                newPS.Fk_GrupoOpcaoDisciplinar = ps.Fk_GrupoOpcaoDisciplinar
                newPS.Fk_TipoDisciplina = ps.Fk_TipoDisciplina
                newPS.Codigo = ps.Codigo
                ' Saved immediately, unlike the batch in the other copy method, because the new pk
                ' is needed by its year links just below.
                newPS.Save(userSubsonic)

                'gravar os anosAssociados;

                For Each pseA In AllParametroSecundarioAnoEscolar.FindAll(Function(params As ParametroSecundarioAnoEscolar) params.Fk_Parametro = ps.Pk_ParametroSecundario)
                    Dim newAno As New ParametroSecundarioAnoEscolar

                    newAno.Disponivel = pseA.Disponivel
                    newAno.Fk_AnoEscolar = pseA.Fk_AnoEscolar
                    newAno.Fk_Parametro = newPS.Pk_ParametroSecundario
                    newAno.Save(userSubsonic)

                Next


                countRegistos += 1
            End If
        Next

        Dim log As New LogService(user, ip)
        ' Logs both years and the number of inserted rows. It runs even when the count is 0.
        log.SetLog("60DF5F2E-BB91-4439-AD5C-14B4273B450E", "Parametros secundario copiados do ano lectivo {0} para o {1}. Numero registos copiados: {2}.".FormatWith(anoLectivoPassado, anoLectivo, countRegistos), Nothing, "")
        Return countRegistos
    End Function

    ''' <summary>
    ''' Same area step as the secondary copy. Curriculum parameters are then matched by matrix and
    ''' mapped area, and they have no child rows to clone.
    ''' </summary>
    Public Function CopiaParametrosAnoPassadoParaAnoActual(ByVal anoLectivo As Integer, ByVal user As String, ByVal ip As String) As Integer

        Dim anoLectivoPassado As Integer = anoLectivo - 1
        Dim countRegistos As Integer = 0


        'Verificar AreaDisciplina
        Dim areasCollection As AreaParametroCurriculoDisciplinaCollection = DB.Select().From(AreaParametroCurriculoDisciplina.Schema).Where(AreaParametroCurriculoDisciplina.Columns.AnoLectivoAreaParametro).IsEqualTo(anoLectivoPassado).ExecuteAsCollection(Of AreaParametroCurriculoDisciplinaCollection)()
        Dim dtAreasAnoCorrente As DataTable = DB.Select().From(AreaParametroCurriculoDisciplina.Schema).Where(AreaParametroCurriculoDisciplina.Columns.AnoLectivoAreaParametro).IsEqualTo(anoLectivo).ExecuteDataSet().Tables(0)

        Dim dcNovasAreasParametro As New Dictionary(Of Integer, Integer) 'key = pk area ano passado, value = pk area ano actual

        'Guardas as areas que faltam
        For Each aa In areasCollection
            Dim existe As Boolean = False

            Dim filter As String = AreaParametroCurriculoDisciplina.Columns.AbreviaturaArea + " = '" + Replace(aa.AbreviaturaArea, "'", "''") + "' AND " + AreaParametroCurriculoDisciplina.Columns.Codigo + " = '" + Replace(aa.Codigo, "'", "''") + "' AND " + AreaParametroCurriculoDisciplina.Columns.DescricaoArea + " = '" + Replace(aa.DescricaoArea, "'", "''") + "' AND " + AreaParametroCurriculoDisciplina.Columns.Fk_Escola + " = " + CType(aa.Fk_Escola, String) + " AND " + AreaParametroCurriculoDisciplina.Columns.Fk_NivelEnsino + " = " + CType(aa.Fk_NivelEnsino, String)

            Dim areasActuais() As DataRow = dtAreasAnoCorrente.Select(filter)
            For Each ac As DataRow In areasActuais
                If CType(ac.Item(AreaParametroCurriculoDisciplina.Columns.AnoLectivoAreaParametro), String) = CType(anoLectivo, String) Then
                    dcNovasAreasParametro(aa.Pk_AreaParametroCurriculoDisciplina) = ac.Item(AreaParametroCurriculoDisciplina.Columns.Pk_AreaParametroCurriculoDisciplina)
                End If
                existe = True
            Next

            If existe = False Then
                Dim newArea As New AreaParametroCurriculoDisciplina
                newArea.AbreviaturaArea = aa.AbreviaturaArea
                newArea.AnoLectivoAreaParametro = anoLectivo
                newArea.Codigo = aa.Codigo
                newArea.DescricaoArea = aa.DescricaoArea
                newArea.Fk_Escola = aa.Fk_Escola
                newArea.Fk_NivelEnsino = aa.Fk_NivelEnsino
                newArea.Save(UtilService.BuildBySubSonic(user, ip, 50))
                dcNovasAreasParametro(aa.Pk_AreaParametroCurriculoDisciplina) = newArea.Pk_AreaParametroCurriculoDisciplina

                countRegistos += 1
            End If
        Next


        'Parametros
        Dim rows As ParametroCurriculoDisciplinaCollection = DB.Select().From(ParametroCurriculoDisciplina.Schema).Where(ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLectivoPassado).ExecuteAsCollection(Of ParametroCurriculoDisciplinaCollection)()
        Dim dsParamtros As DataSet = DB.Select().From(ParametroCurriculoDisciplina.Schema).Where(ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLectivo).ExecuteDataSet()

        ' New parameters are collected here and written in one BatchSave after the loop, whereas
        ' new areas are saved as they are found.
        Dim novosParams As New ParametroCurriculoDisciplinaCollection()

        For Each pcd In rows
            Dim existe As Boolean = False

            'existe area para associar
            Dim idArea As Integer = 0
            ' As in the secondary copy, an unmapped area leaves idArea at 0 for both the check and
            ' the new row.
            If dcNovasAreasParametro.ContainsKey(pcd.Fk_AreaParametroCurriculoDisciplina) Then
                idArea = dcNovasAreasParametro(pcd.Fk_AreaParametroCurriculoDisciplina)
            End If

            ' Duplicate test uses only matrix and mapped area. Parametro text and OrdemParametro
            ' are copied but not compared.
            Dim filterParam As String = ParametroCurriculoDisciplina.Columns.Fk_MatrizCurricular + " = " + CType(pcd.Fk_MatrizCurricular, String) + " AND " + ParametroCurriculoDisciplina.Columns.Fk_AreaParametroCurriculoDisciplina + " = " + CType(idArea, String)
            If dsParamtros.Tables(0).Select(filterParam).Count > 0 Then
                existe = True
            End If

            If existe = False Then
                Dim newPD As New ParametroCurriculoDisciplina
                newPD.AnoLectivoParametro = anoLectivo
                newPD.Fk_AreaParametroCurriculoDisciplina = idArea
                newPD.Fk_MatrizCurricular = pcd.Fk_MatrizCurricular
                newPD.Parametro = pcd.Parametro
                newPD.OrdemParametro = pcd.OrdemParametro
                novosParams.Add(newPD)

                countRegistos += 1
            End If
        Next

        ' Every new parameter is written here, after all duplicate checks have run against the
        ' rows loaded before the loop.
        novosParams.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))

        Dim log As New LogService(user, ip)
        log.SetLog("6B2321E6-AE46-4964-86F2-60D9FF6BD3F1", "Parametros copiados do ano lectivo {0} para o {1}. Numero registos copiados: {2}.".FormatWith(anoLectivoPassado, anoLectivo, countRegistos), Nothing, "")
        Return countRegistos
    End Function


    Public Function VerificaExisteParametrosAnoLectivo(ByVal anoLectivo As Integer) As Boolean

        'Parametros
        Dim dsParamtros As DataSet = DB.Select().From(ParametroCurriculoDisciplina.Schema).Where(ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLectivo).ExecuteDataSet()
        ' True when at least one curriculum parameter row exists for that year.
        Return dsParamtros.Tables(0).Rows.Count > 0
    End Function

    Public Function VerificaExisteParametrosSecundarioAnoLectivo(ByVal anoLectivo As Integer) As Boolean

        'Parametros
        Dim dsParamtros As DataSet = DB.Select().From(ParametroSecundario.Schema).Where(ParametroSecundario.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet()
        ' Same check against the secondary parameter table.
        Return dsParamtros.Tables(0).Rows.Count > 0
    End Function

    ''' <summary>
    ''' For one class, reads every curriculum matrix offered to it whose discipline is 78, in Ordem
    ''' order, and splits each matrix's hours using its distribution rows.
    ''' </summary>
    Public Function DaCargaHorariaDisciplinaECT(ByVal idTurma As Integer) As List(Of DTODisciplinasCurso)
        Dim listaDisciplinas As New List(Of DTODisciplinasCurso)()

        Dim disciplinasECT As DataTable = DB.Select(MatrizCurricular.Columns.Fk_Curso, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.CargaHorariaTotal,
                                      MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, MatrizCurricular.Columns.Pk_MatrizCurricular, MatrizCurricular.Columns.Ordem,
                                      Disciplina.Columns.NomeExtenso).From(OfertaCurricular.Schema).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).Where(Turma.Columns.Pk_Turma).IsEqualTo(idTurma).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(78).OrderAsc(MatrizCurricular.Columns.Ordem).ExecuteDataSet().Tables(0)

        Dim idsDisciplinasECt As List(Of Integer) = disciplinasECT.Distinct(Of Integer)(MatrizCurricular.Columns.Pk_MatrizCurricular)
        ' Returns an empty list before the distribution query, so no IN clause with zero ids is
        ' built.
        If idsDisciplinasECt.Count = 0 Then Return listaDisciplinas

        ' All distribution rows of those matrices are loaded in one query and then filtered per
        ' matrix in memory.
        Dim DistribuicaoCurricularDisciplina As DataTable = DB.Select().From(DistribuicaoCurricular.Schema).Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).In(idsDisciplinasECt).OrderAsc(DistribuicaoCurricular.Columns.Ordem).ExecuteDataSet().Tables(0)

        For Each row As DataRow In disciplinasECT.Rows
            Dim cargaHorariaOPT As Integer = 0
            Dim cargaHorariaObrig As Integer = 0

            Dim cargaComOpt As Integer = 0
            Dim cargaComObrig As Integer = 0

            'Verificar a carga horaria da disciplina
            Dim rowsDistribuicao As DataRow() = DistribuicaoCurricularDisciplina.Select(DistribuicaoCurricular.Columns.Fk_MatrizCurricular + " = " + CType(CInt(row(MatrizCurricular.Columns.Pk_MatrizCurricular)), String))
            For Each rowDistribuicao As DataRow In rowsDistribuicao
                ' The split depends on how many distribution rows the matrix has. One row gives
                ' all its hours to cargaHorariaOPT. Two rows are split by year. Zero or more than
                ' two rows leave both values at 0.
                If rowsDistribuicao.Count() = 1 Then
                    'Disciplina sem espliccao
                    cargaHorariaOPT = rowDistribuicao.Item(DistribuicaoCurricular.Columns.CargaHoraria)
                    cargaComOpt = rowDistribuicao.Item(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular)
                ElseIf rowsDistribuicao.Count() = 2 Then
                    'disciplina espliccao primeiro ano
                    Select Case CType(rowDistribuicao.Item(DistribuicaoCurricular.Columns.Fk_Ano), Integer)
                        ' With two rows, years 7, 8, 10 and 12 fill the first value and years 9
                        ' and 11 fill the second. For example, rows for year 10 with 3 hours and
                        ' year 11 with 2 hours give OPT 3 and Obrig 2. If both rows fall in the
                        ' same group, the later row in Ordem overwrites the earlier one.
                        Case EnumAnoEscolar.AnoEscolar7, EnumAnoEscolar.AnoEscolar8, EnumAnoEscolar.AnoEscolar10, EnumAnoEscolar.AnoEscolar12
                            cargaHorariaOPT = rowDistribuicao.Item(DistribuicaoCurricular.Columns.CargaHoraria)
                            cargaComOpt = rowDistribuicao.Item(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular)
                        Case EnumAnoEscolar.AnoEscolar9, EnumAnoEscolar.AnoEscolar11 'Segundo ano da disciplina, carga horaria 
                            cargaHorariaObrig = rowDistribuicao.Item(DistribuicaoCurricular.Columns.CargaHoraria)
                            cargaComObrig = rowDistribuicao.Item(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular)
                    End Select
                End If
            Next

            ' The total passed is OPT plus Obrig, so 3 and 2 give 5. The matrix's own
            ' CargaHorariaTotal is passed separately.
            listaDisciplinas.Add(New DTODisciplinasCurso(CType(row(MatrizCurricular.Columns.Pk_MatrizCurricular), Integer),
                                                        row.Item(MatrizCurricular.Columns.Fk_Disciplina),
                                                        CType(row.Item(Disciplina.Columns.NomeExtenso), String),
                                                        row.Item(MatrizCurricular.Columns.CargaHorariaTotal),
                                                        row.Item(MatrizCurricular.Columns.Ordem),
                                                        cargaHorariaOPT, cargaHorariaObrig, cargaHorariaOPT + cargaHorariaObrig, 0, ""))
        Next

        Return listaDisciplinas

    End Function

    Public Function DaNomeAnoAbreviadoParaTurma(ByVal pkAno As Integer) As String
        ' Loads the school-year name record by its pk and returns its abbreviated form for
        ' classes.
        Dim nomeAno As New GalmelioDal.DALIDENT.NomeAnoEscolar(pkAno)
        Return nomeAno.NomeAbreviadoParaTurma

    End Function

    Public Function DaListaNotasAvaliacaoQuantitativa(ByVal idEscola As Integer, ByVal idNivelEnsino As Integer, ByVal todos As Boolean) As List(Of DTOTipoAvaliacao)

        Dim serv As New CurriculosService
        ' Delegates to CurriculosService, fixing the area to Pedagogica and the last flag to True.
        Return serv.DaListaNotasAvaliacao(idEscola, idNivelEnsino, todos, DTOTipoAvaliacao.enumAreaPeriodo.Pedagogica, True)

    End Function

    ''' <summary>
    ''' Finds the course of the given matrices and passes every class of that course in anoLectivo
    ''' to AdicionaDisciplinasNasTurmasEMatriculaAlunos.
    ''' </summary>
    Public Sub ActualizaDisciplinasTurmas(idsMatrizCurricular As IEnumerable(Of Integer), ByVal anoLectivo As Integer, ByVal user As String, ByVal ip As String)

        ' Nothing to do without matrix ids, and an empty list would also make the IN query below
        ' invalid.
        If (idsMatrizCurricular.Count = 0) Then Return
        ' ExecuteScalar takes the course of the first returned row only, so all ids are expected
        ' to belong to one course.
        Dim idCurso As Integer = DB.Select(MatrizCurricular.Columns.Fk_Curso).From(MatrizCurricular.Schema).Where(MatrizCurricular.Columns.Pk_MatrizCurricular).In(idsMatrizCurricular).ExecuteScalar(Of Integer)()

        ' Grouping on Pk_Turma returns each class once, even when it has several offers from
        ' matrices of the course.
        Dim query As SubSonic.SqlQuery = DB.Select(
            SubsonicExtensions.Group(Turma.Pk_TurmaColumn, "Pk_Turma")
            ).From(Turma.Schema).
        InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
        InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
            Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo)

        ' Using disposes the DataTable once the classes have been handed on.
        Using dt As DataTable = query.ExecuteDataSet().Tables(0)
            ' No classes of that course in the year means no further call.
            If (dt.Rows.Count = 0) Then Return
            AdicionaDisciplinasNasTurmasEMatriculaAlunos(dt.Distinct("Pk_Turma"), idsMatrizCurricular, user, ip)
        End Using

    End Sub

End Class
End Namespace
