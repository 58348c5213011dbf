' Manages curriculum evaluation parameters for a curricular matrix and school year: it lists them
' with their areas and per-school-year availability, saves them, and checks whether grades already
' use them. Each parameter row (ParametroCurriculoDisciplina) owns child rows in
' ParametroCurriculoDisciplinaAnoEscolar, one per school year, and their Disponivel flag marks the
' years where the parameter applies. Every save writes the parent first so the children can take
' its key. Listing parameters also creates missing child rows, so a read can write to the
' database. The grade checks feed VerificaPodeApagarParametroDisciplinaCurriculo, which allows
' deletion only when no grade refers to the parameter.
Imports Newtonsoft.Json.Linq
Imports SubSonic

Imports InovarDal
Imports InovarDal.DALENSINOBASICO

Imports MilaLia.Core

Imports TalroZo.EnsinoBasico.ParametroAvaliacao
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico

    Partial Public Class CurriculosService

#Region "GESTAO PARAMETROS CURRICULO"

        ''' <summary>
        ''' Returns the parameters of one matrix, year and app, ordered by OrdemParametro, each with
        ''' its area name and one AnoDisponivel per stored year row. Passing a numeroOfertaCurso of
        ''' 0 or less skips the offer filter and returns the parameters of every offer. A value of
        ''' 2, for example, returns only rows stored with NumeroOfertaCurso 2.
        ''' </summary>
        Public Function DaListaParametrosDisciplinaCurriculo(pkMatrizCurricular As Integer, numeroOfertaCurso As Integer, anosParaDisp As List(Of DALDTOs.DTONomeAnoEscolar), anoLectivo As Integer, app As [Shared].AppItem) As List(Of DALDTOs.DTOParametroCurriculoDisciplina)

            Dim lista As New List(Of DALDTOs.DTOParametroCurriculoDisciplina)

            Dim query = DB.Select.From(ParametroCurriculoDisciplina.Schema)
            query.Where(ParametroCurriculoDisciplina.Columns.Fk_MatrizCurricular).IsEqualTo(pkMatrizCurricular).And(ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLectivo).And(ParametroCurriculoDisciplina.Columns.AppItem).IsEqualTo(app)
            If numeroOfertaCurso > 0 Then
                query.And(ParametroCurriculoDisciplina.Columns.NumeroOfertaCurso).IsEqualTo(numeroOfertaCurso)
            End If

            Dim lstParam = query.OrderAsc(ParametroCurriculoDisciplina.Columns.OrdemParametro).ExecuteAsCollection(Of ParametroCurriculoDisciplinaCollection)

            ' Loads the year rows of all listed parameters in one query rather than one query per
            ' parameter. The loop below splits them per parameter.
            Dim lstParametrosDispDominios = (New ParametroCurriculoDisciplinaAnoEscolarCollection).Where(ParametroCurriculoDisciplinaAnoEscolar.Columns.Fk_Parametro, Comparison.In, lstParam.Select(Function(x) x.Pk_ParametroCurriculoDisciplina).Distinct).Load.GetList

            ' Areas come from one lookup keyed by area id. A parameter whose area is not found
            ' gets an empty area name instead of failing.
            Dim dic As Dictionary(Of Integer, AreaParametroCurriculoDisciplina) = UtilService.HashAreaParametroCurriculoDisciplina(lstParam.Select(Function(x) x.Fk_AreaParametroCurriculoDisciplina))

            For Each item In lstParam
                Dim nomeArea As String = ""
                If dic.ContainsKey(item.Fk_AreaParametroCurriculoDisciplina) Then
                    nomeArea = dic(item.Fk_AreaParametroCurriculoDisciplina).DescricaoArea
                End If

                Dim dtoParam As New DALDTOs.DTOParametroCurriculoDisciplina(item.Pk_ParametroCurriculoDisciplina, item.Fk_MatrizCurricular, item.NumeroOfertaCurso, item.Parametro, item.Fk_AreaParametroCurriculoDisciplina, nomeArea, anoLectivo, item.OrdemParametro)
                dtoParam.App = app

                ' FindAll returns a new list, so adding freshly saved rows to it below leaves
                ' lstParametrosDispDominios unchanged.
                Dim listaDispParametro = lstParametrosDispDominios.FindAll(Function(x) x.Fk_Parametro = item.Pk_ParametroCurriculoDisciplina)


                ' —–– num ano em que o parametro não tem disponibilidade definida ——
                ' Listing has a side effect: each entry of anosParaDisp that has no year row for
                ' the parameter gets one saved row, so later calls find it and skip it.
                For Each novoAno In anosParaDisp
                    If Not listaDispParametro.Any(Function(x) x.Fk_AnoEscolar = novoAno.PK_NomeAnoEscolar) Then
                        Dim lineToAdd As New ParametroCurriculoDisciplinaAnoEscolar
                        lineToAdd.Fk_AnoEscolar = novoAno.PK_NomeAnoEscolar
                        lineToAdd.Fk_Parametro = item.Pk_ParametroCurriculoDisciplina
                        lineToAdd.Save()
                        listaDispParametro.Add(lineToAdd)
                    End If
                Next

                ' The DTO gets every year row of the parameter. That includes years not in
                ' anosParaDisp and the rows just created.
                For Each disp In listaDispParametro
                    dtoParam.AnosDisponiveis.Add(New DTOParametroAvaliacao.AnoDisponivel() With {
                                               .Id = disp.Pk_ParametroCurriculoDisciplinaAnoEscolar,
                                               .IdAno = disp.Fk_AnoEscolar,
                                               .Disponivel = disp.Disponivel
                                           })
                Next

                lista.Add(dtoParam)

            Next

            Return lista


        End Function


        ''' <summary>
        ''' Chooses the service by the course's teaching level. When VerificaNivelPeloCurso marks
        ''' the matrix's course as Secundario, the EnsinoSecundario service builds the list;
        ''' otherwise the two-argument overload of this class does.
        ''' </summary>
        Public Function DaListaParametrosDisciplinaCurriculoBasicoOuSecundario(pkMatrizCurricular As Integer, anoLectivo As Integer) As List(Of DALDTOs.DTOParametroCurriculoDisciplina)

            Dim objTurmaService As New TurmaServiceNovoLayout

            Dim mc = New MatrizCurricular(pkMatrizCurricular)

            Dim dicNiveisEnsino = objTurmaService.VerificaNivelPeloCurso(mc.Fk_Curso)

            If dicNiveisEnsino(NivelEnsino.Secundario) Then
                Dim objCurriculoServiceSec As New TalroZo.EnsinoSecundario.CurriculosService
                Return objCurriculoServiceSec.DaListaParametrosDisciplinaCurriculo(pkMatrizCurricular, anoLectivo)
            Else
                Return DaListaParametrosDisciplinaCurriculo(pkMatrizCurricular, anoLectivo)
            End If

        End Function

        ''' <summary>
        ''' Returns each area (domain) that has at least one GalmelioRecorrente parameter for the
        ''' matrix and year available in school year idAno. Available means the parameter has a year
        ''' row for idAno whose Disponivel is not 0.
        ''' </summary>
        Public Function DaListaDominiosDisciplina(pkMatrizCurricular As Integer, anoLectivo As Integer, idAno As Integer) As List(Of DALDTOs.DTOAreasParametrosCurriculos)
            Dim lista As New List(Of DALDTOs.DTOAreasParametrosCurriculos)
            ' The Group on the area column collapses the parameters, so each area appears once
            ' however many parameters it has.
            Dim dt = DB.Select(SubsonicExtensions.Group(ParametroCurriculoDisciplina.Fk_AreaParametroCurriculoDisciplinaColumn, "Fk_AreaParametroCurriculoDisciplina")).From(ParametroCurriculoDisciplina.Schema).InnerJoin(ParametroCurriculoDisciplinaAnoEscolar.Fk_ParametroColumn, ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn).Where(ParametroCurriculoDisciplina.Columns.Fk_MatrizCurricular).IsEqualTo(pkMatrizCurricular).And(ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLectivo).And(ParametroCurriculoDisciplinaAnoEscolar.Columns.Fk_AnoEscolar).IsEqualTo(idAno).And(ParametroCurriculoDisciplinaAnoEscolar.Columns.Disponivel).IsNotEqualTo(0).And(ParametroCurriculoDisciplina.Columns.AppItem).IsEqualTo([Shared].AppItem.GalmelioRecorrente).ExecuteDataSet.Tables(0)

            Dim dic = UtilService.HashAreaParametroCurriculoDisciplina(DataTables.Distinct(dt, "Fk_AreaParametroCurriculoDisciplina"))

            For Each row As DataRow In dt.Rows

                Dim descricaoArea As String = ""
                Dim codigoArea As String = ""
                Dim abreviaturaArea As String = ""
                Dim fkNivelEnsino As Integer = 0
                Dim anoLectivoArea As Integer = 0
                Dim ordemArea As Integer = 0
                Dim pkArea As Integer = CInt(row("FK_AreaParametroCurriculoDisciplina"))

                ' An area missing from the lookup still yields a DTO, with empty texts and zero
                ' level, year and order.
                If dic.ContainsKey(pkArea) Then
                    Dim _area = dic(pkArea)
                    descricaoArea = _area.DescricaoArea
                    codigoArea = _area.Codigo
                    abreviaturaArea = _area.AbreviaturaArea
                    fkNivelEnsino = _area.Fk_NivelEnsino
                    anoLectivoArea = _area.AnoLectivoAreaParametro
                    ordemArea = _area.OrdemArea
                End If

                lista.Add(New DALDTOs.DTOAreasParametrosCurriculos() _
                    .NewDTO(pkArea, codigoArea, abreviaturaArea, descricaoArea, fkNivelEnsino, anoLectivoArea, ordemArea, [Shared].AppItem.GalmelioRecorrente))
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Saves a batch of edited parameters from DTOs. Each parameter is saved before its year
        ''' rows so that a newly inserted parameter's key is available for Fk_Parametro.
        ''' </summary>
        Public Sub GravaParametrosDisciplinaCurriculo(lista As List(Of DALDTOs.DTOParametroCurriculoDisciplina), user As String, ip As String)

            For Each param In lista

                ' Loads the parameter by key. When no row matches, the object is new and Save
                ' inserts it; otherwise Save updates the existing row.
                Dim objPC = New ParametroCurriculoDisciplina(param.PK_ParametroCurriculoDisciplina)

                objPC.Fk_MatrizCurricular = param.FK_MatrizCurricular
                objPC.NumeroOfertaCurso = param.NumeroOfertaCurso
                objPC.Parametro = param.Parametro
                objPC.Fk_AreaParametroCurriculoDisciplina = param.FK_AreaParametroCurriculoDisciplina
                objPC.AnoLectivoParametro = param.AnoLectivo_Parametro
                objPC.OrdemParametro = param.OrdemParametro
                objPC.AppItem = CInt(param.App)

                objPC.Save(UtilService.BuildBySubSonic(user, ip, 50))


                ' anos disponiveis
                For Each ano In param.AnosDisponiveis
                    Dim anoDisp As New ParametroCurriculoDisciplinaAnoEscolar(ano.Id)
                    anoDisp.Fk_AnoEscolar = ano.IdAno
                    ' The key is taken from the saved object, not from the DTO, so the year rows
                    ' of a new parameter point at its freshly assigned key.
                    anoDisp.Fk_Parametro = objPC.Pk_ParametroCurriculoDisciplina
                    anoDisp.Disponivel = ano.Disponivel
                    anoDisp.AppItem = CInt(param.App)
                    anoDisp.Save(UtilService.BuildBySubSonic(user, ip, 50))
                Next

            Next

        End Sub

        ''' <summary>
        ''' Single-parameter version of the batch save. It writes the parameter's key back into the
        ''' DTO so the caller learns the id of a newly inserted row. Year-row ids in
        ''' d.AnosDisponiveis are not updated.
        ''' </summary>
        Public Function GravaParametro(d As DALDTOs.DTOParametroCurriculoDisciplina, user As String, ip As String) As DALDTOs.DTOParametroCurriculoDisciplina

            'NEW VERSION REACT
            Dim objPC = New ParametroCurriculoDisciplina(d.PK_ParametroCurriculoDisciplina)
            objPC.Fk_MatrizCurricular = d.FK_MatrizCurricular
            objPC.NumeroOfertaCurso = d.NumeroOfertaCurso
            objPC.Parametro = d.Parametro
            objPC.Fk_AreaParametroCurriculoDisciplina = d.FK_AreaParametroCurriculoDisciplina
            objPC.AnoLectivoParametro = d.AnoLectivo_Parametro
            objPC.OrdemParametro = d.OrdemParametro
            objPC.AppItem = CInt(d.App)
            objPC.Save(UtilService.BuildBySubSonic(user, ip, 50))

            ' anos disponiveis
            For Each ano In d.AnosDisponiveis
                Dim anoDisp As New ParametroCurriculoDisciplinaAnoEscolar(ano.Id)
                anoDisp.Fk_AnoEscolar = ano.IdAno
                anoDisp.Fk_Parametro = objPC.Pk_ParametroCurriculoDisciplina
                anoDisp.Disponivel = ano.Disponivel
                anoDisp.AppItem = CInt(d.App)
                anoDisp.Save(UtilService.BuildBySubSonic(user, ip, 50))
            Next

            d.PK_ParametroCurriculoDisciplina = objPC.Pk_ParametroCurriculoDisciplina
            Return d

        End Function
        ''' <summary>
        ''' Saves one parameter from separate values and returns its key. An existing parameter's
        ''' current state is logged before any field changes, so the log holds the values about to
        ''' be overwritten.
        ''' </summary>
        Public Function GravaParametro(pkParametro As Integer, fkMatrizCurricular As Integer, parametro As String, fkDominio As Integer, anoLectivo As Integer, user As String, ip As String, ordem As Integer, anosDisponiveis As List(Of DTOParametroAvaliacao.AnoDisponivel)) As Integer


            Dim objPC = New ParametroCurriculoDisciplina(pkParametro)

            Dim objLogService As New LogService(user, ip)

            ' New parameters are not logged because they have no previous state.
            If Not objPC.IsNew Then
                objLogService.SetLog(Of ParametroCurriculoDisciplina)("1C7A8987-CA78-411B-99DA-19FDD6F03D3C", objPC)
            End If

            objPC.AnoLectivoParametro = anoLectivo
            objPC.Fk_AreaParametroCurriculoDisciplina = fkDominio
            objPC.Fk_MatrizCurricular = fkMatrizCurricular
            ' With offer number 0, the listing finds this parameter only when called with a
            ' numeroOfertaCurso of 0 or less, because a positive value filters for equality.
            objPC.NumeroOfertaCurso = 0
            objPC.Parametro = parametro
            objPC.OrdemParametro = ordem
            ' This overload always stores GalmelioRecorrente on the parameter and its year rows,
            ' whatever the caller uses.
            objPC.AppItem = [Shared].AppItem.GalmelioRecorrente

            objPC.Save(UtilService.BuildBySubSonic(user, ip, 50))

            ' anos disponiveis
            For Each ano In anosDisponiveis
                ' Year rows whose Id matches a stored row are updated. The others are inserted and
                ' linked to objPC.
                Dim anoDisp As New ParametroCurriculoDisciplinaAnoEscolar(ano.Id)
                anoDisp.Fk_AnoEscolar = ano.IdAno
                anoDisp.Fk_Parametro = objPC.Pk_ParametroCurriculoDisciplina
                anoDisp.Disponivel = ano.Disponivel
                anoDisp.AppItem = [Shared].AppItem.GalmelioRecorrente
                anoDisp.Save(UtilService.BuildBySubSonic(user, ip, 50))
            Next

            Return objPC.Pk_ParametroCurriculoDisciplina
        End Function

        ''' <summary>
        ''' Looks for a matrix of the same discipline and teaching level that already has parameters
        ''' in anoLectivo, and returns the highest such Pk_MatrizCurricular or 0. The given matrix
        ''' is not excluded, so it returns its own key when it has parameters and holds the highest
        ''' key.
        ''' </summary>
        Public Function VerificaJaExistemParametrosDisciplinaOutroCurriculo(pkMatrizCurricular As Integer, anoLectivo As Integer) As Integer

            Dim dt = DB.Select(MatrizCurricular.Columns.Fk_Disciplina, Curso.Columns.Fk_NivelEnsino).From(MatrizCurricular.Schema).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).Where(MatrizCurricular.Columns.Pk_MatrizCurricular).IsEqualTo(pkMatrizCurricular).ExecuteDataSet.Tables(0)

            ' An unknown matrix has no discipline or level to compare, so the result is 0.
            If dt.Rows.Count = 0 Then
                Return 0
            Else
                Dim Fk_Disciplina As Integer = DataRows.Try(dt.Rows(0), MatrizCurricular.Columns.Fk_Disciplina, 0)
                Dim fk_nivelEnsino As Integer = DataRows.Try(dt.Rows(0), Curso.Columns.Fk_NivelEnsino, 0)

                ' Max without grouping yields a single row, and the id is read from it with a
                ' default of 0.
                dt = DB.Select(New Aggregate(MatrizCurricular.Pk_MatrizCurricularColumn, "Pk_MatrizCurricular", AggregateFunction.Max)).From(ParametroCurriculoDisciplina.Schema).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, ParametroCurriculoDisciplina.Fk_MatrizCurricularColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(Fk_Disciplina).And(Curso.Columns.Fk_NivelEnsino).IsEqualTo(fk_nivelEnsino).And(ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0)

                Return DataRows.Try(dt.Rows(0), "Pk_MatrizCurricular", 0)
            End If

        End Function

        ''' <summary>
        ''' A parameter can be deleted only when no grade refers to it, interim grades included.
        ''' Blank grades ("" or "--") don't block deletion because IncluirNotasVazias keeps its
        ''' default of False.
        ''' </summary>
        Public Function VerificaPodeApagarParametroDisciplinaCurriculo(pkParametro As Integer, isSec As Boolean) As Boolean

            Return Not VerificaSeParametroTemNotas(pkParametro, True, isSec)


        End Function

        Public Function VerificaSeParametroTemNotas(pkParametroCurriculoDisciplina As Integer, incluirIntercalares As Boolean, eSecundario As Boolean, Optional IncluirNotasVazias As Boolean = False) As Boolean
            ' The batch result holds keys only for parameters that have grades, so a missing key
            ' reads as False.
            Return VerificaSeParametrosTemNotas({pkParametroCurriculoDisciplina}, incluirIntercalares, eSecundario, IncluirNotasVazias).Try(pkParametroCurriculoDisciplina, False)
        End Function
        ''' <summary>
        ''' Maps parameter keys to whether GalmelioRecorrente grades exist for them. It counts
        ''' final-evaluation grades and, when incluirIntercalares is set, interim ones as well. Keys
        ''' absent from the result had no matching grade.
        ''' </summary>
        Public Function VerificaSeParametrosTemNotas(pksParametroCurriculoDisciplina As IEnumerable(Of Integer), incluirIntercalares As Boolean, eSecundario As Boolean, Optional IncluirNotasVazias As Boolean = False) As Dictionary(Of Integer, Boolean)
            Dim dicParametroTemNotas As New Dictionary(Of Integer, Boolean)

            ' Empty input returns an empty dictionary without running a query.
            If Not pksParametroCurriculoDisciplina.HasItems Then
                Return dicParametroTemNotas
            End If

            Dim query As SqlQuery
            ' The ids are deduplicated and passed to GetSplittedList with 2000. Each resulting
            ' list gets its own queries, so each IN clause holds only part of the ids.
            For Each listaPks As List(Of Integer) In (New TalroZo.GLOBAL_.UtilService).GetSplittedList(pksParametroCurriculoDisciplina.Distinct, 2000)
                ' Counts final-evaluation records per parameter. The joins run through enrolment
                ' line, enrolment and class so that the class's year can be filtered.
                query = DB.Select(New Aggregate(ProfessorSintesesAvaliacao.Columns.Fk_ParametroCurriculoDisciplina, ProfessorSintesesAvaliacao.Columns.Fk_ParametroCurriculoDisciplina, AggregateFunction.GroupBy), New Aggregate(ProfessorSintesesAvaliacao.Columns.Pk_ProfessorSinteseAvaliacao, "NRegistos", AggregateFunction.Count)).From(ProfessorSintesesAvaliacao.Schema) _
                            .InnerJoin(LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn, ProfessorSintesesAvaliacao.Fk_LinhaMatriculaNotaColumn) _
                            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaNota.Fk_LinhaMatriculaColumn) _
                            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                            .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                            .Where(ProfessorSintesesAvaliacao.Columns.Fk_ParametroCurriculoDisciplina).In(listaPks) _
                            .And(ProfessorSintesesAvaliacao.Columns.AppItem).IsEqualTo([Shared].AppItem.GalmelioRecorrente)
                ' Without IncluirNotasVazias, records whose Nota is "" or "--" are not counted as
                ' grades.
                If Not IncluirNotasVazias Then
                    query.And(ProfessorSintesesAvaliacao.Columns.Nota).NotIn("", "--")
                End If
                ' When eSecundario is True, only classes with Fk_Ano 14, 15 or 16 are counted.
                ' When it is False, those classes are left out.
                If eSecundario Then
                    query.And(Turma.Columns.Fk_Ano).In(14, 15, 16)
                Else
                    query.And(Turma.Columns.Fk_Ano).NotIn(14, 15, 16)
                End If

                For Each row As DataRow In query.ExecuteDataSet.Tables(0).Rows
                    ' A grouped row always has a count of at least 1, so every parameter returned
                    ' here maps to True.
                    dicParametroTemNotas(DataRows.Try(row, ProfessorSintesesAvaliacao.Columns.Fk_ParametroCurriculoDisciplina, 0)) = (DataRows.Try(row, "NRegistos", 0) > 0)
                Next

                ' Runs the same count over interim evaluation records, with the same filters.
                If incluirIntercalares Then
                    query = DB.Select(New Aggregate(ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_ParametroCurriculoDisciplina, ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_ParametroCurriculoDisciplina, AggregateFunction.GroupBy), New Aggregate(ProfessorSintesesAvaliacaoIntercalar.Columns.Pk_ProfessorSinteseAvaliacaoIntercalar, "NRegistos", AggregateFunction.Count)).From(ProfessorSintesesAvaliacaoIntercalar.Schema) _
                            .InnerJoin(LinhaMatriculaNotasIntercalare.Pk_LinhaMatriculaNotasIntercalaresColumn, ProfessorSintesesAvaliacaoIntercalar.Fk_LinhaMatriculaNotasIntercalaresColumn) _
                            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaNotasIntercalare.Fk_LinhaMatriculaColumn) _
                            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                            .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                            .Where(ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_ParametroCurriculoDisciplina).In(listaPks) _
                            .And(ProfessorSintesesAvaliacaoIntercalar.Columns.AppItem).IsEqualTo([Shared].AppItem.GalmelioRecorrente)
                    If Not IncluirNotasVazias Then
                        query.And(ProfessorSintesesAvaliacaoIntercalar.Columns.Nota).NotIn("", "--")
                    End If
                    If eSecundario Then
                        query.And(Turma.Columns.Fk_Ano).In(14, 15, 16)
                    Else
                        query.And(Turma.Columns.Fk_Ano).NotIn(14, 15, 16)
                    End If

                    For Each row As DataRow In query.ExecuteDataSet.Tables(0).Rows
                        Dim pkParametroCurriculoDisciplina As Integer = DataRows.Try(row, ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_ParametroCurriculoDisciplina, 0)
                        ' OrElse keeps a True from the final grades even when the interim check
                        ' alone would give False. For example, a final True and an interim row
                        ' give True, and a parameter seen only in interim rows is added as True.
                        dicParametroTemNotas(pkParametroCurriculoDisciplina) = dicParametroTemNotas.Try(pkParametroCurriculoDisciplina, False) OrElse (DataRows.Try(row, "NRegistos", 0) > 0)
                    Next
                End If
            Next

            Return dicParametroTemNotas


        End Function


#End Region

    End Class


End Namespace
