' Keeps the modules of vocational curriculum matrices, their hours per school year, and the
' student enrolments tied to them, and answers hour, lesson-period and absence-limit questions for
' classes and courses. Most readers start from ListarModulosDaMatriz(pkMatrizCurricular), which
' joins each module to its per-year distributions and skips soft-deleted rows. Its overloads
' narrow that list to one class's year. Writes go through GravarModuloNaMatriz, which saves the
' module before its distributions so they can point at its new key. When a year's hours change
' between zero and non-zero, it enrols students in that module or marks their enrolment lines
' deleted. Deletion is two-step: ApagarModulo only stamps DeletedOn, the listing queries filter on
' it, and ApagarRegistosMarcados later removes stamped rows for good.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico.Vocacional

    Public Class CursoService

        ''' <summary>
        ''' Loads a curriculum matrix entity by its key; shared, so callers need no service
        ''' instance.
        ''' </summary>
        Public Shared Function DaMatriz(idMatriz As Integer) As InovarDal.DALENSINOBASICO.MatrizCurricular
            Return New InovarDal.DALENSINOBASICO.MatrizCurricular(idMatriz)
        End Function
        ''' <summary>
        ''' Expands a joint-lesson summary identifier into the distinct classes whose summaries
        ''' carry it, then checks the module against each of them. A blank identifier means there is
        ''' no joint lesson to check, so the empty string, the "all present" answer, comes back at
        ''' once.
        ''' </summary>
        Public Function VerificaVocacionalListaTurmasModuloEmFalta(pkDisciplina As Integer, SumarioAulasConjuntas As String, numeroModulo As Integer, idModulo As Integer) As String
            If String.IsNullOrWhiteSpace(SumarioAulasConjuntas) Then Return String.Empty
            Dim turmas = DataTables.Distinct(InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.ProfessorSumario.Columns.Fk_Turma).
                              From(InovarDal.DALENSINOBASICO.ProfessorSumario.Schema).
                              Where(InovarDal.DALENSINOBASICO.ProfessorSumario.Columns.SumarioAulasConjuntas).
                              IsEqualTo(SumarioAulasConjuntas).
                              ExecuteDataSet().Tables(0), InovarDal.DALENSINOBASICO.ProfessorSumario.Columns.Fk_Turma)

            Return VerificaVocacionalListaTurmasModuloEmFalta(pkDisciplina, turmas, numeroModulo, idModulo)
        End Function
        ''' <summary>
        ''' Wraps the list of classes that lack the module into a user-facing message. An empty
        ''' string means every class has it, so callers can test the result with IsNullOrEmpty.
        ''' </summary>
        Public Function VerificaVocacionalListaTurmasModuloEmFalta(pkDisciplina As Integer, turmas As List(Of Integer), numeroModulo As Integer, idModulo As Integer) As String
            Dim listaTurmas = VocacionalListaTurmasModuloEmFalta(pkDisciplina, turmas, numeroModulo, idModulo)
            If listaTurmas.Count > 0 Then
                Return "O módulo selecionado não existe na(s) seguinte(s) turma(s) da aula conjunta:" & Environment.NewLine & String.Join(Environment.NewLine, listaTurmas)
            Else
                Return String.Empty
            End If
        End Function
        ''' <summary>
        ''' A class counts as missing the module when GetPk_MatrizModuloVocacional returns 0 for it,
        ''' that is, when no module of the class's matrix and year matches. Each miss adds the class
        ''' designation, not its key. Lookups run one class at a time, so a long class list issues
        ''' several queries per class.
        ''' </summary>
        Public Function VocacionalListaTurmasModuloEmFalta(pkDisciplina As Integer, turmas As List(Of Integer), numeroModulo As Integer, idModulo As Integer) As List(Of String)
            Dim listaTurmas As New List(Of String)
            For Each pkTurma In turmas
                Dim temPkMatrizModulo = GetPk_MatrizModuloVocacional(pkDisciplina, pkTurma, numeroModulo, idModulo)
                If temPkMatrizModulo = 0 Then
                    Dim designacaoTurma = New TurmaService().DaDesignacaoTurma(pkTurma)
                    listaTurmas.Add(designacaoTurma)
                End If
            Next
            Return listaTurmas
        End Function
        ''' <summary>
        ''' Looks for the module among those of the discipline's matrix for the class's year that
        ''' have non-zero hours, via the two-argument ListarModulosDaMatriz. A module number of 0
        ''' means "match by code": the code of module idModulo is read and compared to each
        ''' candidate's Cod. Otherwise the number itself is compared. Find takes the first match in
        ''' list order. Returns 0 when nothing matches, which callers treat as "missing".
        ''' </summary>
        Public Function GetPk_MatrizModuloVocacional(pkDisciplina As Integer, pkTurma As Integer, numeroModulo As Integer, idModulo As Integer) As Integer

            Dim modulos = ListarModulosDaMatriz(pkDisciplina, pkTurma)
            Dim moduloEncontrado As DTOModulo = Nothing
            If numeroModulo = 0 Then
                Dim codModulo = GetCodModulo(idModulo)
                moduloEncontrado = modulos.Find(Function(x) x.Cod = codModulo)
            Else
                moduloEncontrado = modulos.Find(Function(x) x.Numero = numeroModulo)
            End If

            If moduloEncontrado IsNot Nothing Then Return moduloEncontrado.Pk_MatrizModuloVocacional
            Return 0
        End Function
        ''' <summary>
        ''' Reads the Cod column of one module row by key with a single scalar query. Deleted
        ''' modules are not filtered here.
        ''' </summary>
        Private Function GetCodModulo(idModulo As Integer) As String
            Return InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Cod).
                From(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Schema).
                Where(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Pk_MatrizModuloVocacional).IsEqualTo(idModulo).
                ExecuteScalar(Of String)
        End Function
        ''' <summary>
        ''' Lists the active disciplines of a course (DisciplinaActiva not 0), ordered by Ordem. For
        ''' each one, it calls ListarCargaHorariaModuloPorAno, which runs its own queries per row,
        ''' so the cost grows with the number of disciplines times the number of years.
        ''' </summary>
        Public Function ListarDisciplinasECarga(pkCurso As Integer) As List(Of DTODisciplinaComCargaHoraria)

            Dim lista As New List(Of DTODisciplinaComCargaHoraria)

            Dim table = InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso & " Fk_Curso",
                InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                InovarDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " NomeExtenso",
                InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " Pk_MatrizCurricular",
                InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Ordem & " Ordem",
                InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.MostraDisciplinaNaPauta & " MostraDisciplinaNaPauta",
                InovarDal.DALENSINOBASICO.MatrizCurricular.CategoriaColumn.QualifiedName & " Componente",
                InovarDal.DALENSINOBASICO.MatrizCurricular.SubCategoriaColumn.QualifiedName & " SubComponente").
                From(InovarDal.DALENSINOBASICO.Disciplina.Schema).
                InnerJoin(InovarDal.DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, InovarDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn).
                Where(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso).
                And(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0).
                OrderAsc(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Ordem).
                ExecuteDataSet().Tables(0)

            ' The DTO constructor takes its values by position. Year-1 and year-2 hours sit before
            ' Ordem, and year-3 hours come after MostraDisciplinaNaPauta, so any change to the
            ' constructor's parameter order must be mirrored here.
            For Each row As DataRow In table.Rows
                Dim pk_MatrizCurricular = CInt(row("Pk_MatrizCurricular"))
                ' A fixed 2 is passed in the constructor slot after the year-3 hours for every
                ' row.
                Dim gao = 2
                Dim cargaHorariaAnos = ListarCargaHorariaModuloPorAno(pk_MatrizCurricular)
                lista.Add(New DTODisciplinaComCargaHoraria(
                      DataRows.Try(row, "Fk_Curso", 0),
                      DataRows.Try(row, "Fk_Disciplina", 0),
                      DataRows.Try(row, "NomeExtenso"),
                      DataRows.Try(row, "Fk_GrupoOpcaoDisciplinar", 0),
                      DataRows.Try(row, "Pk_MatrizCurricular", 0),
                      cargaHorariaAnos.Item1.CargaHoraria,
                      cargaHorariaAnos.Item2.CargaHoraria,
                      DataRows.Try(row, "Ordem", 0),
                      DataRows.Try(Of Boolean)(row, "MostraDisciplinaNaPauta", False),
                      cargaHorariaAnos.Item3.CargaHoraria,
                      gao,
                      DataRows.Try(row, "Componente"),
                      DataRows.[Try](row, "SubComponente")))


            Next
            Return lista
        End Function

        ''' <summary>
        ''' Creates one curriculum matrix per discipline id, each with the next free order in the
        ''' course, plus one zero-hour DistribuicaoCurricular per school year of the course's
        ''' teaching level. Example: disciplines {7, 9}, next order 12 and three years give matrices
        ''' with orders 12 and 13, each with distributions ordered 1, 2, 3. When reageNasTurmas is
        ''' set, the new matrix keys are then pushed to the classes for the given school year.
        ''' </summary>
        Public Sub GravarNovasDisciplinas(pkDisciplinas As IEnumerable(Of Integer), pkCurso As Integer,
                                          anoLectivo As Integer, componente As String, subcomponente As String, reageNasTurmas As Boolean,
                                          user As String, ip As String, pkTurma As Integer)

            Dim curso As New InovarDal.DALENSINOBASICO.Curso(pkCurso)

            ' The years come from the course's teaching level, so the number of distributions
            ' created per matrix equals the number of year names defined for that level.
            Dim anos = New InovarDal.DALIDENT.NomeAnoEscolarCollection().Where(InovarDal.DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino, curso.Fk_NivelEnsino).Load()

            Dim servicoCurriculos = New CurriculosService
            Dim novaOrdemDisponivel = servicoCurriculos.DaProximaOrdemDisponivelMatrizCurricular(pkCurso)

            Dim pkMatrizes As New List(Of Integer)
            For Each pkDisciplina In pkDisciplinas
                Dim matriz As New InovarDal.DALENSINOBASICO.MatrizCurricular()
                matriz.CargaHorariaTotal = 0
                matriz.Categoria = componente
                matriz.Fk_Curso = pkCurso
                matriz.Fk_Disciplina = pkDisciplina
                matriz.Fk_GrupoOpcaoDisciplinar = 0
                matriz.Ordem = novaOrdemDisponivel
                matriz.SubCategoria = subcomponente
                matriz.DisciplinaActiva = True
                matriz.MostraDisciplinaNaPauta = True
                ' The matrix must be saved before its distributions are built, because
                ' Pk_MatrizCurricular is only known after the save and each distribution needs it
                ' as a foreign key.
                matriz.Save(UtilService.BuildBySubSonic(user, ip, 50))
                pkMatrizes.Add(matriz.Pk_MatrizCurricular)
                Dim ordemAtual = 1
                ' ordemAtual restarts at 1 for every matrix, so distribution order is per matrix
                ' and follows the load order of the years.
                For Each ano In anos

                    Dim distribuicao As New InovarDal.DALENSINOBASICO.DistribuicaoCurricular()
                    distribuicao.CargaHoraria = 0
                    distribuicao.Fk_Ano = ano.Pk_NomeAnoEscolar
                    distribuicao.Fk_Escola = curso.Fk_Escola
                    distribuicao.Fk_MatrizCurricular = matriz.Pk_MatrizCurricular
                    distribuicao.Fk_TipoAvaliacao = 2
                    distribuicao.Ordem = ordemAtual
                    distribuicao.Save(UtilService.BuildBySubSonic(user, ip, 50))
                    ordemAtual += 1
                Next
                ' The order counter moves on once per discipline, so disciplines keep the order in
                ' which the caller enumerated them.
                novaOrdemDisponivel += 1
            Next

            If (reageNasTurmas) Then
                Dim moduloService = New CurriculosServiceNovoLayout()
                moduloService.ActualizaDisciplinasTurmas(pkMatrizes, anoLectivo, user, ip)
            End If
        End Sub

        ''' <summary>
        ''' Reduces the module list of a matrix to distinct module keys. Modules with no live
        ''' distribution rows are not in that list, because the underlying query uses an inner join.
        ''' </summary>
        Public Function ListarIDsModulosDaMatriz(pkMatrizCurricular As Integer) As IEnumerable(Of Integer)
            Dim modulos = ListarModulosDaMatriz(pkMatrizCurricular)
            Return modulos.Select(Function(x) x.Pk_MatrizModuloVocacional).Distinct
        End Function
        ''' <summary>
        ''' Runs one joined query that returns one row per live module and live distribution pair,
        ''' then regroups the rows by module key. A module with three yearly distributions becomes
        ''' one DTO with three Distribuicao entries. The scalar module fields are read from the
        ''' first row of each group, since they repeat on every row of that group. The Using block
        ''' disposes of the table once the DTOs are built.
        ''' </summary>
        Public Function ListarModulosDaMatriz(pkMatrizCurricular As Integer) As List(Of DTOModulo)
            Dim lista As New List(Of DTOModulo)
            Using table = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Tables.MatrizModuloVocacional & ".*", InovarDal.DALENSINOBASICO.Tables.DistribuicaoModuloVocacional & ".*").
                From(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Schema).
                InnerJoin(InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.Fk_MatrizModuloVocacionalColumn, InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Pk_MatrizModuloVocacionalColumn).
                Where(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Fk_MatrizCurricular).IsEqualTo(pkMatrizCurricular).
                And(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.DeletedOnColumn).IsNull.
                And(InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.DeletedOnColumn).IsNull.
                OrderAsc(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.OrdemModulo).
                ExecuteDataSet().Tables(0)

                ' Year names for all the year keys in the result are fetched in one go, so the
                ' loop below does not query once per row.
                Dim hashAno = UtilService.HashNomeAnoEscolar(DataTables.Distinct(table, InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.Columns.Fk_Ano))
                For Each pkMatrizModuloVocacional In DataTables.Distinct(table, InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Pk_MatrizModuloVocacional)
                    ' DataTable.Select takes a filter expression string, built here as "<column> =
                    ' <key>" from an integer key, to pick the rows of one module.
                    Dim rows = table.Select(InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.Columns.Fk_MatrizModuloVocacional & " = " & pkMatrizModuloVocacional)
                    Dim distribuicao = New List(Of DTODistribuicaoModulo)
                    For Each row As DataRow In rows
                        ' A year key that has no entry in the hash yields an empty year object, so
                        ' its Fk_Ano and Ano fall back to that object's defaults instead of
                        ' raising an error.
                        Dim ano = hashAno.[Try](row.[Try](InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.Columns.Fk_Ano, 0), New InovarDal.DALIDENT.NomeAnoEscolar())
                        distribuicao.Add(New DTODistribuicaoModulo() With {
                                                               .CargaHoraria = row.Try(Of Double)(InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.Columns.CargaHoraria, 0),
                                                               .Fk_Ano = ano.Pk_NomeAnoEscolar,
                                                               .Ano = ano.Designacao,
                                                               .Pk_DistribuicaoModuloVocacional = row.[Try](InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.Columns.Pk_DistribuicaoModuloVocacional, 0)
                            })
                    Next

                    lista.Add(New DTOModulo() With {
                                            .Cod = DataRows.[Try](rows.First, InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Cod),
                                            .Descricao = DataRows.[Try](rows.First, InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Descricao),
                                            .Numero = DataRows.[Try](rows.First, InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Numero, 0),
                                            .OrdemModulo = DataRows.[Try](rows.First, InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.OrdemModulo, 0),
                                            .Pk_MatrizModuloVocacional = pkMatrizModuloVocacional,
                                            .Fk_MatrizCurricular = pkMatrizCurricular,
                                            .Distribuicao = distribuicao,
                                            .DoTipoUC = DataRows.[Try](Of Boolean)(rows.First, InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.DoTipoUC, False),
                                            .PontosUC = DataRows.[Try](Of Double)(rows.First, InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.PontosUC, 0)
                        })
                Next
            End Using
            Return lista
        End Function
        ''' <summary>
        ''' Resolves the matrix from class and discipline, then keeps only distributions for the
        ''' class's own year with non-zero hours. Modules left with no distribution are dropped. The
        ''' result therefore answers "which modules does this class actually take this year".
        ''' </summary>
        Public Function ListarModulosDaMatriz(pkDisciplina As Integer, pkTurma As Integer) As List(Of DTOModulo)
            Dim matrizService As New TurmaServiceNovoLayout
            Dim pkMatrizCurricular = matrizService.DaPKMatrizCurricular(pkTurma, pkDisciplina)
            Dim modulos = ListarModulosDaMatriz(pkMatrizCurricular)

            Dim pkAno = (New TurmaService()).DaIDAnoPeloIDTurma(pkTurma)

            For Each modulo In modulos
                ' Both conditions remove an entry, so a distribution of the right year but 0 hours
                ' also goes. Example: class year 11, distributions {11: 50, 12: 30} leaves {11:
                ' 50}; {11: 0} leaves nothing, and the module is then removed below.
                modulo.Distribuicao.RemoveAll(Function(y) y.Fk_Ano <> pkAno OrElse y.CargaHoraria = 0)
            Next
            modulos.RemoveAll(Function(x) x.Distribuicao.Count = 0)
            Return modulos
        End Function
        ''' <summary>
        ''' Same as the two-argument overload, but the matrix lookup also uses the disciplinary
        ''' option group. The year filter can be switched off. When it is off, only modules with no
        ''' distribution at all are dropped; zero-hour entries stay.
        ''' </summary>
        Public Function ListarModulosDaMatriz(pkDisciplina As Integer, pkTurma As Integer, pkGrupoOpcaoDisciplinar As Integer, apenasModulosDoAnoDaTurma As Boolean) As List(Of DTOModulo)
            Dim matrizService As New TurmaServiceNovoLayout
            Dim pkMatrizCurricular = matrizService.DaPKMatrizCurricular(pkTurma, pkDisciplina, pkGrupoOpcaoDisciplinar)
            Dim modulos = ListarModulosDaMatriz(pkMatrizCurricular)

            If apenasModulosDoAnoDaTurma Then
                Dim pkAno = (New TurmaService()).DaIDAnoPeloIDTurma(pkTurma)

                For Each modulo In modulos
                    modulo.Distribuicao.RemoveAll(Function(y) y.Fk_Ano <> pkAno OrElse y.CargaHoraria = 0)
                Next
            End If

            modulos.RemoveAll(Function(x) x.Distribuicao.Count = 0)
            Return modulos
        End Function
        ''' <summary>
        ''' Keeps distributions of the class's year and of years whose key is lower, with non-zero
        ''' hours, treating a smaller year key as an earlier year. Example: class year key 12 keeps
        ''' entries for 11 and 12 and removes 13.
        ''' </summary>
        Public Function ListarModulosDaMatrizDoMesmoAnoEAnosAnteriores(pkDisciplina As Integer, pkTurma As Integer, pkGrupoOpcaoDisciplinar As Integer) As List(Of DTOModulo)
            Dim modulos = ListarModulosDaMatriz(pkDisciplina, pkTurma, pkGrupoOpcaoDisciplinar, False)

            ' The class's year is read straight from the class row. ExecuteScalar(Of Integer)
            ' gives 0 when the class is not found, and with 0 the filter below removes every
            ' distribution.
            Dim pkAno As Integer = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano).
                From(InovarDal.DALENSINOBASICO.Turma.Schema).
                Where(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(pkTurma).
                ExecuteScalar(Of Integer)


            For Each modulo In modulos
                modulo.Distribuicao.RemoveAll(Function(y) y.Fk_Ano > pkAno OrElse y.CargaHoraria = 0)
            Next
            modulos.RemoveAll(Function(x) x.Distribuicao.Count = 0)
            Return modulos
        End Function
        ''' <summary>
        ''' Year filter like the four-argument overload with apenasModulosDoAnoDaTurma set. Here the
        ''' class's year is read directly from the class row instead of through TurmaService.
        ''' </summary>
        Public Function ListarModulosDaMatrizDoMesmoAno(pkDisciplina As Integer, pkTurma As Integer, pkGrupoOpcaoDisciplinar As Integer) As List(Of DTOModulo)
            Dim modulos = ListarModulosDaMatriz(pkDisciplina, pkTurma, pkGrupoOpcaoDisciplinar, False)

            Dim pkAno As Integer = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano).
                From(InovarDal.DALENSINOBASICO.Turma.Schema).
                Where(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(pkTurma).
                ExecuteScalar(Of Integer)


            For Each modulo In modulos
                modulo.Distribuicao.RemoveAll(Function(y) y.Fk_Ano <> pkAno OrElse y.CargaHoraria = 0)
            Next
            modulos.RemoveAll(Function(x) x.Distribuicao.Count = 0)
            Return modulos
        End Function

        ''' <summary>
        ''' Offers modules that could be reused: those of other courses at teaching levels 28 or 29
        ''' whose matrix has the same discipline and option group as this one. Modules this matrix
        ''' already holds are excluded, and so are soft-deleted ones. The typed list fills only the
        ''' five selected columns, so Distribuicao and the UC fields of the returned DTOs are left
        ''' unset.
        ''' </summary>
        Public Function ListarModulosDoutroCursoMesmaDisciplina(pkMatrizCurricular As Integer) As List(Of DTOModulo)

            Dim matriz As New InovarDal.DALENSINOBASICO.MatrizCurricular(pkMatrizCurricular)


            Dim existingModules = ListarIDsModulosDaMatriz(pkMatrizCurricular).ToList
            ' A NOT IN clause needs at least one value, so -1 is put in when the matrix has no
            ' modules yet.
            If existingModules.Count = 0 Then existingModules.Add(-1)
            Return InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Pk_MatrizModuloVocacional & " Pk_MatrizModuloVocacional",
                              InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Cod & " Cod",
                              InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Numero & " Numero",
                              InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Descricao & " Descricao",
                              InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.OrdemModulo & " OrdemModulo").
                From(InovarDal.DALENSINOBASICO.MatrizCurricular.Schema).
                InnerJoin(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Fk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                InnerJoin(InovarDal.DALENSINOBASICO.Curso.Pk_CursoColumn, InovarDal.DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn).
                Where(InovarDal.DALENSINOBASICO.Curso.Columns.Pk_Curso).IsNotEqualTo(matriz.Fk_Curso).
                And(InovarDal.DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino).In(New Object() {28, 29}).
                And(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(matriz.Fk_Disciplina).
                And(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(matriz.Fk_GrupoOpcaoDisciplinar).
                And(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Pk_MatrizModuloVocacional).NotIn(existingModules).
                And(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.DeletedOn).IsNull.
                OrderAsc(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.OrdemModulo).
                ExecuteTypedList(Of DTOModulo)()
        End Function
        ''' <summary>
        ''' Soft delete: only DeletedBy and DeletedOn are set. The listing queries filter on
        ''' DeletedOn, and ApagarRegistosMarcados removes the row for good later. Distribution rows
        ''' and enrolment lines are left untouched.
        ''' </summary>
        Public Sub ApagarModulo(pkModulo As Integer, user As String, ip As String)

            Dim modulo As New InovarDal.DALENSINOBASICO.MatrizModuloVocacional(pkModulo)

            modulo.DeletedBy = UtilService.BuildBySubSonic(user, ip, 250)
            modulo.DeletedOn = Now
            modulo.Save(modulo.DeletedBy)

        End Sub

        ''' <summary>
        ''' Builds a "course - discipline" label for the matrix that owns the module, and returns ""
        ''' when the module key loads nothing. The module is loaded by column and value, then the
        ''' matrix, course and discipline are loaded one by one: four reads per call.
        ''' </summary>
        Public Function ListarUmCursoDisciplinaComModulo(pkMatrizModuloVocacional As Integer) As String
            Dim modulo As New InovarDal.DALENSINOBASICO.MatrizModuloVocacional(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Pk_MatrizModuloVocacional, pkMatrizModuloVocacional)
            If modulo.IsNew Then Return ""
            Dim matriz As New InovarDal.DALENSINOBASICO.MatrizCurricular(modulo.Fk_MatrizCurricular)
            Dim curso As New InovarDal.DALENSINOBASICO.Curso(matriz.Fk_Curso)
            Dim disciplina As New InovarDal.DALENSINOBASICO.Disciplina(matriz.Fk_Disciplina)
            Return "{0} - {1}".FormatWith(curso.Nome, disciplina.NomeExtenso)
        End Function

        ''' <summary>
        ''' Inserts or updates a module and its per-year distributions. The generated keys are
        ''' written back into the DTO, so callers such as GravaModulosDumCursoParaOutro see the new
        ''' keys. For an existing row, the log entry is taken before any field is changed, so it
        ''' records the old values.
        ''' </summary>
        Public Sub GravarModuloNaMatriz(ByRef matriz As DTOModulo, user As String, ip As String)
            Dim log As New LogService(user, ip)

            Dim modulo As New InovarDal.DALENSINOBASICO.MatrizModuloVocacional(matriz.Pk_MatrizModuloVocacional)
            If Not modulo.IsNew Then
                log.SetLog("E1C11604-F672-4059-82DF-9CF779258A23", modulo)
            End If
            modulo.Cod = matriz.Cod
            modulo.Descricao = matriz.Descricao
            modulo.Fk_MatrizCurricular = matriz.Fk_MatrizCurricular
            modulo.Numero = matriz.Numero
            modulo.OrdemModulo = matriz.OrdemModulo
            modulo.DoTipoUC = matriz.DoTipoUC
            modulo.PontosUC = matriz.PontosUC
            modulo.Save(UtilService.BuildBySubSonic(user, ip, 250))
            ' The DTO gets the saved key before the loop, because each distribution's foreign key
            ' is taken from it.
            matriz.Pk_MatrizModuloVocacional = modulo.Pk_MatrizModuloVocacional

            ' Entries with Fk_Ano 0 or below are skipped, not saved, and keep their existing key
            ' in the DTO.
            For Each distribs In matriz.Distribuicao.Where(Function(x) x.Fk_Ano > 0)
                Dim distribuicao As New InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional(distribs.Pk_DistribuicaoModuloVocacional)
                ' Both flags compare the stored hours with the incoming hours before the entity is
                ' overwritten, so they must be computed ahead of the assignments below. Example:
                ' stored 0 and new 30 sets the first flag and triggers enrolment. Stored 30 and
                ' new 0 sets the second flag and marks enrolments deleted. Stored 30 and new 45
                ' sets neither.
                Dim noDoObjetoEraVaziaEPassouAConterHoras = distribuicao.CargaHoraria = 0 AndAlso distribs.CargaHoraria <> 0
                Dim noDoObjetoEraComHorasPassouAVazia = distribuicao.CargaHoraria <> 0 AndAlso distribs.CargaHoraria = 0
                If Not distribuicao.IsNew Then
                    log.SetLog("7878BF1B-D31E-4182-B893-53FB54F0A3D2", distribuicao)
                End If
                distribuicao.Fk_Ano = distribs.Fk_Ano
                distribuicao.CargaHoraria = distribs.CargaHoraria
                distribuicao.Fk_MatrizModuloVocacional = matriz.Pk_MatrizModuloVocacional
                distribuicao.Save(UtilService.BuildBySubSonic(user, ip, 250))

                ' Enrolment runs only after the distribution is saved, so the module already has
                ' hours for that year when students are attached.
                If noDoObjetoEraVaziaEPassouAConterHoras Then
                    MatriculaAlunosAoModulo(matriz.Fk_MatrizCurricular, matriz.Pk_MatrizModuloVocacional, distribs.Fk_Ano, UtilService.BuildBySubSonic(user, ip, 250))
                End If
                If noDoObjetoEraComHorasPassouAVazia Then
                    ApagaMatriculaAoModuloComoNaoFrequenta(matriz.Pk_MatrizModuloVocacional, distribs.Fk_Ano, UtilService.BuildBySubSonic(user, ip, 250))
                End If

                distribs.Pk_DistribuicaoModuloVocacional = distribuicao.Pk_DistribuicaoModuloVocacional
            Next
        End Sub

        ''' <summary>
        ''' Soft-deletes every enrolment-module line of this module whose enrolment is at the given
        ''' level (Fk_Nivel compared with the year key). The user argument here is the already built
        ''' audit string, and it is reused as DeletedBy and as the save stamp. Each line is saved on
        ''' its own.
        ''' </summary>
        Private Sub ApagaMatriculaAoModuloComoNaoFrequenta(idModVoc As Integer, idAno As Integer, user As String)
            Dim modulosAApagarAgora = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.LinhaMatriculaModuloVocacional.Schema).
                                        InnerJoin(InovarDal.DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, InovarDal.DALENSINOBASICO.LinhaMatriculaModuloVocacional.Fk_LinhaMatriculaColumn).
                                        InnerJoin(InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn, InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).
                                        Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Nivel).IsEqualTo(idAno).
                                        And(InovarDal.DALENSINOBASICO.LinhaMatriculaModuloVocacional.Columns.Fk_MatrizModuloVocacional).IsEqualTo(idModVoc).
                                        ExecuteAsCollection(Of InovarDal.DALENSINOBASICO.LinhaMatriculaModuloVocacionalCollection)
            For Each apagar In modulosAApagarAgora
                apagar.DeletedBy = user
                apagar.DeletedOn = Now
                apagar.Save(user)
            Next
        End Sub
        ''' <summary>
        ''' Finds the enrolment lines of the given year whose shift belongs to an offer of this
        ''' matrix. Each one gets a line for the module, carrying the enrolment's current situation.
        ''' Lines that already exist, including soft-deleted ones, are reused and cleared of their
        ''' deletion stamp; the rest are created. Every change goes out in one batch save. Example:
        ''' enrolments {10, 11} with an existing line only for 10 update 10's line and create one
        ''' for 11.
        ''' </summary>
        Private Sub MatriculaAlunosAoModulo(idMatriz As Integer, idModVoc As Integer, idAno As Integer, user As String)
            Dim dadosAlunosMatriculados = InovarDal.DALENSINOBASICO.DB.Select("Distinct " & InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).
                                                                 From(InovarDal.DALENSINOBASICO.OfertaCurricular.Schema).
                                                                 InnerJoin(InovarDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).
                                                                 InnerJoin(InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, InovarDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).
                                                                 InnerJoin(InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn, InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).
                                                                 Where(InovarDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(idMatriz).
                                                                 And(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Nivel).IsEqualTo(idAno).
                                                                 ExecuteDataSet().Tables(0)
            Dim matriculas = DataTables.Distinct(dadosAlunosMatriculados, InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula)
            ' With no enrolments there is nothing to attach. Returning here also avoids running
            ' the second query with an empty IN list.
            If Not matriculas.Any Then Return

            Dim dadosAlunosJaNoModulo = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.LinhaMatriculaModuloVocacional.Columns.Fk_LinhaMatricula, InovarDal.DALENSINOBASICO.LinhaMatriculaModuloVocacional.Columns.Pk_LinhaMatriculaModuloVocacional).
                From(InovarDal.DALENSINOBASICO.LinhaMatriculaModuloVocacional.Schema).
                Where(InovarDal.DALENSINOBASICO.LinhaMatriculaModuloVocacional.Columns.Fk_LinhaMatricula).In(matriculas).
                And(InovarDal.DALENSINOBASICO.LinhaMatriculaModuloVocacional.Columns.Fk_MatrizModuloVocacional).IsEqualTo(idModVoc).
                ExecuteDataSet().Tables(0)
            Dim alunosNoModuloAGravarAFrequencia = DataTables.Distinct(dadosAlunosJaNoModulo, InovarDal.DALENSINOBASICO.LinhaMatriculaModuloVocacional.Columns.Fk_LinhaMatricula)
            ' Maps each enrolment line key to the key of its existing module line, so the reused
            ' row can be reloaded by key below.
            Dim hashTotalPorModulo = DataTables.ToDictionary(Of Integer, Integer)(dadosAlunosJaNoModulo, InovarDal.DALENSINOBASICO.LinhaMatriculaModuloVocacional.Columns.Fk_LinhaMatricula, InovarDal.DALENSINOBASICO.LinhaMatriculaModuloVocacional.Columns.Pk_LinhaMatriculaModuloVocacional)

            Dim lmmv = New InovarDal.DALENSINOBASICO.LinhaMatriculaModuloVocacionalCollection

            For Each row As DataRow In dadosAlunosMatriculados.Rows
                Dim pkMatricula = DataRows.Try(row, InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, 0)
                Dim pkSituacaoMatricula = DataRows.Try(row, InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula, 0)

                If alunosNoModuloAGravarAFrequencia.Contains(pkMatricula) Then
                    ' The existing row is reloaded by key so that only its situation and deleted
                    ' stamp change. A row created fresh here would duplicate it.
                    Dim lmm = New InovarDal.DALENSINOBASICO.LinhaMatriculaModuloVocacional(hashTotalPorModulo(pkMatricula))
                    lmm.Fk_Situacao = pkSituacaoMatricula
                    ' Clearing DeletedOn and DeletedBy brings a line back that
                    ' ApagaMatriculaAoModuloComoNaoFrequenta had soft-deleted.
                    lmm.DeletedOnHasValue = False
                    lmm.DeletedBy = Nothing
                    lmmv.Add(lmm)
                Else
                    Dim lmm As New InovarDal.DALENSINOBASICO.LinhaMatriculaModuloVocacional()
                    lmm.Fk_LinhaMatricula = pkMatricula
                    lmm.Fk_Situacao = pkSituacaoMatricula
                    lmm.Fk_MatrizModuloVocacional = idModVoc
                    lmmv.Add(lmm)
                End If
            Next
            lmmv.BatchSave(user)
        End Sub
        ''' <summary>
        ''' Purges every module row that carries a DeletedOn stamp. The whole set is loaded and
        ''' logged first, then removed with one DELETE that uses the same filter, so the log holds
        ''' the rows as they were before removal.
        ''' </summary>
        Public Sub ApagarRegistosMarcados(user As String, ip As String)

            Dim log As New LogService(user, ip)
            Dim modulos = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Schema).
                Where(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.DeletedOn).IsNotNull.
                ExecuteAsCollection(Of InovarDal.DALENSINOBASICO.MatrizModuloVocacionalCollection)

            log.SetLog("DDB9E46D-D3EF-4FE0-A521-544B5C9BD473", modulos)
            InovarDal.DALENSINOBASICO.DB.Delete().From(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Schema).Where(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.DeletedOn).IsNotNull.Execute()
        End Sub

        ''' <summary>
        ''' Builds a DTO from a single module row and its distributions. Deleted state is not
        ''' checked, and Fk_MatrizCurricular is not set on the returned DTO.
        ''' </summary>
        Public Function ListarModulo(pkMatrizModuloVocacional As Integer) As DTOModulo
            Dim modulo As New InovarDal.DALENSINOBASICO.MatrizModuloVocacional(pkMatrizModuloVocacional)
            Dim dto As New DTOModulo

            dto.Pk_MatrizModuloVocacional = pkMatrizModuloVocacional
            dto.Numero = modulo.Numero
            dto.Descricao = modulo.Descricao
            dto.Cod = modulo.Cod
            dto.OrdemModulo = modulo.OrdemModulo
            dto.Distribuicao = ListarDistribuicoesModulo(pkMatrizModuloVocacional)
            dto.DoTipoUC = modulo.DoTipoUC
            dto.PontosUC = modulo.PontosUC
            Return dto
        End Function

        ''' <summary>
        ''' Loads all distributions of a module with no DeletedOn filter. Each entry loads its year
        ''' row to get the designation, so the method issues one extra query per distribution.
        ''' </summary>
        Public Function ListarDistribuicoesModulo(pkMatrizModuloVocacional As Integer) As List(Of DTODistribuicaoModulo)
            Dim distribuicao = New InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacionalCollection().Where(InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.Columns.Fk_MatrizModuloVocacional, pkMatrizModuloVocacional).Load()
            Return (From row In distribuicao Select
                New DTODistribuicaoModulo() With {
                                                         .CargaHoraria = row.CargaHoraria,
                                                         .Fk_Ano = row.Fk_Ano,
                                                         .Ano = New InovarDal.DALIDENT.NomeAnoEscolar(row.Fk_Ano).Designacao,
                                                         .Pk_DistribuicaoModuloVocacional = row.Pk_DistribuicaoModuloVocacional
                                                     }).ToList()
        End Function
        ''' <summary>
        ''' Adds up the per-module absence limits over every live module of the matrix for the given
        ''' class. Each module is rounded down on its own before the sum. Example: two modules at
        ''' 6.5 each give 6 + 6 = 12, not 13.
        ''' </summary>
        Public Function ListarMaximoFaltas(pkMatrizCurricular As Integer, pkTurma As Integer) As Integer

            Dim modulos = ListarModulosDaMatriz(pkMatrizCurricular)
            Return modulos.Sum(Function(x) ListarMaximoFaltasModulo(x.Pk_MatrizModuloVocacional, pkTurma))

        End Function
        ''' <summary>
        ''' The limit is 10% of the module's lesson periods for the class's year, rounded down.
        ''' Periods are the module's hours divided by the period length in hours. Example: 50 hours
        ''' with 45-minute periods gives 50 / 0.75 = 66.67 periods, times 0.1 is 6.67, floored to 6.
        ''' A matrix whose subcategory equals the literal "Prática simulada" always gets 0.
        ''' </summary>
        Public Function ListarMaximoFaltasModulo(pkMatrizModuloVocacional As Integer, pkTurma As Integer) As Integer
            Dim modulo As New InovarDal.DALENSINOBASICO.MatrizModuloVocacional(pkMatrizModuloVocacional)
            Dim matriz As New InovarDal.DALENSINOBASICO.MatrizCurricular(modulo.Fk_MatrizCurricular)
            If matriz.SubCategoria = "Prática simulada" Then Return 0
            Dim dadosExtraService As New DadosExtraTurmaService()
            Dim configuracoesSumarioTurma = dadosExtraService.[Get](Of InovarDal.DataStructRegular.ConfigTurmaSumario)(pkTurma)
            Dim minutosAula = configuracoesSumarioTurma.MinutosTempoLectivo

            ' A class with no period length configured (0 minutes) falls back to the class's
            ' default, which also keeps the division below from dividing by zero whenever that
            ' default is non-zero.
            If minutosAula = 0 Then
                Dim utilsService As New UtilService()
                minutosAula = utilsService.GetDefaultMinutesToTeachingTimeByClass(pkTurma)
            End If

            ' Integer minutes are divided by 60 in floating point, so 45 gives 0.75 and not 0.
            Dim totalDeTemposAulas = ListarCargaHorariaDoModuloETurma(pkMatrizModuloVocacional, pkTurma) / (minutosAula / 60)
            Dim maximoDeFaltas = totalDeTemposAulas * 0.1
            Return CInt(Math.Floor(maximoDeFaltas))
        End Function

        ''' <summary>
        ''' Reads the hours that this module has in the distribution matching the class's year, with
        ''' 0 as the fallback value when there is no such row. DeletedOn is not checked.
        ''' </summary>
        Public Function ListarCargaHorariaDoModuloETurma(pkMatrizModuloVocacional As Integer, pkTurma As Integer) As Double
            Dim turma As New InovarDal.DALENSINOBASICO.Turma(pkTurma)
            Using tableModulo = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.Columns.CargaHoraria).
                From(InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.Schema).
                Where(InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.Columns.Fk_Ano).IsEqualTo(turma.Fk_Ano).
                And(InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.Columns.Fk_MatrizModuloVocacional).IsEqualTo(pkMatrizModuloVocacional).
                ExecuteDataSet().Tables(0)

                Return DataTables.FirstCell(Of Double)(tableModulo, 0)
            End Using
        End Function

        ''' <summary>
        ''' Hours of one matrix in one school year, identified by the year key. Used as the three
        ''' slots returned by ListarCargaHorariaModuloPorAno.
        ''' </summary>
        Public Class CargaHorariaAno
            Public Property PK_Ano As Integer
            Public Property CargaHoraria As Double
        End Class

        ''' <summary>
        ''' Hours and lesson periods for one year. The ExecuteTypedList call fills Horas and AnoId
        ''' through the column aliases "Horas" and "AnoId", so those aliases must keep matching the
        ''' property names.
        ''' </summary>
        Public Class CargaHorasTempos
            Public Property Horas As Double
            Public Property Tempos As Double
            Public Property AnoId As Integer
        End Class

        ''' <summary>
        ''' One DistribuicaoCurricular row reduced to year, hours and its own key. The key lets
        ''' SetCargaDaDistribuicaoSemModulos write the hours back.
        ''' </summary>
        Public Class CargaHorariaAnoDistribuicao
            Public Property AnoId As Integer
            Public Property Horas As Double
            Public Property DistribuicaoCurricularId As Integer
        End Class

        ''' <summary>
        ''' Picks, from the three year slots, the one whose key equals pkAno. It returns a zero-hour
        ''' entry when none does. Unfilled slots carry key 0, so pkAno 0 matches the first unfilled
        ''' or year-1 slot.
        ''' </summary>
        Public Function ListarCargaHorariaModuloPorAno(pkMatrizCurricular As Integer, pkAno As Integer) As CargaHorariaAno
            Dim cargaAnos = ListarCargaHorariaModuloPorAno(pkMatrizCurricular)
            If cargaAnos.Item1.PK_Ano = pkAno Then Return cargaAnos.Item1
            If cargaAnos.Item2.PK_Ano = pkAno Then Return cargaAnos.Item2
            If cargaAnos.Item3.PK_Ano = pkAno Then Return cargaAnos.Item3
            Return New CargaHorariaAno() With {.PK_Ano = pkAno}
        End Function
        ''' <summary>
        ''' Computes the matrix's hours per school year for the course's teaching level and places
        ''' each year in slot 1, 2 or 3 by the number taken from its designation. Years whose number
        ''' is not 1, 2 or 3 are dropped. A later year with the same number overwrites an earlier
        ''' one. Slots with no matching year keep key 0 and hours 0.
        ''' </summary>
        Public Function ListarCargaHorariaModuloPorAno(pkMatrizCurricular As Integer) As Tuple(Of CargaHorariaAno, CargaHorariaAno, CargaHorariaAno)
            Dim porAno1 As New CargaHorariaAno()
            Dim porAno2 As New CargaHorariaAno()
            Dim porAno3 As New CargaHorariaAno()
            Dim matriz As New InovarDal.DALENSINOBASICO.MatrizCurricular(pkMatrizCurricular)
            Dim curso As New InovarDal.DALENSINOBASICO.Curso(matriz.Fk_Curso)

            Dim anos = New InovarDal.DALIDENT.NomeAnoEscolarCollection().Where(InovarDal.DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino, curso.Fk_NivelEnsino).Load()

            'VA-2991 / VA-2889 Ecas de cre não tem distribuição curricular nem módulos mas têm carga horária no ano. O valor vai estar em distribucaoCurricular
            Dim distribuicoesSemModulos = GetCargaDaDistribuicaoSemModulos(pkMatrizCurricular)

            For Each ano In anos
                Dim cargaHoraria As Double = 0
                ' Categories that pass this check take their hours from the matrix-level
                ' distributions, summed per year. All others sum the hours of live module
                ' distributions for that year in one query per year.
                If Enums.GetIfEF_CRE(matriz.Categoria) Then
                    cargaHoraria = distribuicoesSemModulos.Where(Function(x) x.AnoId = ano.Pk_NomeAnoEscolar).Select(Function(x) x.Horas).Sum
                Else
                    cargaHoraria = InovarDal.DALENSINOBASICO.DB.Select(SubsonicExtensions.Sum(InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.CargaHorariaColumn, "Carga")).
                                 From(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Schema).
                                 InnerJoin(InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.Fk_MatrizModuloVocacionalColumn, InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Pk_MatrizModuloVocacionalColumn).
                                 Where(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Fk_MatrizCurricular).IsEqualTo(pkMatrizCurricular).
                                 And(InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.Columns.Fk_Ano).IsEqualTo(ano.Pk_NomeAnoEscolar).
                                 And(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.DeletedOnColumn).IsNull().
                                 And(InovarDal.DALENSINOBASICO.DistribuicaoModuloVocacional.DeletedOnColumn).IsNull().
                                 ExecuteScalar(Of Double)
                End If


                ' The slot is chosen from the number in the year's designation, not from its key.
                ' A designation whose number is 1 goes to slot 1, for example.
                Dim extractedNumber = ano.Designacao.ExtractDigits()
                Select Case extractedNumber
                    Case 1
                        porAno1.CargaHoraria = cargaHoraria
                        porAno1.PK_Ano = ano.Pk_NomeAnoEscolar
                    Case 2
                        porAno2.CargaHoraria = cargaHoraria
                        porAno2.PK_Ano = ano.Pk_NomeAnoEscolar
                    Case 3
                        porAno3.CargaHoraria = cargaHoraria
                        porAno3.PK_Ano = ano.Pk_NomeAnoEscolar
                End Select
            Next

            Return Tuple.Create(porAno1, porAno2, porAno3)
        End Function


        ''' <summary>
        ''' Collects the modules of every matrix of the course, active or not. Each matrix runs its
        ''' own module query.
        ''' </summary>
        Public Function ListarModulosDoCurso(pkCurso As Integer) As List(Of DTOModulo)
            Dim toReturn As New List(Of DTOModulo)

            For Each matriz In (New InovarDal.DALENSINOBASICO.MatrizCurricularCollection().Where(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso, pkCurso).Load())
                toReturn.AddRange(ListarModulosDaMatriz(matriz.Pk_MatrizCurricular))
            Next

            Return toReturn
        End Function

        ''' <summary>
        ''' Copies every module of the source course into the active matrix of the target course
        ''' that has the same discipline and option group. Modules with no such matrix are skipped.
        ''' Zeroing the module and distribution keys makes GravarModuloNaMatriz insert new rows
        ''' instead of updating the source ones. Its enrolment rules then apply to the target
        ''' matrix.
        ''' </summary>
        Public Sub GravaModulosDumCursoParaOutro(pkCursoFonte As Integer, pkCursoDestino As Integer, user As String, ip As String)
            For Each modulo In ListarModulosDoCurso(pkCursoFonte)
                Dim matriz As New InovarDal.DALENSINOBASICO.MatrizCurricular(modulo.Fk_MatrizCurricular)
                Dim pkMatrizDoCursoDestino = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular).From(InovarDal.DALENSINOBASICO.MatrizCurricular.Schema).Where(
                                                InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCursoDestino).
                                                And(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(matriz.Fk_Disciplina).
                                                And(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(matriz.Fk_GrupoOpcaoDisciplinar).
                                                And(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0).ExecuteScalar(Of Integer)
                ' ExecuteScalar gives 0 when no target matrix matches, and that 0 is the skip
                ' signal.
                If pkMatrizDoCursoDestino = 0 Then Continue For

                modulo.Pk_MatrizModuloVocacional = 0
                modulo.Distribuicao.ForEach(Sub(x) x.Pk_DistribuicaoModuloVocacional = 0)
                modulo.Fk_MatrizCurricular = pkMatrizDoCursoDestino
                GravarModuloNaMatriz(modulo, user, ip)
            Next
        End Sub


        ''' <summary>
        ''' Hours and lesson periods of a discipline for one class. Only the class's year with
        ''' non-zero hours is counted, through the two-argument module listing, and the period
        ''' length is the class's own.
        ''' </summary>
        Public Function ListarCargaDaDisciplinaNaTurma(pkDisciplina As Integer, pkTurma As Integer, calcularTemposPelosModulos As Boolean) As CargaHorasTempos
            Dim modulosDisciplinaETurma = ListarModulosDaMatriz(pkDisciplina, pkTurma)
            Dim servicoTurma As New TurmaService
            Dim minutosCadaTempo = servicoTurma.DaMinutosCadaTempoLectivo(pkTurma)

            Return ListarCargaDaDisciplinaCommon(modulosDisciplinaETurma, minutosCadaTempo, calcularTemposPelosModulos)

        End Function

        ''' <summary>
        ''' Same totals over every year of the matrix, with the period length given by the caller.
        ''' </summary>
        Public Function ListarCargaDaDisciplinaNoCurso(pkMatrizCurricular As Integer, minTempo As Double, calcularTemposPelosModulos As Boolean) As CargaHorasTempos
            Dim modulos = ListarModulosDaMatriz(pkMatrizCurricular)

            Return ListarCargaDaDisciplinaCommon(modulos, minTempo, calcularTemposPelosModulos)

        End Function

        ''' <summary>
        ''' With calcularTemposPelosModulos set, periods are computed per distribution and summed,
        ''' so any rounding CalculaTempo applies happens once per distribution. Otherwise the hours
        ''' are summed first and converted once. Hours are the same either way. An empty or missing
        ''' list returns zeros.
        ''' </summary>
        Private Function ListarCargaDaDisciplinaCommon(modulos As List(Of DTOModulo), minTempo As Double, calcularTemposPelosModulos As Boolean) As CargaHorasTempos
            If Not modulos.HasItems() Then Return (New CargaHorasTempos())

            Dim servicoUtil As New UtilService()
            Dim Horas, Tempos As Double
            If calcularTemposPelosModulos Then
                Dim cargaPorModuloOriginal = modulos.SelectMany(Function(m) m.Distribuicao, Function(m, d) New With {d.CargaHoraria, .cargaTempos = servicoUtil.CalculaTempo(d.CargaHoraria, minTempo)})
                Horas = cargaPorModuloOriginal.Sum(Function(x) x.CargaHoraria)
                Tempos = cargaPorModuloOriginal.Sum(Function(x) x.cargaTempos)
            Else
                Dim totalDeHoras = modulos.SelectMany(Function(x) x.Distribuicao.Select(Function(z) z.CargaHoraria)).Sum()
                Horas = totalDeHoras
                Tempos = servicoUtil.CalculaTempo(totalDeHoras, minTempo)
            End If

            Return New CargaHorasTempos() With {
                .Horas = Horas,
                .Tempos = Tempos
            }
        End Function

        ''' <summary>
        ''' Keeps the course's matrices whose subcategory is "Prática simulada" or whose category is
        ''' one of the two formative-internship literals, compared exactly. The dictionary is keyed
        ''' by discipline, so two matrices of the same discipline give one entry, filled by the last
        ''' one.
        ''' </summary>
        Public Function ListarDisciplinasPraticasSimuladasCurso(cursoId As Integer) As Dictionary(Of Integer, String)
            Dim matrizes = (New InovarDal.DALENSINOBASICO.MatrizCurricularCollection().Where(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso, cursoId).Load()).GetList()
            'VA-2876
            matrizes.RemoveAll(Function(x) x.SubCategoria <> "Prática simulada" AndAlso
                                           x.Categoria <> "Estágio Formativo (UFCD)" AndAlso
                                           x.Categoria <> "Estágio Formativo (CRE)"
                              )
            Dim returnValue As New Dictionary(Of Integer, String)
            matrizes.ForEach(Sub(x)
                                 ' Each kept matrix loads its discipline row to get the full name:
                                 ' one query per matrix.
                                 Dim disciplina As New InovarDal.DALENSINOBASICO.Disciplina(x.Fk_Disciplina)
                                 returnValue(x.Fk_Disciplina) = disciplina.NomeExtenso
                             End Sub)

            Return returnValue
        End Function

        ''' <summary>
        ''' Returns one entry per DistribuicaoCurricular row of matrices offered to the class whose
        ''' category is exactly "Estágio Formativo (CRE)". Hours and year come from the query;
        ''' periods are filled in afterwards from the class's own conversion.
        ''' </summary>
        Public Function ListarCargaDaComponenteEstagioFormativoCRE(turmaId As Integer) As List(Of CargaHorasTempos)
            Dim utilsService As New UtilService
            Dim horasTemposComANoDeCadaEstagio = InovarDal.DALENSINOBASICO.DB.Select($"{InovarDal.DALENSINOBASICO.DistribuicaoCurricular.CargaHorariaColumn.QualifiedName} Horas",
                                                                                                       $"{InovarDal.DALENSINOBASICO.DistribuicaoCurricular.Fk_AnoColumn.QualifiedName} AnoId").
                                            From(InovarDal.DALENSINOBASICO.OfertaCurricular.Schema).
                                            InnerJoin(InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                                            InnerJoin(InovarDal.DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                                            Where(InovarDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(turmaId).
                                            And(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Categoria).IsEqualTo("Estágio Formativo (CRE)").
                                            ExecuteTypedList(Of CargaHorasTempos)()

            horasTemposComANoDeCadaEstagio.ForEach(Sub(x) x.Tempos = utilsService.CalculaTempoDaTurma(x.Horas, turmaId))

            Return horasTemposComANoDeCadaEstagio
        End Function

        ''' <summary>
        ''' Reads the matrix-level distributions of a matrix ordered by year key, keeping each row's
        ''' key so the hours can be written back.
        ''' </summary>
        Public Function GetCargaDaDistribuicaoSemModulos(matrizCurricularId As Integer) As List(Of CargaHorariaAnoDistribuicao)
            Dim distribuicoes = New InovarDal.DALENSINOBASICO.DistribuicaoCurricularCollection().Where(InovarDal.DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular, matrizCurricularId).OrderByAsc(InovarDal.DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano).Load()
            Return distribuicoes.Select(Function(x) New CargaHorariaAnoDistribuicao() With {.AnoId = x.Fk_Ano, .DistribuicaoCurricularId = x.Pk_DistribuicaoCurricular, .Horas = x.CargaHoraria}).ToList()
        End Function

        ''' <summary>
        ''' Updates only the hours of distributions that already exist. A key that loads nothing is
        ''' skipped, so this method never creates rows.
        ''' </summary>
        Public Sub SetCargaDaDistribuicaoSemModulos(cargas As IEnumerable(Of CargaHorariaAnoDistribuicao), user As String, ip As String)
            For Each carga In cargas
                Dim distribuicao As New InovarDal.DALENSINOBASICO.DistribuicaoCurricular(carga.DistribuicaoCurricularId)
                If distribuicao.IsNew Then Continue For
                distribuicao.CargaHoraria = carga.Horas
                distribuicao.Save(UtilService.BuildBySubSonic(user, ip, 50))
            Next
        End Sub

        ''' <summary>
        ''' True when at least one module row is linked to any matrix of the course. DeletedOn is
        ''' not checked, so a module marked deleted but not yet purged still counts. The fallback 0
        ''' makes an empty result false.
        ''' </summary>
        Public Function GetIfCursoOfereceModulos(cursoId As Integer) As Boolean
            Using tableModulo = InovarDal.DALENSINOBASICO.DB.Select("TOP 1 " & InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Pk_MatrizModuloVocacionalColumn.QualifiedName).
                From(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Schema).
                InnerJoin(InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Fk_MatrizCurricularColumn).
                Where(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(cursoId).
                ExecuteDataSet().Tables(0)

                Return DataTables.FirstCell(Of Integer)(tableModulo, 0) > 0
            End Using
        End Function

        ''' <summary>
        ''' Resolves the class's course and asks the course-level question.
        ''' </summary>
        Public Function GetIfTurmaOfereceModulos(turmaId As Integer) As Boolean
            Dim curriculoService As New CurriculosService
            Dim cursoDaTurma = curriculoService.DaCursoDaTurma(turmaId)
            Return GetIfCursoOfereceModulos(cursoDaTurma.PK_Curso)
        End Function

        ''' <summary>
        ''' Grades are checked first through the evaluations API. Absences are checked only when no
        ''' grades are found, by loading a single absence row that refers to the module; a row that
        ''' loads means one exists.
        ''' </summary>
        Public Function VerificaSeExistemFaltasOuNotas(idMatrizModulo As Integer) As Boolean
            Dim avaliacoesService = New MilaLia.Avaliacoes.V3.API("", CType(2, MilaLia.Core.Shared.AppItem))
            'Se tiver notas:
            If avaliacoesService.ListarSeExistemNotasAoModulo(idMatrizModulo.ToString()) Then Return True

            'Se tiver faltas
            Dim faltaNoModuloExistenNaBd = New InovarDal.DALENSINOBASICO.MatriculaFaltum(InovarDal.DALENSINOBASICO.MatriculaFaltum.Columns.Fk_MatrizModuloVocacional, idMatrizModulo)
            If Not faltaNoModuloExistenNaBd.IsNew Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Same question limited to one level. Grades are asked with the level, and absences are
        ''' counted through enrolment lines whose enrolment has Fk_Nivel equal to idAno.
        ''' </summary>
        Public Function VerificaSeExistemFaltasOuNotas(idMatrizModulo As Integer, idAno As Integer) As Boolean
            Dim avaliacoesService = New MilaLia.Avaliacoes.V3.API("", CType(2, MilaLia.Core.Shared.AppItem))
            'Se tiver notas:
            If avaliacoesService.ListarSeExistemNotasAoModulo(idMatrizModulo.ToString(), idAno.ToString()) Then Return True

            'Se tiver faltas
            Dim existeMesmoAssim = InovarDal.DALENSINOBASICO.DB.Select(SubsonicExtensions.Count(InovarDal.DALENSINOBASICO.MatriculaFaltum.Pk_MatriculaFaltaColumn, "Tot")).
                From(InovarDal.DALENSINOBASICO.MatriculaFaltum.Schema).
                InnerJoin(InovarDal.DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, InovarDal.DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).
                InnerJoin(InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn, InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).
                Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Nivel).IsEqualTo(idAno).
                And(InovarDal.DALENSINOBASICO.MatriculaFaltum.Columns.Fk_MatrizModuloVocacional).IsEqualTo(idMatrizModulo).ExecuteScalar(Of Integer)
            Return existeMesmoAssim > 0
        End Function


        ''' <summary>
        ''' For each given class, finds the module in the discipline matrix offered to that class
        ''' that has the same Cod and Numero as module idMatrizModuloVocacional. The result maps
        ''' class key to that module's key. Example: module 100 has a given code and number, and
        ''' class 5's matrix holds module 300 with the same pair, giving {5: 300}. Classes with no
        ''' match are absent from the map.
        ''' </summary>
        Public Shared Function GetHashPkMatrizModuloVocacionalTurmas(idsTurmas As IEnumerable(Of Integer), idDisciplina As Integer, idMatrizModuloVocacional As Integer, Optional idGrupoOpcaoDisciplinar As Integer = 0) As Dictionary(Of Integer, Integer)
            Dim hashLigacao As New Dictionary(Of Integer, Integer)

            ' Non-positive class keys are ignored. A zero discipline or module key, or no positive
            ' class at all, returns an empty map without touching the database.
            If Not idsTurmas.HasItems(Function(x) x > 0) OrElse idDisciplina = 0 OrElse idMatrizModuloVocacional = 0 Then Return hashLigacao

            Dim turmas = idsTurmas.Where(Function(pk) pk > 0).Select(Function(pk) pk).Distinct.ToList


            ' The SQL is built by hand. A derived table selects the given module's Cod and Numero,
            ' then every module whose pair is equal is joined. Values are passed as parameters,
            ' except the class list, which BuildIN renders into the text.
            Dim comandoSql As String = "SELECT " & String.Join(", ", "oc." & InovarDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma, "mmv." & InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Pk_MatrizModuloVocacional,
                                                         "mmv." & InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Cod, "mmv." & InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Numero)
            comandoSql &= " FROM " & String.Join(" INNER JOIN ", InovarDal.DALENSINOBASICO.Tables.MatrizCurricular & " mc",
                           InovarDal.DALENSINOBASICO.Tables.OfertaCurricular & " oc ON oc." & InovarDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular & " = mc." & InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular,
                           InovarDal.DALENSINOBASICO.Tables.MatrizModuloVocacional & " mmv ON mmv." & InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Fk_MatrizCurricular & " = mc." & InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular,
                           "(SELECT " & String.Join(", ", InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Pk_MatrizModuloVocacional, InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Cod, InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Numero) & " FROM " & InovarDal.DALENSINOBASICO.Tables.MatrizModuloVocacional & " WHERE " & InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Pk_MatrizModuloVocacional & " = @idMatrizModuloVocacional) modulo " &
                           "ON modulo." & InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Cod & " = mmv." & InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Cod & " AND modulo." & InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Numero & " = mmv." & InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Numero)
            comandoSql &= " WHERE oc." & InovarDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma & " IN " & GLOBAL_.UtilService.BuildIN(turmas, "") & " AND mc." & InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @idDisciplina "
            ' The option-group filter is added only for a positive group. The parameter is always
            ' passed, and it is simply unused when the clause is absent.
            If (idGrupoOpcaoDisciplinar > 0) Then
                comandoSql &= " AND mc." & InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = @idGrupoOpcaoDisciplinar "
            End If
            Dim linhasHashLigacoes = SQL.Q(CType(2, MilaLia.Core.Shared.BdItem), comandoSql, SQL.Parameter("idMatrizModuloVocacional", idMatrizModuloVocacional), SQL.Parameter("idDisciplina", idDisciplina), SQL.Parameter("idGrupoOpcaoDisciplinar", idGrupoOpcaoDisciplinar))
            If linhasHashLigacoes.Rows.Count = 0 Then Return hashLigacao
            Dim linhaHash = From row As DataRow In linhasHashLigacoes.Rows
                            Select New With {.pkTurma = DataRows.Try(row, InovarDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma, 0), .pkMatrizModuloVocacional = DataRows.Try(row, InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Pk_MatrizModuloVocacional, 0)}
            ' When one class matches several modules, the map keeps the last row read for it.
            hashLigacao = Lists.ToDictionaryKeepLast(linhaHash, Function(k) k.pkTurma, Function(v) v.pkMatrizModuloVocacional)
            Return hashLigacao

        End Function

    End Class

End Namespace
