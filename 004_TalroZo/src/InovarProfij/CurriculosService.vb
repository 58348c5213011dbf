' Reads curriculum data for professional courses and shapes it into DTOs or DataTables:
' disciplines and modules with per-year hours, evaluation scales, courses and school years, class
' modules by category, and student grades with their alineas. Most methods run SubSonic queries
' through DB or the DALMISI and DALIDENT providers, then do the matching, filtering and defaulting
' in memory. No state is kept between calls; each method creates the helper services it needs.
' Some methods build on others, such as DaListaNotasAvaliacaoPeloTipo through
' DaIDTipoAvaliacaoModulo and DaIDNivelEnsinoPelaMatrizModular, and
' GetListOfNivelEnsinoAndCursosProfij through CheckIfCursoIsActivated.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports TalroZo.InovarProfij
Imports SubSonic

Namespace InovarProfij
Public Class CurriculosService

    ''' <summary>
    ''' Dada um pk de uma nota retorna se pode ser apagada, ou seja, se não está associada a outra alinea.
    ''' </summary>
    ''' <param name="pkNota"></param>
    ''' <returns></returns>
    Public Function VerificaPodeApagarNotaAlinea_Modulos(pkNota As Integer) As Boolean

        ' Looks for module grade rows whose period 1, 2 or 3 alinea is this key. A single match in
        ' any period is enough to block deletion.
        Dim dt = DB.Select(LinhaMatriculaNotasModulo.Columns.Pk_LinhaMatriculaNotaModulo) _
                                  .From(LinhaMatriculaNotasModulo.Schema) _
                                  .Where(LinhaMatriculaNotasModulo.Columns.Fk_Alinea1Periodo).IsEqualTo(pkNota) _
                                  .Or(LinhaMatriculaNotasModulo.Columns.Fk_Alinea2Periodo).IsEqualTo(pkNota) _
                                  .Or(LinhaMatriculaNotasModulo.Columns.Fk_Alinea3Periodo).IsEqualTo(pkNota) _
                                  .ExecuteDataSet.Tables(0)

        ' True only when no row refers to the key. A key used only as a period 3 alinea still
        ' gives False.
        Return dt.Rows.Count = 0


    End Function

    ''' <summary>
    ''' Retorna uma lista com todas as Disciplinas (menos as que já foram usadas na construção curricular) para o utilizador escolher e criar um novo
    ''' </summary>
    ''' <param name="lDUsadas">as que já foram escolhidas</param>
    ''' <returns></returns>
    Public Function DaListaDisciplinasDisponiveisParaCurriculo(lDUsadas As List(Of Integer)) As List(Of DtoModulosDisciplinasTurmaProfij)

        Dim l As New List(Of DtoModulosDisciplinasTurmaProfij)

        ' Adds 0 to an empty list so the NOT IN clause gets at least one value. This changes the
        ' caller's list.
        If lDUsadas.Count = 0 Then lDUsadas.Add(0)

        ' Takes every discipline whose key is not in the list, sorted by full name, which is also
        ' the order of the returned list.
        Dim disciplinasCollection = DB.Select() _
                                       .From(Disciplina.Schema) _
                                       .Where(Disciplina.Columns.Pk_Disciplina).NotIn(lDUsadas) _
                                       .OrderAsc(Disciplina.Columns.NomeExtenso) _
                                       .ExecuteAsCollection(Of DisciplinaCollection)

        For Each d As Disciplina In disciplinasCollection
            ' Only the discipline key and both names come from the row; every other constructor
            ' argument is a fixed default.
            l.Add(New DtoModulosDisciplinasTurmaProfij(d.Pk_Disciplina, 0, 0, 0, 0, 0, 0, 0, 0, d.NomeExtenso, d.NomeReduzido,
                                                       0, "", 0, 1, 1, False, "", False))
        Next

        Return l

    End Function

    ''' <summary>
    ''' Finds the teaching level of the course that owns a modular matrix row; the parameter is
    ''' matched against Pk_MatrizModular.
    ''' </summary>
    Public Function DaIDNivelEnsinoPelaMatrizModular(pkMatrizCurricular As Integer) As Integer

        Dim dt As DataTable = DB.Select(Curso.Columns.Fk_NivelEnsino).From(MatrizModular.Schema) _
                              .InnerJoin(Curso.Pk_CursoColumn, MatrizModular.Fk_CursoColumn) _
                              .Where(MatrizModular.Columns.Pk_MatrizModular).IsEqualTo(pkMatrizCurricular) _
                              .ExecuteDataSet.Tables(0)

        ' Returns the first row's only column, the course's Fk_NivelEnsino.
        Return dt.FirstCell(Of Int32)(0)

    End Function

    Public Function DaIDTipoAvaliacaoModulo(pkEscola As Integer, pkMatrizCurricular As Integer, pkAno As Integer) As Integer

        ' Reads the evaluation type set for this school, matrix entry and year in the modular
        ' distribution.
        Dim dt As DataTable = DB.Select(DistribuicaoModular.Columns.Fk_TipoAvaliacao) _
                              .From(DistribuicaoModular.Schema) _
                              .Where(DistribuicaoModular.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                              .And(DistribuicaoModular.Columns.Fk_MatrizModular).IsEqualTo(pkMatrizCurricular) _
                              .And(DistribuicaoModular.Columns.Fk_Ano).IsEqualTo(pkAno) _
                              .ExecuteDataSet.Tables(0)

        ' With no distribution row the result is 0. Otherwise the first row's value is used, with
        ' 0 when it cannot be read as an integer.
        If dt.Rows.Count = 0 Then
            Return 0
        Else
            Return New UtilService().TryGetValue(Of Int32)(dt.Rows(0)(0), 0)
        End If

    End Function

    Public Function DaListaNotasAvaliacaoPeloTipo(pkEscola As Integer, pkMatrizcurricular As Integer, pkAno As Integer, verTipo As Boolean, colocaValorZero As Boolean) As List(Of DTOTipoAvaliacao)

        Dim l As New List(Of DTOTipoAvaliacao)

        Dim tipoAvaliacao As Integer = 0

        ' With verTipo False the lookup is skipped and type 5 is assumed, which leads to the
        ' level-filtered query below.
        If verTipo Then
            tipoAvaliacao = DaIDTipoAvaliacaoModulo(pkEscola, pkMatrizcurricular, pkAno)
        Else
            tipoAvaliacao = 5
        End If

        Dim dt As New DataTable

        ' Type 5 keeps only scale entries linked to the teaching level of the matrix's course,
        ' which costs one extra query. Selecting only the scale table's columns keeps the joined
        ' table's columns out of the rows.
        If tipoAvaliacao = 5 Then
            dt = DB.Select($"{Tables.TabelaAvaliacaoQuantitativaQualitativa}.*") _
                   .From(TabelaAvaliacaoQuantitativaQualitativa.Schema) _
                   .InnerJoin(AvaliacaoQualitativaNivelEnsino.Fk_TabelaAvaliacaoQuantitativaQualitativaColumn,
                          TabelaAvaliacaoQuantitativaQualitativa.Pk_TabelaAvaliacaoQuantitativaQualitativaColumn) _
                   .Where(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_TipoAvaliacao).IsEqualTo(tipoAvaliacao) _
                   .And(AvaliacaoQualitativaNivelEnsino.Columns.Fk_NivelEnsino).IsEqualTo(DaIDNivelEnsinoPelaMatrizModular(pkMatrizcurricular)) _
                   .And(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                   .OrderAsc(TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem).ExecuteDataSet.Tables(0)
        Else
            ' Any other type, including 0 when no distribution row exists, is filtered by type and
            ' school only. Both branches sort by Ordem.
            dt = DB.Select() _
                   .From(TabelaAvaliacaoQuantitativaQualitativa.Schema) _
                   .Where(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_TipoAvaliacao).IsEqualTo(tipoAvaliacao) _
                   .And(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                   .OrderAsc(TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem).ExecuteDataSet.Tables(0)
        End If

        ' The placeholder is added before the loop, so it comes ahead of the Ordem-sorted entries.
        If colocaValorZero Then
            l.Add(New DTOTipoAvaliacao(0, "--", "--", False, 0, False))
        End If

        Dim util As New UtilService

        For Each r As DataRow In dt.Rows
            ' Key, value and description are passed as read. NotaPositiva, Ordem and Activo fall
            ' back to False, 0 and False when the cell cannot be read.
            l.Add(New DTOTipoAvaliacao(r(TabelaAvaliacaoQuantitativaQualitativa.Columns.Pk_TabelaAvaliacaoQuantitativaQualitativa),
                            r(TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor),
                            r(TabelaAvaliacaoQuantitativaQualitativa.Columns.Descricao),
                            util.TryGetValue(Of Boolean)(r(TabelaAvaliacaoQuantitativaQualitativa.Columns.NotaPositiva), False),
                            util.TryGetValue(Of Integer)(r(TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem), 0),
                            r.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.Activo, False)))
        Next

        Return l

    End Function

    ''' <summary>
    ''' Maps each modular matrix key offered to the class to its weekly hours.
    ''' </summary>
    Public Function DaListaCargaHorariaModulos(pkTurma As Integer) As Dictionary(Of Integer, Double)

        Dim dt As DataTable = DB.Select(MatrizModular.Columns.Pk_MatrizModular, OfertaModular.Columns.CargaHorariaSemanal) _
                              .From(OfertaModular.Schema) _
                              .InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn) _
                              .Where(OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                              .ExecuteDataSet.Tables(0)

        Dim d = dt.ToDictionary(Of Integer, Double)(MatrizModular.Columns.Pk_MatrizModular, OfertaModular.Columns.CargaHorariaSemanal)

        ' Copies the pairs into a new Dictionary of the declared return type.
        Return d.ToDictionary(Function(x) x.Key, Function(v) v.Value)

    End Function

    Public Function DaListaCargaHorariaModulos() As Dictionary(Of Integer, Double)

        ' Same mapping over every modular offer, with no class filter.
        Dim dt As DataTable = DB.Select(MatrizModular.Columns.Pk_MatrizModular, OfertaModular.Columns.CargaHorariaSemanal) _
                              .From(OfertaModular.Schema) _
                              .InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn) _
                              .ExecuteDataSet.Tables(0)

        Dim d As New Dictionary(Of Integer, Double)
        For Each r As DataRow In dt.Rows
            ' Writing through the indexer lets a later row for the same matrix key replace an
            ' earlier one instead of throwing. Unreadable cells become 0.
            d(r.Try(MatrizModular.Columns.Pk_MatrizModular, 0)) = r.Try(OfertaModular.Columns.CargaHorariaSemanal, 0)
        Next

        Return d

    End Function

    ''' <summary>
    ''' Builds the rows for a course's curriculum screen. Every active discipline comes first, then
    ''' every module, each group in Ordem order. Hours are split into up to three year slots
    ''' according to how many distribution rows each entry has.
    ''' </summary>
    Public Function DaListaDisciplinasECargaHorariaProfij(idCurso As Integer) As List(Of DTODisciplinasTurmasCargasHorariasProfij)

        Dim l As New List(Of DTODisciplinasTurmasCargasHorariasProfij)
        Dim serviceUtils As New UtilsService
        Dim util As New UtilService

        ' Active disciplines of the course (DisciplinaActiva not 0) with their names, sorted by
        ' Ordem.
        Dim dtCurriculoDisciplinar = DB.Select(MatrizCurricular.Columns.Fk_Curso,
                                               MatrizCurricular.Columns.Fk_Disciplina,
                                               Disciplina.Columns.NomeExtenso, MatrizCurricular.Columns.CargaHorariaTotal,
                                               MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                               MatrizCurricular.Columns.Pk_MatrizCurricular, MatrizCurricular.Columns.Ordem,
                                               MatrizCurricular.Columns.MostraDisciplinaNaPauta) _
                                        .From(Disciplina.Schema) _
                                        .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                                        .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
                                        .And(MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0) _
                                        .OrderAsc(MatrizCurricular.Columns.Ordem) _
                                        .ExecuteDataSet.Tables(0)

        dtCurriculoDisciplinar.UnNullify(False)

        'ufcd
        Dim idsModulos = DB.Select(MatrizModular.Columns.Fk_Modulo).
                    From(MatrizModular.Schema).
                    Where(MatrizModular.Columns.Fk_Curso).IsEqualTo(idCurso).
                    OrderAsc(MatrizModular.Columns.Ordem).
                    ExecuteDataSet.Tables(0).Distinct(Of Integer)(MatrizModular.Columns.Fk_Modulo)

        ' UFCD records from the DALMISI database, grouped by Pk_Curso_Ufcd so each module key of
        ' the course can find its code.
        Dim hashCursosUFCD As ILookup(Of Integer, DALMISI.Cursos_Ufcd) = DALMISI.DB.Select().
                   From(DALMISI.Cursos_Ufcd.Schema).
                   Where(DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd).In(idsModulos).
                   ExecuteAsCollection(Of DALMISI.Cursos_UfcdCollection)().ToLookup(Function(c) c.Pk_Curso_Ufcd)

        ' Modular matrix rows of the course. Unlike disciplines, these have no active filter.
        Dim dtCurriculoModular = DB.Select(MatrizModular.Columns.Fk_Curso, MatrizModular.Columns.Fk_Modulo, MatrizModular.Columns.CargaHorariaTotal,
                                           MatrizModular.Columns.Fk_GrupoOpcaoModular, MatrizModular.Columns.Pk_MatrizModular, MatrizModular.Columns.Ordem,
                                           MatrizModular.Columns.MostraModuloNaPauta) _
                                        .From(MatrizModular.Schema) _
                                        .Where(MatrizModular.Columns.Fk_Curso).IsEqualTo(idCurso) _
                                        .OrderAsc(MatrizModular.Columns.Ordem) _
                                        .ExecuteDataSet.Tables(0)

        dtCurriculoModular.UnNullify(False)

        ' Distribution rows for all discipline matrix keys are loaded in one query and filtered
        ' per row in memory below, instead of one query per row.
        Dim lPKsCurriculoDisciplinar = dtCurriculoDisciplinar.Distinct(Of Int32)(MatrizCurricular.Columns.Pk_MatrizCurricular)

        Dim dsDistribuicaoCurricular = DB.Select().From(DistribuicaoCurricular.Schema) _
                                        .Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).[In](lPKsCurriculoDisciplinar) _
                                        .OrderAsc(DistribuicaoCurricular.Columns.Ordem) _
                                        .ExecuteDataSet

        ' Same single query, this time for the module distribution rows.
        Dim lPksCurriculoModular = dtCurriculoModular.Distinct(Of Int32)(MatrizModular.Columns.Pk_MatrizModular)

        Dim dsDistribuicaoModular = DB.Select().From(DistribuicaoModular.Schema) _
                                      .Where(DistribuicaoModular.Columns.Fk_MatrizModular).[In](lPksCurriculoModular) _
                                      .OrderAsc(DistribuicaoModular.Columns.Ordem) _
                                      .ExecuteDataSet

        For Each rowCurriculoDisciplinar As DataRow In dtCurriculoDisciplinar.Rows

            Dim cargaHorariaAno1 As Integer = 0
            Dim cargaHorariaAno2 As Integer = 0
            Dim cargaHorariaAno3 As Integer = 0
            Dim fk_DistribuicaoCurricularAno1 As Integer = 0
            Dim fk_DistribuicaoCurricularAno2 As Integer = 0
            Dim fk_DistribuicaoCurricularAno3 As Integer = 0

            ' DataTable.Select picks this matrix row's distributions. Their count decides how the
            ' hours are placed.
            Dim lRowsDistribuicaoCurricular() As DataRow = dsDistribuicaoCurricular.Tables(0) _
                .Select(DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " = " &
                        CInt(rowCurriculoDisciplinar(MatrizCurricular.Columns.Pk_MatrizCurricular)))

            For Each rowDistCurricular As DataRow In lRowsDistribuicaoCurricular
                ' Branch order matters. A count equal to the level-1 or level-2 type-2 constant
                ' sends every row to slot 1, so the last row read wins. The later branches place
                ' rows by matching Fk_Ano against the year lists, and a row whose year is in no
                ' list is ignored, leaving its slot at 0. A matrix row with no distribution rows
                ' skips this loop and is added with all slots 0.
                If lRowsDistribuicaoCurricular.Count = serviceUtils.NumberOfAnoNivelPRofijNivel1 OrElse
                      lRowsDistribuicaoCurricular.Count = serviceUtils.NumberOfAnoNivelPRofijNivel2Tipo2 Then
                    cargaHorariaAno1 = rowDistCurricular(DistribuicaoCurricular.Columns.CargaHoraria)
                    fk_DistribuicaoCurricularAno1 = rowDistCurricular(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular)
                ElseIf lRowsDistribuicaoCurricular.Count = serviceUtils.NumberOfAnoNivelPRofijNivel2Tipo1 Then
                    ' In the two-year case, the first listed year fills slot 1 and the second
                    ' fills slot 2.
                    Select Case CInt(rowDistCurricular(DistribuicaoCurricular.Columns.Fk_Ano))
                        Case serviceUtils.ListaDeAnosPRofijNivel2Tipo1(0)
                            cargaHorariaAno1 = rowDistCurricular(DistribuicaoCurricular.Columns.CargaHoraria)
                            fk_DistribuicaoCurricularAno1 = rowDistCurricular(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular)
                        Case serviceUtils.ListaDeAnosPRofijNivel2Tipo1(1)
                            cargaHorariaAno2 = rowDistCurricular(DistribuicaoCurricular.Columns.CargaHoraria)
                            fk_DistribuicaoCurricularAno2 = rowDistCurricular(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular)
                    End Select
                ElseIf lRowsDistribuicaoCurricular.Count = serviceUtils.NumberOfAnoNivelPRofijNivel3 Then
                    ' In the three-year case each listed year fills its own slot, in list order. A
                    ' row whose Fk_Ano equals ListOfAnosPRofijNivel3(2) fills slot 3.
                    Select Case CInt(rowDistCurricular(DistribuicaoCurricular.Columns.Fk_Ano))
                        Case serviceUtils.ListOfAnosPRofijNivel3(0)
                            cargaHorariaAno1 = rowDistCurricular(DistribuicaoCurricular.Columns.CargaHoraria)
                            fk_DistribuicaoCurricularAno1 = rowDistCurricular(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular)
                        Case serviceUtils.ListOfAnosPRofijNivel3(1)
                            cargaHorariaAno2 = rowDistCurricular(DistribuicaoCurricular.Columns.CargaHoraria)
                            fk_DistribuicaoCurricularAno2 = rowDistCurricular(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular)
                        Case serviceUtils.ListOfAnosPRofijNivel3(2)
                            cargaHorariaAno3 = rowDistCurricular(DistribuicaoCurricular.Columns.CargaHoraria)
                            fk_DistribuicaoCurricularAno3 = rowDistCurricular(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular)
                    End Select
                Else
                    ' Any other count ends the whole method with an empty list and drops the rows
                    ' already built.
                    Return New List(Of DTODisciplinasTurmasCargasHorariasProfij)
                End If
            Next

            ' Adds the discipline row, flagged as not modular.
            l.Add(New DTODisciplinasTurmasCargasHorariasProfij(
                            rowCurriculoDisciplinar(MatrizCurricular.Columns.Fk_Curso),
                            rowCurriculoDisciplinar(MatrizCurricular.Columns.Fk_Disciplina),
                            rowCurriculoDisciplinar(Disciplina.Columns.NomeExtenso),
                            rowCurriculoDisciplinar(MatrizCurricular.Columns.CargaHorariaTotal),
                            rowCurriculoDisciplinar(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar),
                            rowCurriculoDisciplinar(MatrizCurricular.Columns.Pk_MatrizCurricular),
                            cargaHorariaAno1,
                            fk_DistribuicaoCurricularAno1,
                            cargaHorariaAno2,
                            fk_DistribuicaoCurricularAno2,
                            cargaHorariaAno3,
                            fk_DistribuicaoCurricularAno3,
                            rowCurriculoDisciplinar(MatrizCurricular.Columns.Ordem),
                            rowCurriculoDisciplinar(MatrizCurricular.Columns.MostraDisciplinaNaPauta), False))

        Next

        ' Module rows are appended after all disciplines. They go through the same count-based
        ' placement but take their keys from Pk_DistribuicaoModulos.
        For Each rowCurriculoModular As DataRow In dtCurriculoModular.Rows

            Dim cargaHorariaAno1 As Integer = 0
            Dim cargaHorariaAno2 As Integer = 0
            Dim cargaHorariaAno3 As Integer = 0
            Dim fk_DistribuicaoCurricularAno1 As Integer = 0
            Dim fk_DistribuicaoCurricularAno2 As Integer = 0
            Dim fk_DistribuicaoCurricularAno3 As Integer = 0

            Dim lRowsDistribuicaoModulos() As DataRow = dsDistribuicaoModular.Tables(0) _
                .Select(DistribuicaoModular.Columns.Fk_MatrizModular & " = " &
                        CInt(rowCurriculoModular(MatrizModular.Columns.Pk_MatrizModular)))

            For Each rowDistCurricular As DataRow In lRowsDistribuicaoModulos
                If lRowsDistribuicaoModulos.Count = serviceUtils.NumberOfAnoNivelPRofijNivel1 OrElse
                      lRowsDistribuicaoModulos.Count = serviceUtils.NumberOfAnoNivelPRofijNivel2Tipo2 Then
                    cargaHorariaAno1 = rowDistCurricular(DistribuicaoModular.Columns.CargaHoraria)
                    fk_DistribuicaoCurricularAno1 = rowDistCurricular(DistribuicaoModular.Columns.Pk_DistribuicaoModulos)
                ElseIf lRowsDistribuicaoModulos.Count = serviceUtils.NumberOfAnoNivelPRofijNivel2Tipo1 Then
                    Select Case CInt(rowDistCurricular(DistribuicaoCurricular.Columns.Fk_Ano))
                        Case serviceUtils.ListaDeAnosPRofijNivel2Tipo1(0)
                            cargaHorariaAno1 = rowDistCurricular(DistribuicaoModular.Columns.CargaHoraria)
                            fk_DistribuicaoCurricularAno1 = rowDistCurricular(DistribuicaoModular.Columns.Pk_DistribuicaoModulos)
                        Case serviceUtils.ListaDeAnosPRofijNivel2Tipo1(1)
                            cargaHorariaAno2 = rowDistCurricular(DistribuicaoModular.Columns.CargaHoraria)
                            fk_DistribuicaoCurricularAno2 = rowDistCurricular(DistribuicaoModular.Columns.Pk_DistribuicaoModulos)
                    End Select
                ElseIf lRowsDistribuicaoModulos.Count = serviceUtils.NumberOfAnoNivelPRofijNivel3 Then
                    Select Case CInt(rowDistCurricular(DistribuicaoCurricular.Columns.Fk_Ano))
                        Case serviceUtils.ListOfAnosPRofijNivel3(0)
                            cargaHorariaAno1 = rowDistCurricular(DistribuicaoModular.Columns.CargaHoraria)
                            fk_DistribuicaoCurricularAno1 = rowDistCurricular(DistribuicaoModular.Columns.Pk_DistribuicaoModulos)
                        Case serviceUtils.ListOfAnosPRofijNivel3(1)
                            cargaHorariaAno2 = rowDistCurricular(DistribuicaoModular.Columns.CargaHoraria)
                            fk_DistribuicaoCurricularAno2 = rowDistCurricular(DistribuicaoModular.Columns.Pk_DistribuicaoModulos)
                        Case serviceUtils.ListOfAnosPRofijNivel3(2)
                            cargaHorariaAno3 = rowDistCurricular(DistribuicaoModular.Columns.CargaHoraria)
                            fk_DistribuicaoCurricularAno3 = rowDistCurricular(DistribuicaoModular.Columns.Pk_DistribuicaoModulos)
                    End Select
                Else
                    ' As with disciplines, an unexpected count discards everything and returns an
                    ' empty list.
                    Return New List(Of DTODisciplinasTurmasCargasHorariasProfij)
                End If
            Next

            ' The UFCD code becomes the module's name. It stays empty when no record matches, and
            ' the first record is used when several match.
            Dim ufcd As String = ""
            If hashCursosUFCD.Contains(rowCurriculoModular.Try(MatrizModular.Columns.Fk_Modulo, 0)) Then
                ufcd = hashCursosUFCD(rowCurriculoModular.Try(MatrizModular.Columns.Fk_Modulo, 0)).First().Ufcd
            End If

            ' Adds the module row with the group option fixed at 0, Ordem defaulting to 0 when
            ' unreadable, and the modular flag set.
            l.Add(New DTODisciplinasTurmasCargasHorariasProfij(
                        rowCurriculoModular(MatrizModular.Columns.Fk_Curso),
                        rowCurriculoModular(MatrizModular.Columns.Fk_Modulo),
                        ufcd,
                        rowCurriculoModular(MatrizModular.Columns.CargaHorariaTotal),
                        0,
                        rowCurriculoModular(MatrizModular.Columns.Pk_MatrizModular),
                        cargaHorariaAno1,
                        fk_DistribuicaoCurricularAno1,
                        cargaHorariaAno2,
                        fk_DistribuicaoCurricularAno2,
                        cargaHorariaAno3,
                        fk_DistribuicaoCurricularAno3,
                        util.TryGetValue(Of Integer)(rowCurriculoModular(MatrizModular.Columns.Ordem), 0),
                        rowCurriculoModular(MatrizModular.Columns.MostraModuloNaPauta),
                        True))

        Next

        Return l

    End Function

    ''' <summary>
    ''' Lists the school's courses grouped by Profij teaching level. It can keep only non-official
    ''' courses, or only courses active in the given school year.
    ''' </summary>
    Public Function GetListOfNivelEnsinoAndCursosProfij(idEscola As Integer, soNaoOficial As Boolean, escolaAcores As Boolean, soActivos As Boolean, anoLetivo As Integer) As List(Of DTOCursos)

        Dim l As New List(Of DTOCursos)

        Dim serviceUtils As New UtilsService

        ' Courses of the school whose Azores curriculum flag equals escolaAcores.
        Dim query = DB.Select() _
                     .From(Curso.Schema) _
                     .Where(Curso.Columns.Fk_Escola).IsEqualTo(idEscola) _
                     .And(Curso.Columns.CurriculoAcores).IsEqualTo(escolaAcores)

        ' The optional filter and the name ordering are added to the same query before it runs.
        If soNaoOficial Then query.And(Curso.Columns.CursoOficial).IsEqualTo(0)
        query.OrderAsc(Curso.Columns.Nome)

        Dim ds As DataSet = query.ExecuteDataSet

        Dim dtCursos As DataTable = ds.Tables(0)
        dtCursos.UnNullify(False)
        Dim us As New GLOBAL_.UtilService

        ' Teaching levels in the Profij set; courses on any other level never reach the list.
        Dim profNiveis = DALMISI.DB.Select() _
                            .From(DALMISI.NivelEnsino.Schema) _
                            .Where(DALMISI.NivelEnsino.Columns.Pk_NivelEnsino).[In](serviceUtils.GetListOfNilvelEnsinoProfij) _
                            .ExecuteAsCollection(Of DALMISI.NivelEnsinoCollection)

        ' The outer loop sets the output order: levels in this collection's order, then courses by
        ' name within each level.
        For Each nivel As DALMISI.NivelEnsino In profNiveis
            Dim rowsCursos() As DataRow = dtCursos.Select(Curso.Columns.Fk_NivelEnsino & " = " & nivel.Pk_NivelEnsino)
            For Each rowCurso As DataRow In rowsCursos

                ' Loads each course again to test its start and end years against anoLetivo. This
                ' check runs even when soActivos is False.
                Dim activo = CheckIfCursoIsActivated(rowCurso.Try(Curso.Columns.Pk_Curso, 0), anoLetivo)

                ' Inactive courses are skipped only when soActivos is True.
                If soActivos AndAlso Not activo Then
                    Continue For
                End If

                ' Desactivado and DirectorCursoPodeEditarCurso are always False here. The course director
                ' goes into FK_DirectorCurso and Codigo_Interno into Codigo_Interno.
                l.Add(New DTOCursos(
                        rowCurso(Curso.Columns.Pk_Curso),
                        rowCurso(Curso.Columns.Nome),
                        rowCurso(Curso.Columns.Abreviatura),
                        rowCurso(Curso.Columns.DecretoLei),
                        nivel.Pk_NivelEnsino,
                        nivel.Abreviatura,
                        nivel.Designacao,
                        rowCurso(Curso.Columns.CursoOficial),
                        us.TryGetValue(Of String)(rowCurso(Curso.Columns.SaidaProfissional), ""),
                        us.TryGetValue(Of Integer)(rowCurso(Curso.Columns.Fk_CEFAreaFormacao), 0),
                        False,
                        us.TryGetValue(Of Boolean)(rowCurso(Curso.Columns.CurriculoAcores), False),
                        rowCurso.Try(Curso.Columns.AnoLectivoInicio, 0),
                        rowCurso.Try(Curso.Columns.AnoLectivoFim, 0),
                        rowCurso.Try(Curso.Columns.Fk_ProfessorDirectorCurso, 0),
                        rowCurso.Try(Curso.Columns.Codigo_Interno, 0),
                        False,
                        us.TryGetValue(Of Boolean)(rowCurso(Curso.Columns.CursoComUC), False)))

            Next
        Next

        Return l

    End Function
    ''' <summary>
    ''' Lists the school years of a teaching level as DTOs, in key order.
    ''' </summary>
    Public Function GetListOfAnosNivelEnsinoProfij(tiraP6 As Boolean, idNivelEnsino As Integer, idEscola As Integer) As List(Of DTONomeAnoEscolar)

        Dim l As New List(Of DTONomeAnoEscolar)
        Dim serviceUtils As New UtilsService

        ' Year names of the level from DALIDENT, sorted by Pk_NomeAnoEscolar, which is the order
        ' of the returned list.
        Dim collectionNomesAnoEscolar = DALIDENT.DB.Select().From(DALIDENT.NomeAnoEscolar.Schema) _
                                          .Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(idNivelEnsino) _
                                          .OrderAsc(DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar) _
                                          .ExecuteAsCollection(Of DALIDENT.NomeAnoEscolarCollection)

        For Each ano As DALIDENT.NomeAnoEscolar In collectionNomesAnoEscolar

            Dim nomeAbre As String = ano.NomeAbreviadoParaTurma
            Dim pkAno = ano.Pk_NomeAnoEscolar


            ' Designacao is the upper-cased abbreviation. The stored abbreviation goes unchanged
            ' into NomeAbreviadoParaTurma.
            l.Add(New DTONomeAnoEscolar(pkAno, nomeAbre.ToUpper(), ano.OrdemNoNivel, ano.Fk_NivelEnsino, ano.NomeAbreviadoParaTurma))

        Next

        Return l

    End Function

    ''' <summary>
    ''' Returns the modules of a class's course as Componente-tagged entries named by their UFCD
    ''' code. Where a module spans several years, only the rows for the class's year are kept.
    ''' </summary>
    Public Function DaDisciplinasECategoriasDaTurmaProfij(pkTurma As Integer, pauta As Boolean) As List(Of DTODisciplinaECategoriaProfij)

        Dim srvProf As New ProfessorService
        ' UFCD records by module key for the class's course. Every module returned by the query
        ' below must be in it, because the Dictionary indexer throws KeyNotFoundException for a
        ' missing key.
        Dim hashDaCurso As Dictionary(Of Integer, DALMISI.Cursos_Ufcd) = srvProf.DaHashModulosDoCursoPelaTurma(pkTurma)

        ' Grouping by every selected column gives one row per distinct module, category, year,
        ' hours and order. The category is selected under three aliases so each row has
        ' NomeReduzido, NomeExtenso and Categoria columns to overwrite later. Only modules that
        ' have a category, have nonzero distribution hours and belong to the class's course are
        ' kept.
        Dim q As SqlQuery = DB.Select(New Aggregate(MatrizModular.Fk_ModuloColumn, "Pk_Disciplina", AggregateFunction.GroupBy),
                                      New Aggregate(MatrizModular.CategoriaColumn, "NomeReduzido", AggregateFunction.GroupBy),
                                      New Aggregate(MatrizModular.CategoriaColumn, "NomeExtenso", AggregateFunction.GroupBy),
                                      New Aggregate(MatrizModular.CategoriaColumn, "Categoria", AggregateFunction.GroupBy),
                                      New Aggregate(DistribuicaoModular.Fk_AnoColumn, "Fk_Ano", AggregateFunction.GroupBy),
                                      New Aggregate(MatrizModular.CargaHorariaTotalColumn, "CargaHoraria", AggregateFunction.GroupBy),
                                      New Aggregate(MatrizModular.OrdemColumn, AggregateFunction.GroupBy)) _
                                 .From(MatrizModular.Schema) _
                                 .InnerJoin(DistribuicaoModular.Fk_MatrizModularColumn, MatrizModular.Pk_MatrizModularColumn) _
                                 .Where(MatrizModular.Columns.Categoria).IsNotEqualTo("") _
                                 .And(DistribuicaoModular.Columns.CargaHoraria).IsNotEqualTo(0) _
                                 .And(MatrizModular.Columns.Fk_Curso).IsEqualTo((New EnsinoBasico.CurriculosService).DaPKCursoPelaTurma(pkTurma))

        ' For the pauta, only modules marked to show on it are kept.
        If pauta Then q.And(MatrizModular.Columns.MostraModuloNaPauta).IsEqualTo(1)

        Dim dt As DataTable = q.ExecuteDataSet.Tables(0)

        ' Every row gets the same category text and the UFCD code as both short and full name, so
        ' the category stored in the database no longer affects the result.
        For Each r As DataRow In dt.Rows
            r("Categoria") = "Tecnológica"
            r("NomeExtenso") = hashDaCurso(r.Try("Pk_Disciplina", 0)).Ufcd
            r("NomeReduzido") = hashDaCurso(r.Try("Pk_Disciplina", 0)).Ufcd
        Next

        ' Year of the class, used to choose between the year rows of the same module.
        Dim anoDaTurma As Integer = New Turma(pkTurma).Fk_Ano

        ' A module with several year rows keeps only the rows for the class's year. With rows for
        ' years A and B and the class in year B, only B remains; if neither matches, both are
        ' deleted. A module with a single row is kept whatever its year.
        For Each pk As Integer In dt.Distinct(Of Int32)("Pk_Disciplina")
            Dim rowsDaDisciplinaEmModulos() As DataRow = dt.Select("Pk_Disciplina = " & pk)
            If rowsDaDisciplinaEmModulos.Length <= 1 Then Continue For
            For Each r As DataRow In rowsDaDisciplinaEmModulos.Where(Function(x) CInt(x("Fk_Ano")) <> anoDaTurma)
                r.Delete()
            Next
            ' Commits the deletions so the removed rows leave the table.
            dt.AcceptChanges()
        Next

        Dim lDTO As New List(Of DTODisciplinaECategoriaProfij)

        ' Walks the Componente values in declaration order and collects the rows whose Categoria
        ' equals each value's description. Every row now holds the same text, so only the value
        ' with that description yields rows. The final argument 0 makes MostraDisciplinaNaPauta
        ' False.
        For Each c As Componente In [Enum].GetValues(GetType(Componente))
            For Each r As DataRow In dt.Select("Categoria = '" & c.GetDescription & "'")
                lDTO.Add(New DTODisciplinaECategoriaProfij(c, r.Try("Pk_Disciplina", 0), r.Try("NomeReduzido"), r.Try("Fk_Ano", 0), r.Try("NomeExtenso"), r.Try("CargaHoraria", 0), 0))
            Next
        Next

        Return lDTO

    End Function

    ''' <summary>
    ''' Returns grade rows for a period, one per student and module or added discipline, with grade
    ''' and alinea values and descriptions resolved from their lookup tables.
    ''' </summary>
    Public Function DaListaNotasEAlineasPorMatriculasEModludosProfij(pksDisciplinas As List(Of Integer), pksMatriculas As List(Of Integer), periodo As Integer) As DataTable

        Dim util As New UtilService
        ' Module columns are aliased to the discipline names so both query results merge into the
        ' same columns.
        Dim sqlSelectNotas As String = LinhaMatriculaModulo.Columns.Fk_Matricula & " AS Fk_Matricula, " &
                                   MatrizModular.Columns.Fk_Modulo & " AS Fk_Disciplina, " &
                                   MatrizModular.Columns.Fk_GrupoOpcaoModular & " AS Fk_GrupoOpcaoDisciplinar, "

        Dim sqlSearchEmAdicaoCurriculoAluno = AdicaoCurriculoAluno.Columns.Fk_Matricula & " AS Fk_Matricula, " &
                                              AdicaoCurriculoAluno.Columns.Fk_Disciplina & " AS Fk_Disciplina, "

        ' The period picks which grade and alinea columns are read. Module rows carry only a grade
        ' key, while curriculum additions carry the grade value, description and positive flag
        ' directly.
        Select Case periodo
            Case 1
                sqlSelectNotas +=
                    LinhaMatriculaNotasModulo.Columns.Fk_AvaliacaoQuantitativaQualitativa1Periodo & " AS Fk_Avaliacao, " &
                    LinhaMatriculaNotasModulo.Columns.Fk_Alinea1Periodo & " AS Fk_Alinea "
                sqlSearchEmAdicaoCurriculoAluno +=
                    String.Join(", ", AdicaoCurriculoAluno.Columns.Nota1P & " ValorNota",
                                      AdicaoCurriculoAluno.Columns.Nota1PDescricao & " DescricaoNota",
                                      AdicaoCurriculoAluno.Columns.Nota1PPositiva & " PositivaNota",
                                      AdicaoCurriculoAluno.Columns.Fk_Alinea1Periodo & " Fk_Alinea")
            Case 2
                sqlSelectNotas +=
                    LinhaMatriculaNotasModulo.Columns.Fk_AvaliacaoQuantitativaQualitativa2Periodo & " AS Fk_Avaliacao, " &
                    LinhaMatriculaNotasModulo.Columns.Fk_Alinea2Periodo & " AS Fk_Alinea "
                sqlSearchEmAdicaoCurriculoAluno +=
                    String.Join(", ", AdicaoCurriculoAluno.Columns.Nota2P & " ValorNota",
                                    AdicaoCurriculoAluno.Columns.Nota2PDescricao & " DescricaoNota",
                                    AdicaoCurriculoAluno.Columns.Nota2PPositiva & " PositivaNota",
                                    AdicaoCurriculoAluno.Columns.Fk_Alinea2Periodo & " Fk_Alinea")
            Case 3
                sqlSelectNotas +=
                    LinhaMatriculaNotasModulo.Columns.Fk_AvaliacaoQuantitativaQualitativa3Periodo & " AS Fk_Avaliacao, " &
                    LinhaMatriculaNotasModulo.Columns.Fk_Alinea3Periodo & " AS Fk_Alinea "
                sqlSearchEmAdicaoCurriculoAluno +=
                    String.Join(", ", AdicaoCurriculoAluno.Columns.Nota3P & " ValorNota",
                                      AdicaoCurriculoAluno.Columns.Nota3PDescricao & " DescricaoNota",
                                      AdicaoCurriculoAluno.Columns.Nota3PPositiva & " PositivaNota",
                                      AdicaoCurriculoAluno.Columns.Fk_Alinea3Periodo & " Fk_Alinea")
        End Select

        ' Raw SQL joins each module enrolment line through its turn offer, modular offer and class
        ' to the matrix and its distribution, with the keys inlined by BuildIN. Lines with
        ' Fk_SituacaoMatricula 5 are dropped, only distribution rows whose year equals the class's
        ' year are kept, and DISTINCT removes the duplicates the joins produce.
        Dim sql As String = "SELECT DISTINCT " & sqlSelectNotas & " FROM " & Tables.LinhaMatriculaModulo &
                            " JOIN " & Tables.OfertaTurnoModulo & " ON " &
                                       LinhaMatriculaModulo.Columns.Fk_OfertaTurnoModulo & " = " & OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo &
                            " JOIN " & Tables.OfertaModular & " ON " &
                                       OfertaTurnoModulo.Columns.Fk_OfertaModular & " = " & OfertaModular.Columns.Pk_OfertaModular &
                            " JOIN " & Tables.Turma & " ON " &
                                       OfertaModular.Columns.Fk_Turma & " = " & Turma.Columns.Pk_Turma &
                            " JOIN " & Tables.MatrizModular & " ON " &
                                       OfertaModular.Fk_MatrizModularColumn.QualifiedName & " = " & MatrizModular.Columns.Pk_MatrizModular &
                            " JOIN " & Tables.DistribuicaoModular & " ON " &
                                       MatrizModular.Columns.Pk_MatrizModular & " = " & DistribuicaoModular.Fk_MatrizModularColumn.QualifiedName &
                            " LEFT JOIN " & Tables.LinhaMatriculaNota & " ON " &
                                       LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo & " = " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula &
                            " WHERE " & LinhaMatriculaModulo.Columns.Fk_Matricula & " IN " & UtilService.BuildIN(pksMatriculas, "") &
                                  " AND " & MatrizModular.Columns.Fk_Modulo & " IN " & UtilService.BuildIN(pksDisciplinas, "") &
                                  " AND " & LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula & " <> 5 " &
                                  " AND " & DistribuicaoModular.Fk_AnoColumn.QualifiedName & " = " & Turma.Fk_AnoColumn.QualifiedName

        ' Runs on the Basico connection without parameters.
        Dim dt1 As DataTable = Q(ConnString.SubsonicProviderHelpers.Basico, sql, EmptyParam)

        ' The second query reads the same students' added disciplines for the same keys.
        sql = "SELECT " & sqlSearchEmAdicaoCurriculoAluno & " FROM " & Tables.AdicaoCurriculoAluno &
              " WHERE " & AdicaoCurriculoAluno.Columns.Fk_Matricula & " IN " & UtilService.BuildIN(pksMatriculas, "") &
                    " AND " & AdicaoCurriculoAluno.Columns.Fk_Disciplina & " IN " & UtilService.BuildIN(pksDisciplinas, "")


        Dim dt2 As DataTable = Q(ConnString.SubsonicProviderHelpers.Basico, sql, EmptyParam)
        ' Gives the addition rows the group-option column the module rows already have, before the
        ' two tables are merged.
        dt2.Columns.Add("Fk_GrupoOpcaoDisciplinar", GetType(Int32))
        dt2 = UtilService.SetValueToCellsOn(dt2, "", "Fk_GrupoOpcaoDisciplinar # 0")

        ' Merge appends the addition rows. With the default schema action, columns only dt2 has
        ' (ValorNota, DescricaoNota, PositivaNota) are added to dt1 and are null on module rows,
        ' while Fk_Avaliacao is null on addition rows.
        dt1.Merge(dt2)
        ' These columns are filled from the alinea lookup in the loop below.
        dt1.Columns.Add("ValorAlinea", GetType(String))
        dt1.Columns.Add("DescricaoAlinea", GetType(String))
        dt1.AcceptChanges()

        ' Lookups keyed by the distinct grade and alinea keys found in both sources.
        Dim hashNotaQualitativa As Dictionary(Of Integer, TabelaAvaliacaoQuantitativaQualitativa) = EnsinoBasico.UtilService.HashAvaliacaoQuantitativaQualitativa(dt1.Distinct(Of Integer)("Fk_Avaliacao"))
        Dim hashAlinea As Dictionary(Of Integer, TabelaAvaliacaoAlinea) = EnsinoBasico.UtilService.HashAvaliacaoAlineas(dt1.Distinct(Of Integer)("Fk_Alinea"))

        Dim svcUtil As New UtilService

        For Each r As DataRow In dt1.Rows

            ' Null keys become 0 through the fallback before the Integer reads below; addition
            ' rows have no grade key, so they get 0.
            r("Fk_Avaliacao") = svcUtil.TryGetValue(Of Integer)(r("Fk_Avaliacao"), 0)
            r("Fk_Alinea") = svcUtil.TryGetValue(Of Integer)(r("Fk_Alinea"), 0)

            Dim pkAvaliacao As Integer = r("Fk_Avaliacao")
            Dim pkAlinea As Integer = r("Fk_Alinea")

            ' Starts from the row's own value and description, which come from the query for
            ' addition rows and fall back to empty strings for module rows.
            Dim notaValor As String = svcUtil.TryGetValue(Of String)(r("ValorNota"), "")
            Dim notaDescricao As String = svcUtil.TryGetValue(Of String)(r("DescricaoNota"), "")

            Dim alineaValor As String = ""
            Dim alineaDescricao As String = ""

            ' A key absent from a lookup, 0 included, keeps the row's own grade value and
            ' description, or empty strings when it has none.
            If hashNotaQualitativa.ContainsKey(pkAvaliacao) Then
                Dim notaObj As TabelaAvaliacaoQuantitativaQualitativa = hashNotaQualitativa(pkAvaliacao)
                notaValor = notaObj.Valor
                notaDescricao = notaObj.Descricao
            End If

            If hashAlinea.ContainsKey(pkAlinea) Then
                Dim alineaObj As TabelaAvaliacaoAlinea = hashAlinea(pkAlinea)
                alineaValor = alineaObj.Valor
                alineaDescricao = alineaObj.Descricao
            End If

            r("ValorNota") = notaValor
            r("DescricaoNota") = notaDescricao

            r("ValorAlinea") = alineaValor
            r("DescricaoAlinea") = alineaDescricao
            ' Each row and then the table are accepted, so the returned table has no pending
            ' changes.
            r.AcceptChanges()

        Next
        dt1.AcceptChanges()

        Return dt1

    End Function

    ''' <summary>
    ''' A course is active in a school year when it started in or before that year and either has no
    ''' end year (0) or ends in or after it. Start 5, end 0, year 7 gives True; start 5, end 6, year
    ''' 7 gives False.
    ''' </summary>
    Public Function CheckIfCursoIsActivated(pkCurso As Integer, anoLectivo As Integer) As Boolean

        ' Loads the course by key; both year checks read from it.
        Dim curso As New Curso(pkCurso)

        Dim beg As Boolean = curso.AnoLectivoInicio <= anoLectivo
        Dim fin As Boolean = curso.AnoLectivoFim = 0 OrElse Not (curso.AnoLectivoFim < anoLectivo)

        If Not beg Then
            Return False
        End If

        If Not fin Then
            Return False
        End If

        Return True

    End Function
End Class
End Namespace
