' Reads and writes the curricular matrix of a course, together with its per-year hour
' distribution. The read methods query the active MatrizCurricular rows of one course, joined to
' Disciplina. They then load every DistribuicaoCurricular row for those matrix keys in one query
' and pivot the rows by Fk_Ano into one DTO per matrix row. GravaDistribuicaoCurricularPriCiclo
' takes those DTOs back, reloads the records by key, batch-saves them and can pass the hours on to
' ActualizaCargaHorariaNasTurmas. GravaMatrizEDistribuicaoNovasDisciplinasPriCiclo inserts new
' matrix rows, each with four zero-hour distribution rows, and then calls
' ActualizaDisciplinasTurmas. The first-cycle read and save both use the course list from
' GetPKsCursoPriCicloDecretosLeiApos2011_Ate2014 to override the evaluation type for disciplines
' 168 and 5.
Imports System.Data.SqlClient
Imports SubSonic

Imports TalroZo.DALDTOs
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class CurriculosServiceNovoLayout

        ''' <summary>
        ''' Builds one DTO per active matrix row of the course, in Ordem order, holding hours and
        ''' distribution keys for Fk_Ano codes 5 to 8. The result is the same shape that
        ''' GravaDistribuicaoCurricularPriCiclo accepts and that
        ''' GravaMatrizEDistribuicaoNovasDisciplinasPriCiclo returns, so callers can merge and save
        ''' them together.
        ''' </summary>
        Public Function DaListaDisciplinasECargaHoraria1Ciclo(ByVal idCurso As Integer) As List(Of DTODisciplinasTurmas1Ciclo)
            Dim lista = New Generic.List(Of DTODisciplinasTurmas1Ciclo)

            ' Only rows with DisciplinaActiva equal to 1 are read. Ordering by Ordem here fixes
            ' the order of the returned list.
            Dim tableMaster = DB.Select(MatrizCurricular.Columns.Fk_Curso, _
                                        MatrizCurricular.Columns.Fk_Disciplina, _
                                        Disciplina.Columns.NomeExtenso, _
                                        MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, _
                                        MatrizCurricular.Columns.Pk_MatrizCurricular, _
                                        MatrizCurricular.Columns.Ordem, _
                                        MatrizCurricular.Columns.MostraDisciplinaNaPauta, _
                                        MatrizCurricular.Columns.MostraEmRegistosAvaliacao) _
                              .From(Disciplina.Schema) _
                              .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                              .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
                              .And(MatrizCurricular.Columns.DisciplinaActiva).IsEqualTo(1) _
                              .OrderAsc(MatrizCurricular.Columns.Ordem) _
                              .ExecuteDataSet().Tables(0)
            ' Collects the distinct matrix keys so that every detail row can be fetched in a
            ' single IN query rather than one query per discipline.
            Dim query As List(Of Integer) = tableMaster.Distinct(MatrizCurricular.Columns.Pk_MatrizCurricular)
            ' The detail rows come back sorted by Ordem, and the loop below relies on that order
            ' whenever two rows share an Fk_Ano.
            Dim tableDetail = DB.Select() _
                                       .From(DistribuicaoCurricular.Schema) _
                                       .Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).In(query) _
                                       .OrderAsc(DistribuicaoCurricular.Columns.Ordem) _
                                       .ExecuteDataSet()

            ' Used only to read the two display flags with defaults when the column value cannot
            ' be converted.
            Dim util As New UtilService()

            ' Fetched once before the loop, because the check inside it runs for every matrix row.
            Dim listaIdCursosPriCicloDecretosLeiApos2011_Ate2014 = GetPKsCursoPriCicloDecretosLeiApos2011_Ate2014()

            For Each dr As DataRow In tableMaster.Rows
                ' Zero is the default for each year. A year with no detail row therefore reports 0
                ' hours and key 0, and key 0 is what the save method treats as "no row" and skips.
                Dim cHpa As Double = 0.0
                Dim cHsa As Double = 0.0
                Dim cHta As Double = 0.0
                Dim cHqa As Double = 0.0

                Dim pk_DistribuicaCurricularPa As Integer = 0
                Dim pk_DistribuicaCurricularSa As Integer = 0
                Dim pk_DistribuicaCurricularTa As Integer = 0
                Dim pk_DistribuicaCurricularQa As Integer = 0

                Dim fkTipoAvaliacao As Integer = 0

                ' Filters the preloaded detail table in memory by this row's matrix key. The key
                ' is converted with CInt, so the filter expression compares numbers.
                For Each drr As DataRow In tableDetail.Tables(0).Select(DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " = " & CInt(dr(MatrizCurricular.Columns.Pk_MatrizCurricular)))

                    ' A null or unconvertible CargaHoraria becomes 0.0 instead of throwing.
                    Dim cargaHoraria As Double = DataRows.Try(Of Double)(drr, DistribuicaoCurricular.Columns.CargaHoraria, 0.0)
                    Dim pkDistribuicaoCurricular As Integer = CInt(drr(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular))

                    ' Fk_Ano codes 5, 6, 7 and 8 fill the first to fourth slots, and any other
                    ' code is ignored. If two rows carry the same code, the later one in Ordem
                    ' order overwrites the earlier.
                    Select Case CInt(drr(DistribuicaoCurricular.Columns.Fk_Ano))
                        Case 5
                            cHpa = cargaHoraria
                            pk_DistribuicaCurricularPa = pkDistribuicaoCurricular

                            ' The evaluation type comes only from the code 5 row. When no such row
                            ' exists, it stays 0.
                            fkTipoAvaliacao = CInt(drr(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao))
                        Case 6
                            cHsa = cargaHoraria
                            pk_DistribuicaCurricularSa = pkDistribuicaoCurricular
                        Case 7
                            cHta = cargaHoraria
                            pk_DistribuicaCurricularTa = pkDistribuicaoCurricular
                        Case 8
                            cHqa = cargaHoraria
                            pk_DistribuicaCurricularQa = pkDistribuicaoCurricular
                    End Select

                Next

                Dim idDisciplinaCurr As Integer = CInt(dr(MatrizCurricular.Columns.Fk_Disciplina))
                ' For courses in the list, disciplines 168 and 5 always report evaluation type 1,
                ' whatever is stored. For example, a listed course with discipline 5 and a stored
                ' type of 5 returns 1.
                If listaIdCursosPriCicloDecretosLeiApos2011_Ate2014.Contains(idCurso) AndAlso {168, 5}.Contains(idDisciplinaCurr) Then
                    fkTipoAvaliacao = 1
                End If

                ' A MostraDisciplinaNaPauta value that cannot be read defaults to False, while
                ' MostraEmRegistosAvaliacao defaults to True.
                lista.Add(New DTODisciplinasTurmas1Ciclo(CInt(dr(MatrizCurricular.Columns.Fk_Curso)), _
                                                         idDisciplinaCurr, _
                                                         CStr(dr(Disciplina.Columns.NomeExtenso)), _
                                                         CInt(dr(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar)), _
                                                         CInt(dr(MatrizCurricular.Columns.Pk_MatrizCurricular)), _
                                                         cHpa, pk_DistribuicaCurricularPa, _
                                                         cHsa, pk_DistribuicaCurricularSa, _
                                                         cHta, pk_DistribuicaCurricularTa, _
                                                         cHqa, pk_DistribuicaCurricularQa, CInt(dr(MatrizCurricular.Columns.Ordem)), fkTipoAvaliacao, _
                                                         util.TryGetValue(Of Boolean)(dr(MatrizCurricular.Columns.MostraDisciplinaNaPauta), False), _
                                                         util.TryGetValue(Of Boolean)(dr(MatrizCurricular.Columns.MostraEmRegistosAvaliacao), True)))
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Same pivot as the first-cycle reader, but with six slots for Fk_Ano codes 69 to 74. It
        ''' differs in three ways: it accepts any DisciplinaActiva value other than 0, it does not
        ''' read MostraEmRegistosAvaliacao, and it applies no course/discipline override to the
        ''' evaluation type.
        ''' </summary>
        Public Function DaListaDisciplinasECargaHorariaPrimarioAngola(ByVal idCurso As Integer) As List(Of DTODisciplinasTurmasPrimarioAngola)
            Dim lista = New Generic.List(Of DTODisciplinasTurmasPrimarioAngola)

            Dim tableMaster = DB.Select(MatrizCurricular.Columns.Fk_Curso, _
                                        MatrizCurricular.Columns.Fk_Disciplina, _
                                        Disciplina.Columns.NomeExtenso, _
                                        MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, _
                                        MatrizCurricular.Columns.Pk_MatrizCurricular, _
                                        MatrizCurricular.Columns.Ordem, _
                                        MatrizCurricular.Columns.MostraDisciplinaNaPauta) _
                              .From(Disciplina.Schema) _
                              .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                              .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
                              .And(MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0) _
                              .OrderAsc(MatrizCurricular.Columns.Ordem) _
                              .ExecuteDataSet().Tables(0)
            ' Distinct matrix keys feed the single IN query for the detail rows.
            Dim query As List(Of Integer) = tableMaster.Distinct(MatrizCurricular.Columns.Pk_MatrizCurricular)
            Dim tableDetail = DB.Select() _
                                       .From(DistribuicaoCurricular.Schema) _
                                       .Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).In(query) _
                                       .OrderAsc(DistribuicaoCurricular.Columns.Ordem) _
                                       .ExecuteDataSet()

            ' Needed only for the MostraDisciplinaNaPauta default.
            Dim util As New UtilService()

            For Each dr As DataRow In tableMaster.Rows
                ' Years without a detail row stay at 0 hours and key 0.
                Dim cH1A As Double = 0.0
                Dim cH2A As Double = 0.0
                Dim cH3A As Double = 0.0
                Dim cH4A As Double = 0.0
                Dim cH5A As Double = 0.0
                Dim cH6A As Double = 0.0

                Dim pk_DistribuicaCurricular1A As Integer = 0
                Dim pk_DistribuicaCurricular2A As Integer = 0
                Dim pk_DistribuicaCurricular3A As Integer = 0
                Dim pk_DistribuicaCurricular4A As Integer = 0
                Dim pk_DistribuicaCurricular5A As Integer = 0
                Dim pk_DistribuicaCurricular6A As Integer = 0

                Dim fkTipoAvaliacao As Integer = 0

                ' Detail rows for this matrix key, in Ordem order, so the later row wins when an
                ' Fk_Ano code repeats.
                For Each drr As DataRow In tableDetail.Tables(0).Select(DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " = " & CInt(dr(MatrizCurricular.Columns.Pk_MatrizCurricular)))

                    Dim cargaHoraria As Double = DataRows.Try(Of Double)(drr, DistribuicaoCurricular.Columns.CargaHoraria, 0.0)
                    Dim pkDistribuicaoCurricular As Integer = CInt(drr(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular))

                    ' Codes 69 to 74 map to the first to sixth slots in sequence, and any other
                    ' code is ignored.
                    Select Case CInt(drr(DistribuicaoCurricular.Columns.Fk_Ano))
                        Case 69
                            cH1A = cargaHoraria
                            pk_DistribuicaCurricular1A = pkDistribuicaoCurricular

                            ' The evaluation type comes only from the code 69 row and stays 0 if
                            ' that row is missing.
                            fkTipoAvaliacao = CInt(drr(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao))
                        Case 70
                            cH2A = cargaHoraria
                            pk_DistribuicaCurricular2A = pkDistribuicaoCurricular
                        Case 71
                            cH3A = cargaHoraria
                            pk_DistribuicaCurricular3A = pkDistribuicaoCurricular
                        Case 72
                            cH4A = cargaHoraria
                            pk_DistribuicaCurricular4A = pkDistribuicaoCurricular
                        Case 73
                            cH5A = cargaHoraria
                            pk_DistribuicaCurricular5A = pkDistribuicaoCurricular
                        Case 74
                            cH6A = cargaHoraria
                            pk_DistribuicaCurricular6A = pkDistribuicaoCurricular
                    End Select

                Next

                Dim idDisciplinaCurr As Integer = CInt(dr(MatrizCurricular.Columns.Fk_Disciplina))

                ' An unreadable MostraDisciplinaNaPauta is passed as False.
                lista.Add(New DTODisciplinasTurmasPrimarioAngola(CInt(dr(MatrizCurricular.Columns.Fk_Curso)), _
                                                         idDisciplinaCurr, _
                                                         CStr(dr(Disciplina.Columns.NomeExtenso)), _
                                                         CInt(dr(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar)), _
                                                         CInt(dr(MatrizCurricular.Columns.Pk_MatrizCurricular)), _
                                                         cH1A, pk_DistribuicaCurricular1A, _
                                                         cH2A, pk_DistribuicaCurricular2A, _
                                                         cH3A, pk_DistribuicaCurricular3A, _
                                                         cH4A, pk_DistribuicaCurricular4A, _
                                                         cH5A, pk_DistribuicaCurricular5A, _
                                                         cH6A, pk_DistribuicaCurricular6A, CInt(dr(MatrizCurricular.Columns.Ordem)), fkTipoAvaliacao, _
                                                         util.TryGetValue(Of Boolean)(dr(MatrizCurricular.Columns.MostraDisciplinaNaPauta), False)))
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Returns the distinct Pk_Curso values that match every filter in the query: not official,
        ''' Codigo_Interno above 0, AnoLectivoInicio within the given range, and Fk_NivelEnsino 2.
        ''' Nothing is cached, so each call runs the query again.
        ''' </summary>
        Public Function GetPKsCursoPriCicloDecretosLeiApos2011_Ate2014() As List(Of Integer)
            ' The key column is aliased to PK so that Distinct can read it by that name. The Using
            ' block disposes the table once the keys have been copied into the returned list.
            Using tbIdCursosDecretoLei As DataTable = DB.Select(Curso.Columns.Pk_Curso & " PK") _
                                                       .From(Curso.Schema) _
                                                        .Where(Curso.Columns.CursoOficial).IsEqualTo(0) _
                                                        .And(Curso.Columns.Codigo_Interno).IsGreaterThan(0) _
                                                        .And(Curso.Columns.AnoLectivoInicio).IsBetweenAnd(2012, 2014) _
                                                        .And(Curso.Columns.Fk_NivelEnsino).IsEqualTo(2).ExecuteDataSet().Tables(0)

                'cursos do 1.o Ciclo EB em vigor após Decreto-Lei n.º 139/2012 / despacho 15971 / 2012 (mais informações no dll Disciplina da CursosService)
                Return tbIdCursosDecretoLei.Distinct("PK")
            End Using
        End Function

        ''' <summary>
        ''' Writes edited first-cycle DTOs back by reloading each existing distribution and matrix
        ''' record from its key, setting the hours, evaluation type, Ordem and pauta flag, and
        ''' batch-saving them. When alteraTempos is True, the new hours are passed on to the turmas
        ''' for anoLectivo.
        ''' </summary>
        Public Sub GravaDistribuicaoCurricularPriCiclo(ByVal distribuicao As List(Of DTODisciplinasTurmas1Ciclo), ByVal anoLectivo As Integer, ByVal alteraTempos As Boolean)
            'Quando se altera a distribuicão temos que todas a disciplinas já foram apagadas.
            'Por isso só faz sentido inserir podendo ser dados novos ou dados já existentes
            Dim distribuicaoCurr As New DistribuicaoCurricularCollection
            ' Each DTO adds its matrix record here, whatever its distribution keys are.
            Dim matrizes As New MatrizCurricularCollection
            ' Maps "matrixKey#FkAno" to hours, for example "310#5" to 3.0. Because values are set
            ' through the indexer, a repeated key keeps the last value instead of throwing.
            Dim dicionarioTempos As New Dictionary(Of String, Double)

            ' The same course list the reader uses, so reading and saving agree on which
            ' disciplines are overridden.
            Dim listaIdCursosPriCicloDecretosLeiApos2011_Ate2014 = GetPKsCursoPriCicloDecretosLeiApos2011_Ate2014()

            For Each disciplina As DTODisciplinasTurmas1Ciclo In distribuicao
                ' Each record is built from the key stored in the DTO, so Fk_MatrizCurricular and
                ' Fk_Ano come from the stored row. A key of 0 gives a record that is never added
                ' below.
                Dim new_1A_distribuicaoCurr As New DistribuicaoCurricular(disciplina.Pk_DistribuicaoCurricularPriAno)
                Dim new_2A_distribuicaoCurr As New DistribuicaoCurricular(disciplina.Pk_DistribuicaoCurricularSegAno)
                Dim new_3A_distribuicaoCurr As New DistribuicaoCurricular(disciplina.Pk_DistribuicaoCurricularTerAno)
                Dim new_4A_distribuicaoCurr As New DistribuicaoCurricular(disciplina.Pk_DistribuicaoCurricularQuaAno)

                ' The hours from the DTO replace whatever the loaded record held, for each of the
                ' four years.
                new_1A_distribuicaoCurr.CargaHoraria = disciplina.CargaHorariaPriAno
                new_2A_distribuicaoCurr.CargaHoraria = disciplina.CargaHorariaSegAno
                new_3A_distribuicaoCurr.CargaHoraria = disciplina.CargaHorariaTerAno
                new_4A_distribuicaoCurr.CargaHoraria = disciplina.CargaHorariaQuaAno

                ' Já está lá tudo feito sobre isto mas continua a aparecer depois de TODO o trabalho já ter sido feito,
                ' canalhas dos despachos enviados pela DGE   

                Dim new_InovarDAL_MatrizCurricular As New MatrizCurricular(disciplina.Pk_MatrizCurricular)

                'para estas disciplinas como eram obrigatórias a todos os anos do primeiro ciclo (cumulativamente) 
                'temos que os classificar como tipo de avaliação cumulativo

                If listaIdCursosPriCicloDecretosLeiApos2011_Ate2014.Contains(disciplina.Fk_Curso) AndAlso {168, 5}.Contains(new_InovarDAL_MatrizCurricular.Fk_Disciplina) Then
                    ' For listed courses and for disciplines 168 and 5, the first three years get
                    ' type 5 and the fourth gets type 1. The discipline is taken from the reloaded
                    ' matrix row, not from the DTO.
                    new_1A_distribuicaoCurr.Fk_TipoAvaliacao = 5
                    new_2A_distribuicaoCurr.Fk_TipoAvaliacao = 5
                    new_3A_distribuicaoCurr.Fk_TipoAvaliacao = 5
                    new_4A_distribuicaoCurr.Fk_TipoAvaliacao = 1
                Else
                    ' All other disciplines get the DTO's single evaluation type for all four
                    ' years.
                    new_1A_distribuicaoCurr.Fk_TipoAvaliacao = disciplina.FK_TipoAvaliacao
                    new_2A_distribuicaoCurr.Fk_TipoAvaliacao = disciplina.FK_TipoAvaliacao
                    new_3A_distribuicaoCurr.Fk_TipoAvaliacao = disciplina.FK_TipoAvaliacao
                    new_4A_distribuicaoCurr.Fk_TipoAvaliacao = disciplina.FK_TipoAvaliacao
                End If

                ' Only years with an existing key are saved, so this method updates rows but never
                ' creates distribution rows.
                If disciplina.Pk_DistribuicaoCurricularPriAno <> 0 Then distribuicaoCurr.Add(new_1A_distribuicaoCurr)
                If disciplina.Pk_DistribuicaoCurricularSegAno <> 0 Then distribuicaoCurr.Add(new_2A_distribuicaoCurr)
                If disciplina.Pk_DistribuicaoCurricularTerAno <> 0 Then distribuicaoCurr.Add(new_3A_distribuicaoCurr)
                If disciplina.Pk_DistribuicaoCurricularQuaAno <> 0 Then distribuicaoCurr.Add(new_4A_distribuicaoCurr)

                ' Only the pauta flag and Ordem are written to the matrix. The DTO's
                ' MostraEmRegistosAvaliacao is not saved here.
                new_InovarDAL_MatrizCurricular.MostraDisciplinaNaPauta = disciplina.MostraDisciplinaNaPauta
                new_InovarDAL_MatrizCurricular.Ordem = disciplina.Ordem
                matrizes.Add(new_InovarDAL_MatrizCurricular)

                'Guardar a carga horário para actualizar disciplina turmas
                If disciplina.Pk_DistribuicaoCurricularPriAno <> 0 Then dicionarioTempos(new_1A_distribuicaoCurr.Fk_MatrizCurricular & "#" & new_1A_distribuicaoCurr.Fk_Ano) = disciplina.CargaHorariaPriAno
                If disciplina.Pk_DistribuicaoCurricularSegAno <> 0 Then dicionarioTempos(new_2A_distribuicaoCurr.Fk_MatrizCurricular & "#" & new_2A_distribuicaoCurr.Fk_Ano) = disciplina.CargaHorariaSegAno
                If disciplina.Pk_DistribuicaoCurricularTerAno <> 0 Then dicionarioTempos(new_3A_distribuicaoCurr.Fk_MatrizCurricular & "#" & new_3A_distribuicaoCurr.Fk_Ano) = disciplina.CargaHorariaTerAno
                If disciplina.Pk_DistribuicaoCurricularQuaAno <> 0 Then dicionarioTempos(new_4A_distribuicaoCurr.Fk_MatrizCurricular & "#" & new_4A_distribuicaoCurr.Fk_Ano) = disciplina.CargaHorariaQuaAno

            Next

            ' The distribution rows are saved before the matrix rows, each collection in its own
            ' batch.
            distribuicaoCurr.BatchSave()
            matrizes.BatchSave()

            ' When False, the dictionary built above is simply discarded.
            If alteraTempos Then
                'Codigo a mais, os tempos quando são gravados já são comparados criando history trigger;
                'para efeitos de tratamento "a cargas horárias nas turmas" basta chamar o metodo ActualizaCargaHorariaNasTurmas
                Call Me.ActualizaCargaHorariaNasTurmas(dicionarioTempos, anoLectivo)
            End If

        End Sub

        ''' <summary>
        ''' Creates a matrix row for each entry of lista (key is the discipline, value is the name
        ''' used in the result), each with four distribution rows for Fk_Ano 5 to 8 at 0 hours. It
        ''' returns matching DTOs and then syncs the new matrix keys with the turmas for anoLectivo.
        ''' </summary>
        Public Function GravaMatrizEDistribuicaoNovasDisciplinasPriCiclo(ByVal lista As Dictionary(Of Integer, String), ByVal pkCurso As Integer, _
                                                             ByVal fkEscola As Integer, ByVal ordem As Integer, ByVal anoLectivo As Integer, _
                                                             ByVal user As String, ByVal ip As String) As List(Of DTODisciplinasTurmas1Ciclo)

            Dim listaResult As New List(Of DTODisciplinasTurmas1Ciclo)

            'aceitam-se qualquer tipo de disciplina no primeiro ciclo, excepto de apoio.
            'Ou seja, aceita a disciplina de classificação por conceito quando esta disciplina fizer parte da AE/Ae.
            Dim TIPO_AVALIACAO_PRIMEIROCICLO As Integer = 5

            ' Collects the keys of the matrices created here, so the turma update runs once at the
            ' end.
            Dim idsMatrizCurricularSincronizar As New List(Of Integer)

            For Each kvp As KeyValuePair(Of Integer, String) In lista
                ' Each matrix is saved on its own before its distributions, because the
                ' distribution rows need the key that the save assigns.
                Dim newMatriz As New MatrizCurricular()

                With newMatriz
                    .CargaHorariaTotal = 0
                    ' New matrix rows get these fixed values: category text, option group 0, total
                    ' hours 0, active and visible in both the pauta and the evaluation records.
                    .Categoria = "Educação para a Cidadania"
                    .Fk_Curso = pkCurso
                    .Fk_Disciplina = kvp.Key

                    .Fk_GrupoOpcaoDisciplinar = 0
                    .Ordem = ordem
                    .SubCategoria = ""
                    .MostraDisciplinaNaPauta = True
                    .DisciplinaActiva = True
                    .MostraEmRegistosAvaliacao = True
                    ' The user, ip and 50 are passed to UtilService.BuildBySubSonic, and its
                    ' result is given to Save.
                    .Save(UtilService.BuildBySubSonic(user, ip, 50))
                End With

                'Initialize the pks de distribuição curricular
                Dim pkDistriutionPriAno As Integer = 0
                ' Keys remain 0 until the matching year's row is saved.
                Dim pkDistriutionSegAno As Integer = 0
                Dim pkDistriutionTerAno As Integer = 0
                Dim pkDistriutionQuaAno As Integer = 0

                'Foreach of the Ano, Insert distribution disciplina
                Dim ordemDistribuicao As Integer = 0
                ' Uses the same Fk_Ano codes 5 to 8 that DaListaDisciplinasECargaHoraria1Ciclo
                ' pivots, so the returned keys fill the same four slots. ordemDistribuicao runs
                ' from 0 to 3 within each matrix.
                For ano As Integer = 5 To 8
                    Dim newDistribuicao As New DistribuicaoCurricular()

                    With newDistribuicao
                        .CargaHoraria = 0.0
                        .Fk_Ano = ano
                        .Fk_Escola = fkEscola
                        ' Points the distribution at the matrix saved just above.
                        .Fk_MatrizCurricular = newMatriz.Pk_MatrizCurricular
                        .Fk_TipoAvaliacao = TIPO_AVALIACAO_PRIMEIROCICLO
                        .Ordem = ordemDistribuicao
                        .Save(UtilService.BuildBySubSonic(user, ip, 50))

                        ' The key is read after Save, once it is assigned, and stored in the slot
                        ' for that year.
                        Select Case ano
                            Case 5
                                pkDistriutionPriAno = .Pk_DistribuicaoCurricular
                            Case 6
                                pkDistriutionSegAno = .Pk_DistribuicaoCurricular
                            Case 7
                                pkDistriutionTerAno = .Pk_DistribuicaoCurricular
                            Case 8
                                pkDistriutionQuaAno = .Pk_DistribuicaoCurricular
                        End Select

                    End With
                    ordemDistribuicao += 1
                Next

                ' The DTO mirrors what the reader would return for this new row: all hours at 0.0,
                ' type 5, and the matrix's own flags.
                listaResult.Add(New DTODisciplinasTurmas1Ciclo(pkCurso, kvp.Key, kvp.Value, newMatriz.Fk_GrupoOpcaoDisciplinar, newMatriz.Pk_MatrizCurricular, _
                                                               0.0, pkDistriutionPriAno, 0.0, pkDistriutionSegAno, 0.0, pkDistriutionTerAno, 0.0, pkDistriutionQuaAno, ordem, _
                                                               TIPO_AVALIACAO_PRIMEIROCICLO, newMatriz.MostraDisciplinaNaPauta, newMatriz.MostraEmRegistosAvaliacao))

                ' Each discipline takes the next Ordem value. For example, a starting ordem of 7
                ' with three entries gives 7, 8 and 9.
                ordem += 1
                idsMatrizCurricularSincronizar.Add(newMatriz.Pk_MatrizCurricular)

            Next

            ' Runs once, after every matrix and distribution row has been saved. If lista was
            ' empty, the list passed is empty too.
            Me.ActualizaDisciplinasTurmas(idsMatrizCurricularSincronizar, anoLectivo, user, ip)
            Return listaResult
        End Function

        ''' <summary>
        ''' Second-cycle version of the pivot, with two slots for Fk_Ano codes 9 and 10. The
        ''' evaluation type is taken from every detail row, whatever its code, so the last row in
        ''' Ordem order decides it.
        ''' </summary>
        Public Function DaListaDisciplinasECargaHoraria2Ciclo(ByVal idCurso As Integer) As List(Of DTODisciplinasTurmas2Ciclo)
            Dim lista = New Generic.List(Of DTODisciplinasTurmas2Ciclo)

            Dim tableMaster = DB.Select(MatrizCurricular.Columns.Fk_Curso, _
                                        MatrizCurricular.Columns.Fk_Disciplina, _
                                        Disciplina.Columns.NomeExtenso, _
                                        MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, _
                                        MatrizCurricular.Columns.Pk_MatrizCurricular, _
                                        MatrizCurricular.Columns.Ordem, _
                                        MatrizCurricular.Columns.MostraDisciplinaNaPauta, _
                                        MatrizCurricular.Columns.MostraEmRegistosAvaliacao) _
                              .From(Disciplina.Schema) _
                              .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                              .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
                              .And(MatrizCurricular.Columns.DisciplinaActiva).IsEqualTo(1) _
                              .OrderAsc(MatrizCurricular.Columns.Ordem) _
                              .ExecuteDataSet().Tables(0)
            ' Same distinct-key extraction as above, with the element type written explicitly.
            Dim query As List(Of Integer) = tableMaster.Distinct(Of Integer)(MatrizCurricular.Columns.Pk_MatrizCurricular)
            Dim tableDetail = DB.Select() _
                                       .From(DistribuicaoCurricular.Schema) _
                                       .Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).In(query) _
                                       .OrderAsc(DistribuicaoCurricular.Columns.Ordem) _
                                       .ExecuteDataSet()
            Dim util As New UtilService()
            For Each dr As DataRow In tableMaster.Rows
                Dim cHqa As Double = 0.0
                Dim cHsa As Double = 0.0
                Dim pk_DistribuicaCurricularQa As Integer = 0
                Dim pk_DistribuicaCurricularSa As Integer = 0
                ' Stays 0 when the matrix row has no distribution rows at all.
                Dim fkTipoAvaliacao As Integer = 0

                For Each drr As DataRow In tableDetail.Tables(0).Select(DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " = " & CInt(dr(MatrizCurricular.Columns.Pk_MatrizCurricular)))
                    Dim cargaHoraria As Double = DataRows.Try(Of Double)(drr, DistribuicaoCurricular.Columns.CargaHoraria, 0.0)
                    Dim pkDistribuicaoCurricular As Integer = CInt(drr(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular))
                    ' This is set before the Fk_Ano check, so even rows with unmatched codes
                    ' change the reported type.
                    fkTipoAvaliacao = CInt(drr(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao))

                    ' Code 9 fills the first slot and code 10 the second, and any other code is
                    ' ignored.
                    Select Case CInt(drr(DistribuicaoCurricular.Columns.Fk_Ano))
                        Case 9
                            cHqa = cargaHoraria
                            pk_DistribuicaCurricularQa = pkDistribuicaoCurricular
                        Case 10
                            cHsa = cargaHoraria
                            pk_DistribuicaCurricularSa = pkDistribuicaoCurricular
                    End Select
                Next

                ' The display flags fall back to False for MostraDisciplinaNaPauta and True for
                ' MostraEmRegistosAvaliacao, as in the first-cycle reader.
                lista.Add(New DTODisciplinasTurmas2Ciclo(CInt(dr(MatrizCurricular.Columns.Fk_Curso)), _
                                                         CInt(dr(MatrizCurricular.Columns.Fk_Disciplina)), _
                                                         CStr(dr(Disciplina.Columns.NomeExtenso)), _
                                                         CInt(dr(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar)), _
                                                         CInt(dr(MatrizCurricular.Columns.Pk_MatrizCurricular)), _
                                                         cHqa, pk_DistribuicaCurricularQa, cHsa, pk_DistribuicaCurricularSa, CInt(dr(MatrizCurricular.Columns.Ordem)) _
                                                         , fkTipoAvaliacao, _
                                                         util.TryGetValue(Of Boolean)(dr(MatrizCurricular.Columns.MostraDisciplinaNaPauta), False), _
                                                         util.TryGetValue(Of Boolean)(dr(MatrizCurricular.Columns.MostraEmRegistosAvaliacao), True)))
            Next
            Return lista
        End Function

    End Class

End Namespace
