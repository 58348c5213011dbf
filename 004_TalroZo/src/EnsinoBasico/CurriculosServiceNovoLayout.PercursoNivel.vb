' Reads and writes curriculum data for basic education through SubSonic queries over the
' enrolment, curriculum-matrix, course and subject tables. The longest routine builds a student's
' list of (year, school year) pairs for one education level. It combines three sources: grouped
' enrolment rows, recorded school-path rows, and per-level qualification tables whose year columns
' or completion dates become extra rows. The other methods stand alone. They return category
' lists, workload per matrix, subject lists and enrolment situations, or save matrix categories
' and subject collections. None of the methods shares state with another.
Imports System.Runtime.CompilerServices
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.Utils.UtilsSubSonic
Imports SubSonic

Namespace EnsinoBasico
    Partial Public Class CurriculosServiceNovoLayout


        '****************************************************************************************************************************************************
        Public Function DaAnosLectivosDeCadaAnoDoPercursoDoNivel(pkAluno As Integer, pkNivelEnsino As Integer, soMatriculasTransitadas As Boolean, semSituacaoMT As Boolean) As DataTable
            ' Grouping on Fk_Ano, AnoLectivo and Transita makes each combination appear once for
            ' the student's enrolments in courses of the given level. Lines whose situation is 5
            ' are always left out, whatever the flags.
            Dim qry_ As SqlQuery = DB.Select(Group(Turma.Fk_AnoColumn, "Fk_Ano"), Group(Turma.AnoLectivoColumn, "AnoLectivo"),
                                            Group(LinhaMatricula.TransitaAnoColumn, "Transita")) _
                                           .From(Matricula.Schema) _
                                           .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                                           .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                           .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                                           .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                           .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                                           .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                                           .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                                           .And(Curso.Columns.Fk_NivelEnsino).IsEqualTo(pkNivelEnsino) _
                                           .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)

            ' When the flag is set, enrolment lines with TransitaAno = 0 are dropped. Calling And
            ' on qry_ after it is built still changes the query, because it runs only on the next
            ' line.
            If soMatriculasTransitadas Then qry_.And(LinhaMatricula.Columns.TransitaAno).IsNotEqualTo(0)
            ' This filter is on the enrolment header's situation (Fk_SituacaoDaMatricula), not on
            ' the line's situation tested above.
            If semSituacaoMT Then qry_.And(Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7)

            Dim ret As DataTable = qry_.ExecuteDataSet.Tables(0)
            ' "From" is only a working tag. Its default is changed before each later source, so
            ' rows added afterwards carry a label for the source they came from. The column is
            ' removed before the table is returned.
            Dim dcFrom As DataColumn = ret.Columns.Add("From", GetType(String))
            dcFrom.DefaultValue = "Percurso"
            ret.AcceptChanges()

            ' Merge matches columns by name. This source has no Transita column, so rows taken
            ' from the school-path table have no Transita value. Rows are appended, and none is
            ' replaced, so the same year can appear once from each source.
            ret.Merge(DB.Select(Group(DALIDENT.PercursoEscolarAluno.Fk_AnoEscolarColumn, "Fk_Ano"),
                                Group(DALIDENT.PercursoEscolarAluno.AnoLectivoColumn, "AnoLectivo")) _
                        .From(DALIDENT.PercursoEscolarAluno.Schema) _
                        .Where(DALIDENT.PercursoEscolarAluno.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                        .And(DALIDENT.PercursoEscolarAluno.Columns.Fk_NivelEscolar).IsEqualTo(pkNivelEnsino).
                            ExecuteDataSet.Tables(0))

            ' Every row added by the Select Case below is tagged "Habilitacoes" through this
            ' default. Rows.Add fills only the first three columns, which are Fk_Ano, AnoLectivo
            ' and Transita.
            dcFrom.DefaultValue = "Habilitacoes"
            ret.AcceptChanges()


            Dim uService As New GLOBAL_.UtilService

            ' Each level that has a qualifications table adds rows with fixed Fk_Ano ids and
            ' Transita = True. Cases 18 to 22 and any level not listed add nothing.
            Select Case pkNivelEnsino
                Case 2

                    ' A student may have several rows here. Each row is processed, so each yields
                    ' its own set of year rows.
                    Using dtTemp As DataTable = DALIDENT.DB.Select(Group(DALIDENT.Habilitacoes1Ciclo.AnoLect1AnoColumn, "AnoLect1Ano"),
                                                          Group(DALIDENT.Habilitacoes1Ciclo.AnoLect2AnoColumn, "AnoLect2Ano"),
                                                          Group(DALIDENT.Habilitacoes1Ciclo.AnoLect3AnoColumn, "AnoLect3Ano"),
                                                          Group(DALIDENT.Habilitacoes1Ciclo.AnoLect4AnoColumn, "AnoLect4Ano")) _
                                                  .From(DALIDENT.Habilitacoes1Ciclo.Schema) _
                                                  .Where(DALIDENT.Habilitacoes1Ciclo.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                                                  .ExecuteDataSet.Tables(0)

                        For Each dr As DataRow In dtTemp.Rows

                            ' Try returns 0 when the column is missing or null. The "> 1900" test
                            ' below then skips unset or placeholder years.
                            Dim a1Ano As Integer = dr.Try("AnoLect1Ano", 0)
                            Dim a2Ano As Integer = dr.Try("AnoLect2Ano", 0)
                            Dim a3Ano As Integer = dr.Try("AnoLect3Ano", 0)
                            Dim a4Ano As Integer = dr.Try("AnoLect4Ano", 0)

                            ' The four columns map in order to Fk_Ano 5, 6, 7 and 8. For example,
                            ' a1Ano = 2015 and a2Ano = 0 give one row, (5, 2015, True), and add
                            ' nothing for the second column.
                            If a1Ano > 1900 Then ret.Rows.Add(5, a1Ano, True)
                            If a2Ano > 1900 Then ret.Rows.Add(6, a2Ano, True)
                            If a3Ano > 1900 Then ret.Rows.Add(7, a3Ano, True)
                            If a4Ano > 1900 Then ret.Rows.Add(8, a4Ano, True)
                        Next
                    End Using

                Case 3

                    ' The two columns map to Fk_Ano 9 and 10, using the same "> 1900" rule as the
                    ' case above.
                    Using dtTemp As DataTable = DALIDENT.DB.Select(Group(DALIDENT.Habilitacoes2Ciclo.AnoLect5AnoColumn, "AnoLect5Ano"),
                                                          Group(DALIDENT.Habilitacoes2Ciclo.AnoLect6AnoColumn, "AnoLect6Ano")) _
                                                  .From(DALIDENT.Habilitacoes2Ciclo.Schema) _
                                                  .Where(DALIDENT.Habilitacoes2Ciclo.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                                                  .ExecuteDataSet.Tables(0)

                        For Each dr As DataRow In dtTemp.Rows

                            Dim a5Ano As Integer = dr.Try("AnoLect5Ano", 0)
                            Dim a6Ano As Integer = dr.Try("AnoLect6Ano", 0)

                            If a5Ano > 1900 Then ret.Rows.Add(9, a5Ano, True)
                            If a6Ano > 1900 Then ret.Rows.Add(10, a6Ano, True)
                        Next
                    End Using

                Case 4

                    ' The three columns map to Fk_Ano 11, 12 and 13, using the same "> 1900" rule.
                    Using dtTemp As DataTable = DALIDENT.DB.Select(Group(DALIDENT.Habilitacoes3Ciclo.AnoLect7AnoColumn, "AnoLect7Ano"),
                                                          Group(DALIDENT.Habilitacoes3Ciclo.AnoLect8AnoColumn, "AnoLect8Ano"),
                                                          Group(DALIDENT.Habilitacoes3Ciclo.AnoLect9AnoColumn, "AnoLect9Ano")) _
                                                  .From(DALIDENT.Habilitacoes3Ciclo.Schema) _
                                                  .Where(DALIDENT.Habilitacoes3Ciclo.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                                                  .ExecuteDataSet.Tables(0)

                        For Each dr As DataRow In dtTemp.Rows

                            Dim a7Ano As Integer = dr.Try("AnoLect7Ano", 0)
                            Dim a8Ano As Integer = dr.Try("AnoLect8Ano", 0)
                            Dim a9Ano As Integer = dr.Try("AnoLect9Ano", 0)

                            If a7Ano > 1900 Then ret.Rows.Add(11, a7Ano, True)
                            If a8Ano > 1900 Then ret.Rows.Add(12, a8Ano, True)
                            If a9Ano > 1900 Then ret.Rows.Add(13, a9Ano, True)
                        Next
                    End Using

                Case 5

                    ' This branch alone also requires Activo <> 0, so inactive secondary
                    ' qualification rows contribute no years.
                    Using dtTemp As DataTable = DALIDENT.DB.Select(Group(DALIDENT.HabilitacoesSecundario.AnoLect10AnoColumn, "AnoLect10Ano"),
                                                          Group(DALIDENT.HabilitacoesSecundario.AnoLect11AnoColumn, "AnoLect11Ano"),
                                                          Group(DALIDENT.HabilitacoesSecundario.AnoLect12AnoColumn, "AnoLect12Ano")) _
                                                  .From(DALIDENT.HabilitacoesSecundario.Schema) _
                                                  .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                                                  .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                                                  .ExecuteDataSet.Tables(0)

                        For Each dr As DataRow In dtTemp.Rows

                            Dim a10Ano As Integer = dr.Try("AnoLect10Ano", 0)
                            Dim a11Ano As Integer = dr.Try("AnoLect11Ano", 0)
                            Dim a12Ano As Integer = dr.Try("AnoLect12Ano", 0)

                            ' The three columns map to Fk_Ano 14, 15 and 16.
                            If a10Ano > 1900 Then ret.Rows.Add(14, a10Ano, True)
                            If a11Ano > 1900 Then ret.Rows.Add(15, a11Ano, True)
                            If a12Ano > 1900 Then ret.Rows.Add(16, a12Ano, True)
                        Next
                    End Using

                Case 14, 15

                    ' These tables hold only a completion date, so the school year is derived from
                    ' the date's calendar year, not read directly.
                    Using dtTemp As DataTable = DALIDENT.DB.Select(Group(DALIDENT.Habilitacoes2CicloCEF.DataConclusaoColumn, "DataConclusao")) _
                                                  .From(DALIDENT.Habilitacoes2CicloCEF.Schema) _
                                                  .Where(DALIDENT.Habilitacoes2CicloCEF.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                                                  .ExecuteDataSet.Tables(0)

                        For Each dr As DataRow In dtTemp.Rows

                            ' A missing date falls back to 1900-01-01. Its year, 1900, fails the
                            ' "<= 1900" test and the row is skipped.
                            Dim dataConclusao As DateTime = dr.Try("DataConclusao", New Date(1900, 1, 1))

                            Dim ano As Integer = dataConclusao.Year
                            If ano <= 1900 Then Continue For

                            ' Level 14 covers two years and ends in the completion year. A
                            ' completion date of 2018-06-30 adds (18, 2017) and (19, 2018). Level
                            ' 15 adds only (20, 2018).
                            If pkNivelEnsino = 14 Then
                                ret.Rows.Add(18, ano - 1, True)
                                ret.Rows.Add(19, ano, True)
                            Else
                                ret.Rows.Add(20, ano, True)
                            End If
                        Next
                    End Using

                Case 16, 17

                    Using dtTemp As DataTable = DALIDENT.DB.Select(Group(DALIDENT.Habilitacoes3CicloCEF.DataConclusaoColumn, "DataConclusao")) _
                                                  .From(DALIDENT.Habilitacoes3CicloCEF.Schema) _
                                                  .Where(DALIDENT.Habilitacoes3CicloCEF.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                                                  .ExecuteDataSet.Tables(0)

                        For Each dr As DataRow In dtTemp.Rows

                            Dim dataConclusao As DateTime = dr.Try("DataConclusao", New Date(1900, 1, 1))
                            ' Here the year comes first from AnoLectivoService for the single day
                            ' of completion. When that returns 0 or less, the calendar year is
                            ' used instead.
                            Dim ano As Integer = New AnoLectivoService().DaAnoLectivoEntreDatas(dataConclusao, dataConclusao)
                            ano = If(ano > 0, ano, dataConclusao.Year)
                            If ano <= 1900 Then Continue For

                            ' Level 16 gives two rows ending at the derived year. If the derived
                            ' year is 2019, it adds (21, 2018) and (22, 2019). Level 17 adds only
                            ' (23, 2019).
                            If pkNivelEnsino = 16 Then
                                ret.Rows.Add(21, ano - 1, True)
                                ret.Rows.Add(22, ano, True)
                            Else
                                ret.Rows.Add(23, ano, True)
                            End If

                        Next
                    End Using

                Case 23, 24, 25

                    ' Levels 23, 24 and 25 share one table. The level decides which Fk_Ano ids are
                    ' written.
                    Using dtTemp As DataTable = DALIDENT.DB.Select(Group(DALIDENT.HabilitacoesCEFTipo5e6.DataConclusaoColumn, "DataConclusao")) _
                                                  .From(DALIDENT.HabilitacoesCEFTipo5e6.Schema) _
                                                  .Where(DALIDENT.HabilitacoesCEFTipo5e6.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                                                  .ExecuteDataSet.Tables(0)

                        For Each dr As DataRow In dtTemp.Rows

                            Dim dataConclusao As DateTime = dr.Try("DataConclusao", New Date(1900, 1, 1))

                            Dim ano As Integer = dataConclusao.Year
                            If ano <= 1900 Then Continue For

                            ' Level 23 adds two rows, the year before completion and the
                            ' completion year, as 42 and 43. Level 24 adds one row as 44. Any
                            ' other level in this case, which here can only be 25, adds one row as
                            ' 45.
                            If pkNivelEnsino = 23 Then
                                ret.Rows.Add(42, ano - 1, True)
                                ret.Rows.Add(43, ano, True)
                            ElseIf pkNivelEnsino = 24 Then
                                ret.Rows.Add(44, ano, True)
                            Else
                                ret.Rows.Add(45, ano, True)
                            End If
                        Next
                    End Using


                ' These levels are listed but add no qualification rows. Their result holds only
                ' enrolment and school-path rows.
                Case 18
                Case 19
                Case 20
                Case 21
                Case 22

            End Select
            ret.AcceptChanges()

            ' Sort returns a view whose ToTable builds a new table ordered by Fk_Ano, and ret now
            ' points to that copy. Ties in Fk_Ano come from different sources and are kept.
            ret = ret.Sort("Fk_Ano").ToTable
            ' The tag column is dropped here, so the returned table has only Fk_Ano, AnoLectivo
            ' and Transita.
            ret.Columns.Remove("From")
            ret.AcceptChanges()

            Return ret


        End Function


        '****************************************************************************************************************************************************
        Public Function DaListaCategoriasESubCategoriasCEF(ByVal codigoInterno As Integer) As Dictionary(Of ComponenteCEF, List(Of String))

            ' For code 709 the result has only the Sociocultural key. Callers reading Cientifica,
            ' Tecnologica or Pratica must check the key first, or the dictionary indexer throws
            ' KeyNotFoundException.
            Dim ret As New Dictionary(Of ComponenteCEF, List(Of String))

            If codigoInterno = 709 Then

                ret(ComponenteCEF.Sociocultural) = New String() {"Línguas Estrangeiras", "Ciências Sociais e Humanas", "Ciências Físicas e Naturais"}.ToList

            Else
                ' For every other code all four components are present, each with its own list of
                ' subcategory names.
                ret(ComponenteCEF.Sociocultural) = New String() {"Línguas, Cultura e Comunicação", "Cidadania e Sociedade"}.ToList
                ret(ComponenteCEF.Cientifica) = New String() {"Ciências Aplicadas"}.ToList
                ret(ComponenteCEF.Tecnologica) = New String() {"Tecnologias Específicas"}.ToList
                ret(ComponenteCEF.Pratica) = New String() {"Estágio em Contexto de Trabalho"}.ToList

            End If
            Return ret

        End Function

        ''' <summary>
        ''' The SubSonic constructor loads the row with this key. If no row exists, the object comes
        ''' back with IsNew set instead of being null.
        ''' </summary>
        Public Function DaMatrizCurricular(ByVal pkMatriz As Integer) As MatrizCurricular
            Return New MatrizCurricular(pkMatriz)
        End Function

        Public Sub GravaCategoriaESubCategoria(ByVal pkMatriz As Integer, ByVal categoria As String, ByVal subcategoria As String,
                                               ByVal user As String, ByVal ip As String)

            Dim _logService As New LogService(user, ip)

            ' A key that matches no row leaves IsNew true. In that case the method returns without
            ' logging or saving anything.
            Dim MatrizCurr As New MatrizCurricular(pkMatriz)
            If Not MatrizCurr.IsNew Then
                ' SetLog receives the record before Categoria and SubCategoria are assigned, so it
                ' sees the record's state before the edit.
                _logService.SetLog("E160AB62-556F-46D0-9DEC-E352991B2BA2", MatrizCurr)

                MatrizCurr.Categoria = categoria
                MatrizCurr.SubCategoria = subcategoria

                ' The save context is built from the calling user and IP, so the change is
                ' recorded under that caller.
                MatrizCurr.Save(UtilService.BuildBySubSonic(user, ip, 50))
            End If

        End Sub

        '****************************************************************************************************************************************************
        Public Function DaListaCargaHoraria(pkTurma As Integer) As Dictionary(Of Integer, Double)

            Dim ret As New Dictionary(Of Integer, Double)

            ' DISTINCT over the pair (matrix, weekly hours) returns one row per distinct
            ' combination for the class's curricular offers.
            Using dtDisciplinas As DataTable = DB.Select("DISTINCT " & MatrizCurricular.Columns.Pk_MatrizCurricular & " Pk_MatrizCurricular",
                                                         OfertaCurricular.Columns.CargaHorariaSemanal & " CargaHorariaSemanal") _
                                                 .From(OfertaCurricular.Schema) _
                                                 .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                                                 .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                                                 .ExecuteDataSet.Tables(0)

                Dim uService As New GLOBAL_.UtilService

                ' The indexer overwrites rather than throws on a repeated key. If one matrix has
                ' several different weekly hour values in the class, the last row read wins. A
                ' missing matrix key becomes 0.
                For Each dr As DataRow In dtDisciplinas.Rows
                    ' TryGetValue is given 0 as its fallback for the weekly hours.
                    ret(dr.Try("Pk_MatrizCurricular", 0)) = uService.TryGetValue(Of Double)(dr("CargaHorariaSemanal"), 0)
                Next
            End Using


            Return ret
        End Function

        Public Function DaListaDisciplinasPelasOfertaTurno(pksOfertaTurno As List(Of Integer)) As DataTable
            ' Grouping on all five selected columns works like DISTINCT. Each shift, curricular
            ' offer and subject combination appears once, even if the joins repeat it.
            Return DB.Select(New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "Pk_OfertaTurno", AggregateFunction.GroupBy),
                             New SubSonic.Aggregate(OfertaTurno.Fk_OfertaCurricularColumn, "Fk_OfertaCurricular", AggregateFunction.GroupBy),
                             New SubSonic.Aggregate(Disciplina.NomeExtensoColumn, "NomeExtenso", AggregateFunction.GroupBy),
                             New SubSonic.Aggregate(Disciplina.Pk_DisciplinaColumn, "Pk_Disciplina", AggregateFunction.GroupBy),
                             New SubSonic.Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.GroupBy)) _
                             .From(OfertaTurno.Schema) _
                             .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                             .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                             .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                             .Where(OfertaTurno.Columns.Pk_OfertaTurno).In(pksOfertaTurno) _
                             .ExecuteDataSet.Tables(0)
        End Function

        '****************************************************************************************************************************************************
        Public Function DaListaDisciplinas() As List(Of Disciplina)

            ' Load reads every subject row with no filter. The whole table is returned as a list.
            Dim Colecao As DisciplinaCollection = New DisciplinaCollection().Load()
            Return Colecao.GetList()

        End Function

        '****************************************************************************************************************************************************
        Public Sub GravaListaDisciplinas(ByRef colDiscp As DisciplinaCollection)
            ' SaveAll writes each item of the collection back through SubSonic. It does so
            ' according to each item's own new or changed state.
            colDiscp.SaveAll()
        End Sub

        '****************************************************************************************************************************************************
        Public Function DaListaMatrizCurricular(ByVal Lista As List(Of Integer)) As MatrizCurricularCollection

            ' Selecting with no column list loads full rows, so the returned objects are fully
            ' populated for the given matrix keys.
            Dim ret = DB.Select() _
                        .From(MatrizCurricular.Schema) _
                        .Where(MatrizCurricular.Columns.Pk_MatrizCurricular).In(Lista) _
                        .ExecuteAsCollection(Of MatrizCurricularCollection)

            Return ret

        End Function


        '****************************************************************************************************************************************************
        Public Function DaListaSituacoesDisciplinas() As Dictionary(Of Integer, DALMISI.SituacaoMatricula)

            ' Only the key and abbreviation columns are read. Other properties on the returned
            ' objects keep their default values. Only situations 1 and 5 are fetched.
            Dim dados As DALMISI.SituacaoMatriculaCollection = DALMISI.DB.Select(DALMISI.SituacaoMatricula.Columns.Pk_SituacaoMatricula,
                                                                 DALMISI.SituacaoMatricula.Columns.Abreviatura) _
                                                                  .From(DALMISI.SituacaoMatricula.Schema) _
                                                                  .Where(DALMISI.SituacaoMatricula.Columns.Pk_SituacaoMatricula).In({1, 5}.ToList) _
                                                                  .OrderAsc(DALMISI.SituacaoMatricula.Columns.Abreviatura) _
                                                                  .ExecuteAsCollection(Of DALMISI.SituacaoMatriculaCollection)

            ' The dictionary is keyed by Pk_SituacaoMatricula. Because the rows come from a
            ' primary-key column, ToDictionary gets no duplicate keys.
            Return dados.ToDictionary(Function(x) x.Pk_SituacaoMatricula)
        End Function


        '****************************************************************************************************************************************************
        Public Function DaListaDisciplinasCursoParaENEB(pkCurso As Integer) As List(Of DALDTOs.DTODisciplinaENEB)

            Dim lista As New List(Of DALDTOs.DTODisciplinaENEB)

            ' The inner join to OfertaCurricular keeps only matrices that have at least one
            ' curricular offer. DISTINCT removes the repeats when a matrix has several offers. The
            ' left join means Codigo is null for matrices with no ENEB entry.
            Using dtDiscp As DataTable = DB.Select("DISTINCT " & Disciplina.Columns.Pk_Disciplina & " PK_Disciplina",
                                                   Disciplina.Columns.NomeExtenso & " Nome",
                                                   MatrizCurricular.Columns.Pk_MatrizCurricular & " Pk_MatrizCurricular",
                                                   MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " FK_GrupoOpcaoDisciplinar",
                                                   DisciplinasENEB.Columns.Codigo & " Codigo",
                                                   MatrizCurricular.Columns.Ordem) _
                                                   .From(MatrizCurricular.Schema) _
                                                   .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                                                   .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                                   .LeftOuterJoin(DisciplinasENEB.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                                   .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso) _
                                                   .OrderAsc(MatrizCurricular.Columns.Ordem) _
                                                   .ExecuteDataSet.Tables(0)

                Dim uService As New GLOBAL_.UtilService

                ' Rows arrive ordered by Ordem, and the list keeps that order.
                For Each dr As DataRow In dtDiscp.Rows
                    ' CInt on the raw item needs a non-null group. A DBNull here raises
                    ' InvalidCastException, unlike the Try calls around it, which have fallbacks.
                    Dim fKGrupoOpcaoDisciplinar As Integer = CInt(dr.Item("FK_GrupoOpcaoDisciplinar"))
                    ' The display name is the subject name followed by the text that
                    ' ConstroiGrupoOpcaoDisciplinar builds for the option group. A missing ENEB
                    ' code becomes an empty string.
                    lista.Add(New DALDTOs.DTODisciplinaENEB(dr.Try("PK_Disciplina", 0),
                                                            fKGrupoOpcaoDisciplinar,
                                                            dr.Try("Nome") & UtilService.ConstroiGrupoOpcaoDisciplinar(fKGrupoOpcaoDisciplinar, False),
                                                            uService.TryGetValue(Of String)(dr("Codigo"), ""),
                                                            dr.Try("Pk_MatrizCurricular", 0)))
                Next
            End Using

            Return lista

        End Function

    End Class


End Namespace
