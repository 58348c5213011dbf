' Finds and repairs data inconsistencies in the basic-education database for one school year:
' duplicated grade rows, classes attached to old curriculum matrices, wrong enrolment dates,
' repeated absences, evaluations, timetable entries and summaries, missing guardians and missing
' signatures. Most regions pair a public check that returns True when the problem exists with a
' public routine that repairs it. Both call the same listing method, which runs again at repair
' time, so the repair acts on what the database holds at that moment. The year comes from the
' constructor and is stored in _anoLectivo, which most queries use as a filter, while a few
' statements use hard-coded years. Many repairs run inside a lock on the shared _semaforo object,
' and deletions are usually logged through LogService before rows are removed.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.StringExt
Imports BD = MilaLia.Core.Shared.BdItem
Imports TalroZo.GLOBAL_

Namespace EnsinoBasico

''' <summary>
''' Keeps no data between calls apart from the year, user and ip, plus the two signature-filling
''' fields further down. Every check queries the database again.
''' </summary>
Public Class ValidacaoService

    ''' <summary>
    ''' Written as ModifiedBy, CreatedBy or the Save user by the repair routines, so rows touched
    ''' here carry this marker. It is also the user given to some LogService instances.
    ''' </summary>
    Const _modifiedby As String = "Validacao TELVOLIA"
    ''' <summary>
    ''' Year filter for most queries. The parameterless constructor sets it from the active year;
    ''' the other constructor takes it from the caller.
    ''' </summary>
    Private _anoLectivo As Integer
    ''' <summary>
    ''' _user and _ip are set only by the three-argument constructor and are read only by
    ''' EliminarAvaliacoesGlobaisRepetidas for its log. After the parameterless constructor they
    ''' stay Nothing.
    ''' </summary>
    Private _user As String
    Private _ip As String

    ''' <summary>
    ''' Asks AnoLectivoServiceNovoLayout.DaAnoLectivoActivo for the active year, so a caller does
    ''' not have to know it.
    ''' </summary>
    Public Sub New()
        Dim anoLectivoNovoLayoutService As New AnoLectivoServiceNovoLayout
        _anoLectivo = anoLectivoNovoLayoutService.DaAnoLectivoActivo(1)
    End Sub

    ''' <summary>
    ''' Lets a caller fix the year and supply the user and ip used by some of the logging.
    ''' </summary>
    Public Sub New(anoLectivo As Integer, user As String, ip As String)
        _anoLectivo = anoLectivo
        _user = user
        _ip = ip
    End Sub

#Region "LinhaMatriculaNota"

    ''' <summary>
    ''' Shared by all instances, so two services in the same process cannot run locked repairs at
    ''' the same time, even for different years. Several repair methods take this lock. Others, such
    ''' as EliminarFaltasDuplicadas, ApagaTurmasSemDisciplinas and PreencheAssinaturasDosSumarios,
    ''' run without it.
    ''' </summary>
    Private Shared _semaforo As New System.Object()

    ''' <summary>
    ''' Runs the full duplicate query each time. The key list is not cached.
    ''' </summary>
    Public Function HasLinhaMatriculaNotasDuplicated() As Boolean
        Return (GetListOfPKLinhaMatriculaDuplicatedOnLinhaMatriculaNotas.Count > 0)
    End Function

    Public Function GetListOfPKLinhaMatriculaDuplicatedOnLinhaMatriculaNotas() As List(Of Integer)
        Using dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _
                       " SELECT " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " Fk_LinhaMatricula" & _
                       " FROM " & Tables.LinhaMatriculaNota & _
                       " JOIN " & Tables.LinhaMatricula & " ON " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " = " & LinhaMatricula.Columns.Pk_LinhaMatricula & _
                       " JOIN " & Tables.Matricula & " ON " & LinhaMatricula.Columns.Fk_Matricula & " = " & Matricula.Columns.Pk_Matricula & _
                       " JOIN " & Tables.Turma & " ON " & Matricula.Columns.Fk_Turma & " = " & Turma.Columns.Pk_Turma & _
                       " WHERE " & Turma.Columns.AnoLectivo & " = @anoLectivo " & _
                       " GROUP BY " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & _
                       " HAVING COUNT(" & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & ") > 1", _
                       SQL.Parameter("anoLectivo", _anoLectivo))

            Return dt.Distinct("Fk_LinhaMatricula")

        End Using

    End Function

    ''' <summary>
    ''' Same grouping as the public version, with an extra filter keeping classes whose Fk_Ano is
    ''' 14, 15 or 16. TryToFixDuplicatedLinhaMatriculaNotas uses it when soSecundario is True.
    ''' </summary>
    Private Function GetListOfPKLinhaMatriculaDuplicatedOnSecundarioLinhaMatriculaNotas() As List(Of Integer)
        Using dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _
                        " SELECT " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " Fk_LinhaMatricula" & _
                        " FROM " & Tables.LinhaMatriculaNota & _
                        " JOIN " & Tables.LinhaMatricula & " ON " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " = " & LinhaMatricula.Columns.Pk_LinhaMatricula & _
                        " JOIN " & Tables.Matricula & " ON " & LinhaMatricula.Columns.Fk_Matricula & " = " & Matricula.Columns.Pk_Matricula & _
                        " JOIN " & Tables.Turma & " ON " & Matricula.Columns.Fk_Turma & " = " & Turma.Columns.Pk_Turma & _
                        " WHERE " & Turma.Columns.AnoLectivo & " = @anoLectivo " & _
                        " AND " & Turma.Columns.Fk_Ano & " IN (14, 15, 16) " & _
                        " GROUP BY " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & _
                        " HAVING COUNT(" & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & ") > 1", _
                      SQL.Parameter("anoLectivo", _anoLectivo))

            Return dt.Distinct("Fk_LinhaMatricula")

        End Using

    End Function

    ''' <summary>
    ''' Merges each set of duplicated grade rows into one. For every LinhaMatricula key the rows are
    ''' read newest first by CreatedOn, and the first row stays. Each older row fills only the
    ''' columns that are empty in the kept row. The kept row is then written back with an UPDATE,
    ''' and the older rows are logged and deleted. Example: rows A (newest, column X empty), B (X =
    ''' 15) and C (X = 12) give A an X of 15. C's 12 is ignored because X is no longer empty, and B
    ''' and C are deleted.
    ''' </summary>
    Public Sub TryToFixDuplicatedLinhaMatriculaNotas(soSecundario As Boolean)

        SyncLock _semaforo

            Dim util As New UtilService()

            ' Audit columns are never merged or written. They are matched by comparing these
            ' lowercase names with each column name lowercased.
            Dim columnsUnwanted As String() = New String() {"createdby", "createdon", "modifiedby", "modifiedon"}
            Dim columnPK As String = LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota
            Dim log As New LogService("", "")

            ' Keys are collected once, before any change. Rows that appear while the loop runs are
            ' not seen.
            Dim lmPKs As New List(Of Integer)
            If soSecundario Then
                lmPKs = GetListOfPKLinhaMatriculaDuplicatedOnSecundarioLinhaMatriculaNotas()
            Else
                lmPKs = GetListOfPKLinhaMatriculaDuplicatedOnLinhaMatriculaNotas()
            End If

            ' Asks GetSplittedList for chunks of 2000 keys. Each chunk gets a single ordered read,
            ' and its keys go into that read's IN list.
            For Each splittedList In util.GetSplittedList(lmPKs, 2000)

                ' OrderDesc on CreatedOn is what dr(0) below relies on to be the newest row for
                ' each key.
                Using dt = DALENSINOBASICO.DB.Select().From(LinhaMatriculaNota.Schema).Where(LinhaMatriculaNota.Fk_LinhaMatriculaColumn).In(splittedList).OrderDesc(LinhaMatriculaNota.Columns.CreatedOn).ExecuteDataSet().Tables(0)

                    For Each lmPK In splittedList

                        ' Filters the chunk's table in memory, so there is no extra query per key.
                        Dim dr = dt.Select(LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " = " & lmPK)
                        If dr.Count = 0 Then Continue For

                        ' The first row, the newest by CreatedOn, is the one kept. All later rows
                        ' are merge sources and deletion candidates.
                        Dim rToStay = dr(0)
                        Dim listToBeDeleted As New List(Of Integer)
                        ' Starts at 1, so the kept row is never queued for deletion. With a single
                        ' row the loop does nothing.
                        For i As Integer = 1 To dr.Count - 1
                            Dim rrr = dr(i)
                            For Each column As DataColumn In dt.Columns
                                If columnsUnwanted.Contains(column.ColumnName.ToLower) Then
                                    Continue For
                                End If
                                Dim value As Object = rrr(column)
                                ' The primary key is never merged. It is collected so the row can
                                ' be deleted after the update, and the comparison ignores case on
                                ' both sides.
                                If column.ColumnName.ToLower() = columnPK.ToLower() Then
                                    listToBeDeleted.Add(value)
                                Else
                                    ' util.Empty decides what counts as missing. A source value it
                                    ' treats as empty never overwrites anything.
                                    If util.Empty(value) Then
                                        Continue For
                                    End If
                                    ' Only fills gaps: a non-empty value already in the kept row
                                    ' wins over any older row's value.
                                    If util.Empty(rToStay(column)) Then
                                        'the value in the final row to stay
                                        rToStay(column) = value
                                        Continue For
                                    End If
                                End If
                            Next
                        Next
                        ' Only marks the in-memory row as unchanged. The database changes through
                        ' the UPDATE built below, not through this call.
                        rToStay.AcceptChanges()

                        ' update
                        Dim updateSets As New List(Of String) From {
                            LinhaMatriculaNota.Columns.ModifiedBy & " = '" & _modifiedby & "'",
                            LinhaMatriculaNota.Columns.ModifiedOn & " = GETDATE()"
                        }

                        ' Builds one SET item per remaining column from the merged row, so the
                        ' kept database row receives the values filled in during the merge.
                        For Each column As DataColumn In dt.Columns
                            If columnsUnwanted.Contains(column.ColumnName.ToLower) Then
                                Continue For
                            End If
                            If column.ColumnName.ToLower() = columnPK.ToLower() Then
                                Continue For
                            End If
                            Dim set_ As String = column.ColumnName & " = "
                            Dim val = rToStay(column)

                            ' Only Integer, String and Boolean values are written. A column
                            ' holding any other type, or DBNull, gets no SET item and keeps what
                            ' the database already holds. Strings have their single quotes doubled
                            ' so the literal stays closed, and booleans become 1 or 0.
                            If TypeOf val Is Integer Then
                                updateSets.Add(set_ & CInt(val))
                            ElseIf TypeOf val Is String Then
                                updateSets.Add(set_ & "'" & Replace(val, "'", "''") & "'")
                            ElseIf TypeOf val Is Boolean Then
                                updateSets.Add(set_ & If(CBool(val), "1", "0"))
                            End If

                        Next

                        ' The WHERE picks the kept row by its primary key, read with a default of
                        ' 0, and the key goes in as a parameter. The merged values are part of the
                        ' statement text.
                        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _
                            " UPDATE " & Tables.LinhaMatriculaNota & _
                            " SET " & String.Join(", ", updateSets) & _
                            " WHERE " & LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota & " = @rToStay ", _
                            SQL.Parameter("rToStay", rToStay.Try(columnPK, 0)))

                        ' The rows to be deleted are loaded and logged before the delete runs, so
                        ' their content is recorded while it still exists.
                        log.SetLog("4EFEF8F4-0D20-4A2F-9CE9-58BE4430CAD8", New LinhaMatriculaNotaCollection().Where(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, SubSonic.Comparison.In, listToBeDeleted).Load())

                        ' delete
                        DALENSINOBASICO.DB.Delete().From(LinhaMatriculaNota.Schema).Where(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota).In(listToBeDeleted).Execute()

                    Next

                End Using

            Next

        End SyncLock

    End Sub

#End Region

#Region "Turmas do 2o e 3o ciclo em cursos antigos"

    ''' <summary>
    ''' Checks the service's own year. TurmasEmCursosErrados holds the count test.
    ''' </summary>
    Public Function TurmasAnoLectivoCorrenteEmCursosErradosSegTerCiclos() As Boolean
        Return TurmasEmCursosErrados(_anoLectivo)
    End Function

    Private Function TurmasEmCursosErrados(anoLectivo As Integer) As Boolean
        ' Only the row count is needed, so the table is disposed right after.
        Using dt As DataTable = Get_TurmasDo2o3oCicloEmCursosAntigos(anoLectivo)
            Return (dt.Rows.Count > 0)
        End Using
    End Function

    ''' <summary>
    ''' Lists distinct curriculum-matrix rows (level, matrix key, subject, option group) reached
    ''' through the offers of classes in the given year. The course must be non-official, its
    ''' internal code must not be 276 or 277, the class Fk_Ano must lie between 9 and 13 inclusive,
    ''' and the course level must be 3 or 4. Callers read these aliases with Try and Select, so they
    ''' must keep their names.
    ''' </summary>
    Public Function Get_TurmasDo2o3oCicloEmCursosAntigos(anoLectivo As Integer) As DataTable
        Return DALENSINOBASICO.DB.Select("DISTINCT " & Curso.Columns.Fk_NivelEnsino & " Fk_NivelEnsino",
                                         MatrizCurricular.Columns.Pk_MatrizCurricular & " Pk_MatrizCurricular",
                                         MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                                         MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar") _
                    .From(Curso.Schema) _
                    .InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn) _
                    .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                    .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                    .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                    .And(Curso.Columns.CursoOficial).IsEqualTo(0) _
                    .And(Curso.Columns.Codigo_Interno).NotIn(276, 277) _
                    .And(Turma.Columns.Fk_Ano).IsBetweenAnd(9, 13) _
                    .And(Curso.Columns.Fk_NivelEnsino).In(3, 4) _
                    .ExecuteDataSet().Tables(0)
    End Function

    ''' <summary>
    ''' For each level key in the template dictionary, makes sure a target non-official course
    ''' exists and holds a matrix row for every subject and option group found in the old courses.
    ''' It then returns the refreshed list of target matrix rows. The course is created through
    ''' CriaCurriculo only when old rows exist for that level and no target matrix row does;
    ''' otherwise its key is looked up by internal code. Both input tables are read once at the
    ''' start, so rows created here only show up in the final query.
    ''' </summary>
    Public Function CreateIfCaseAndGet_CursosNaoOficiaisDo2o3oCicloNovos(anoLectivo As Integer) As DataTable

        Dim _currService As New CurriculosService
        Dim _currServiceNovoLayout As New CurriculosServiceNovoLayout
        Dim _TurmasErradas = Get_TurmasDo2o3oCicloEmCursosAntigos(anoLectivo)
        Dim forThoseExistentAndAlreadyNewCursos = Get_CursosNaoOficiaisDo2o3oCicloNovos()

        ' Maps level key to internal code. Get_TurmasDo2o3oCicloEmCursosAntigos only returns
        ' levels 3 and 4, so key 2 never has old rows and only goes through the lookup branch.
        Dim templateCodigoInternoCurso As New Dictionary(Of Integer, Integer)
        templateCodigoInternoCurso(2) = 275
        templateCodigoInternoCurso(3) = 276
        templateCodigoInternoCurso(4) = 277

        ' Course names used only when CriaCurriculo creates a course, keyed the same way as the
        ' codes.
        Dim templateDesigancaoCurso As New Dictionary(Of Integer, String)
        templateDesigancaoCurso(2) = "1º Ciclo - DL 139/2012"
        templateDesigancaoCurso(3) = "2º Ciclo - DL 139/2012"
        templateDesigancaoCurso(4) = "3º Ciclo - DL 139/2012"

        'iterar 
        For Each m In templateCodigoInternoCurso
            ' Both selects filter on the Fk_NivelEnsino alias that the two queries define.
            Dim _RowsNoCursoAntigo() = _TurmasErradas.Select("Fk_NivelEnsino = " & m.Key)
            Dim _rowsParaCursoNovos() = forThoseExistentAndAlreadyNewCursos.Select("Fk_NivelEnsino = " & m.Key)
            ' Despite its name this holds the target course key as an Integer. A value of 0 means
            ' there is no target course, and the level is skipped.
            Dim String_pknewcurso As Integer = 0
            ' Example: level 3 with old matrix rows and no target rows creates a course from code
            ' 276, with True passed to the lookup, and takes CriaCurriculo's key. Level 3 with
            ' target rows already present goes to the lookup with False instead.
            If _RowsNoCursoAntigo.Length > 0 AndAlso _rowsParaCursoNovos.Length = 0 Then 'scenario: não há nenhum curso ainda.

                'criar os cursos não oficiais
                Dim pknewcurso As Integer
                Dim pkcursocriado = _currService.Get_PKCursoENomeFromCodigoInterno(m.Value, True)
                pknewcurso = _currServiceNovoLayout.CriaCurriculo(pkcursocriado.Item1, templateDesigancaoCurso(m.Key), anoLectivo, "CreateIfCaseAndGet_CursosNaoOficiaisDo2o3oCicloNovos()", 0)
                String_pknewcurso = pknewcurso

            Else

                'caso esteja já preenchida a matriz curricular desse curso não oficial, ir ao próximo
                String_pknewcurso = _currService.Get_PKCursoENomeFromCodigoInterno(m.Value, False).Item1
                'scenario: ja existe o curso, mas ainda não tem mat. curricular preenchido.
            End If

            If String_pknewcurso = 0 Then 'não passou pelo caminho acima e não existe esta MatrizCurricularNão oficial
                Continue For
            End If

            'no curso normal que estava errado, copiar as disciplinas
            For Each r As DataRow In _RowsNoCursoAntigo

                ' Missing values read as 0 through Try.
                Dim pradd_MatrizCurr As Integer = r.Try("Pk_MatrizCurricular", 0)
                Dim pradd_Disciplina As Integer = r.Try("Fk_Disciplina", 0)
                Dim pradd_grupoOpcao As Integer = r.Try("Fk_GrupoOpcaoDisciplinar", 0)



                ' The subject is remapped before the existence check, so it is compared with the
                ' value that CopiaMatrizCurricularParaOCurso will store.
                If pradd_Disciplina = 4 Then
                    'caso de Língua Portuguesa, ajustar o Fk_Disciplina == 168 (em vez de 4).
                    pradd_Disciplina = 168
                End If
                'verificar se vai ser necessário adicionar esta disciplina à matriz curricular.
                Using cht As DataTable = DALENSINOBASICO.DB.Select.From(MatrizCurricular.Schema).Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(String_pknewcurso).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pradd_Disciplina).And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(pradd_grupoOpcao).ExecuteDataSet.Tables(0)
                    ' A matching subject and option group already in the target course means the
                    ' row was copied before. This lets the method run again without duplicating
                    ' matrix rows.
                    If cht.Rows.Count > 0 Then
                        'já existe esta disciplina na matriz curricular, ignorar.
                        Continue For
                    End If
                End Using

                ' Copies the old matrix row by its key. The copy, not this loop, sets the new
                ' course and order.
                CopiaMatrizCurricularParaOCurso(pradd_MatrizCurr, String_pknewcurso)
            Next

        Next


        Return Get_CursosNaoOficiaisDo2o3oCicloNovos()
    End Function

    ''' <summary>
    ''' Copies one curriculum-matrix row and its distribution rows into another course. It returns
    ''' without copying when no OfertaCurricular references the source row, because the loaded offer
    ''' is then IsNew. The copy gets the order DaProximaOrdemDisponivelMatrizCurricular returns for
    ''' the target course, the remapped subject and the target course key. It is saved before its
    ''' distribution rows, which are pointed at destino.Pk_MatrizCurricular after that save.
    ''' </summary>
    Private Sub CopiaMatrizCurricularParaOCurso(pkMatrizCurricular As Integer, pkCurso As Integer)
        Dim origem As New MatrizCurricular(pkMatrizCurricular)
        Dim Ocur As New OfertaCurricular(OfertaCurricular.Columns.Fk_MatrizCurricular, pkMatrizCurricular)
        If Ocur.IsNew Then Return

        ' Distribution rows are loaded from the source matrix key before anything is saved.
        Dim aDist_origem = New DistribuicaoCurricularCollection().Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular, pkMatrizCurricular).Load()


        Dim OMC As New CurriculosService
        Dim _utilSERV As New UtilService
        Dim destino As New DALENSINOBASICO.MatrizCurricular
        _utilSERV.CopySubSonicTablesData(Of DALENSINOBASICO.MatrizCurricular, DALENSINOBASICO.MatrizCurricular)(origem, destino)

        Dim pradd_Disciplina As Integer = destino.Fk_Disciplina
        If pradd_Disciplina = 4 Then
            'caso de Língua Portuguesa, ajustar o Fk_Disciplina == 168 (em vez de 4).
            pradd_Disciplina = 168
        End If
        destino.Ordem = OMC.DaProximaOrdemDisponivelMatrizCurricular(pkCurso)
        destino.Fk_Disciplina = pradd_Disciplina
        destino.Fk_Curso = pkCurso
        destino.Save(_modifiedby)

        For Each distrib As DALENSINOBASICO.DistribuicaoCurricular In aDist_origem
            Dim distrib_destino As New DALENSINOBASICO.DistribuicaoCurricular
            _utilSERV.CopySubSonicTablesData(Of DALENSINOBASICO.DistribuicaoCurricular, DALENSINOBASICO.DistribuicaoCurricular)(distrib, distrib_destino)
            ' Repoints each copied distribution row from the source matrix to the new one before
            ' saving it.
            distrib_destino.Fk_MatrizCurricular = destino.Pk_MatrizCurricular
            distrib_destino.Save(_modifiedby)
        Next


    End Sub

    ''' <summary>
    ''' Lists matrix rows of non-official courses with internal code 276 or 277 and level 3 or 4,
    ''' with no year filter. MoveTurmasDo2o3oCicloParaNovosCursos matches old rows against this
    ''' table by level, subject and option group, so those aliases must stay.
    ''' </summary>
    Private Function Get_CursosNaoOficiaisDo2o3oCicloNovos() As DataTable
        Return DALENSINOBASICO.DB.Select(Curso.Columns.Fk_NivelEnsino & " Fk_NivelEnsino",
                                         MatrizCurricular.Columns.Pk_MatrizCurricular & " Pk_MatrizCurricular",
                                         MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                                         MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar") _
                    .From(Curso.Schema) _
                    .InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn) _
                    .Where(Curso.Columns.CursoOficial).IsEqualTo(0) _
                    .And(Curso.Columns.Codigo_Interno).In(276, 277) _
                    .And(Curso.Columns.Fk_NivelEnsino).In(3, 4) _
                    .ExecuteDataSet().Tables(0)
    End Function

    ''' <summary>
    ''' Moves the year's classes off old matrix rows. It first lists the old rows, then lets
    ''' CreateIfCaseAndGet_CursosNaoOficiaisDo2o3oCicloNovos create and return the target rows. For
    ''' each old row it either repoints the year's offers and DisciplinaTurmaMISI rows to the
    ''' matching target row or, with no match, deletes the enrolment lines, turn offers and offers
    ''' hanging off it. The old list is read before the targets are created, so the creation step
    ''' cannot change which rows are processed.
    ''' </summary>
    Public Sub MoveTurmasDo2o3oCicloParaNovosCursos()

        SyncLock _semaforo
            Dim falha_Turmas As DataTable = Get_TurmasDo2o3oCicloEmCursosAntigos(_anoLectivo)

            Dim cursosNovos As DataTable = CreateIfCaseAndGet_CursosNaoOficiaisDo2o3oCicloNovos(_anoLectivo)

            For Each r As DataRow In falha_Turmas.Rows

                Dim Fk_NivelEnsino As Integer = r.Try("Fk_NivelEnsino", 0)
                Dim Pk_MatrizCurricular As Integer = r.Try("Pk_MatrizCurricular", 0)
                Dim Fk_Disciplina As Integer = r.Try("Fk_Disciplina", 0)
                Dim Fk_GrupoOpcaoDisciplinar As Integer = r.Try("Fk_GrupoOpcaoDisciplinar", 0)

                ' The subject stays as {0} so the same filter can be tried with the row's subject
                ' and then with 168. Example: level 4, subject 4, group 0 first tries
                ' Fk_Disciplina = 4, and with no hit tries 168.
                Dim srcPesquisaNaMatriz = "Fk_NivelEnsino = " & Fk_NivelEnsino & " AND Fk_Disciplina = {0} AND Fk_GrupoOpcaoDisciplinar = " & Fk_GrupoOpcaoDisciplinar
                Dim r3 = cursosNovos.Select(String.Format(srcPesquisaNaMatriz, Fk_Disciplina))
                If r3.Length = 0 AndAlso Fk_Disciplina = 4 Then
                    'caso de Língua Portuguesa, considerar Fk_Disciplina == 168 (em vez de 4).
                    r3 = cursosNovos.Select(String.Format(srcPesquisaNaMatriz, 168))
                End If

                ' No target row exists to move to, so the offers are removed instead of repointed.
                If r3.Length = 0 Then

                    'Caso Delete

                    Dim sqlTEMPLATE_DELETE = "DELETE {0} FROM {1} WHERE " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = @pkMatrizCurricular " & _
                        " AND " & Turma.Columns.AnoLectivo & " = @anoLectivo "

                    ' The three statements run child to parent: enrolment lines, then turn offers,
                    ' then offers. Each finds its rows by joining from Turma through
                    ' OfertaCurricular, so deleting the offers first would leave the later joins
                    ' nothing to match. {0} is the table to delete from and {1} the join chain, in
                    ' the T-SQL DELETE ... FROM form, restricted to _anoLectivo and the old matrix
                    ' key.
                    SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                          String.Format(sqlTEMPLATE_DELETE, Tables.LinhaMatricula, Tables.Turma & " JOIN " & Tables.OfertaCurricular &
                                        " ON " & Turma.Columns.Pk_Turma & " = " & OfertaCurricular.Columns.Fk_Turma &
                                        " JOIN " & Tables.OfertaTurno & " ON " & OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & OfertaTurno.Columns.Fk_OfertaCurricular &
                                        " JOIN " & Tables.LinhaMatricula & " ON " & OfertaTurno.Columns.Pk_OfertaTurno & " = " & LinhaMatricula.Columns.Fk_OfertaTurno),
                          SQL.Parameter("anoLectivo", _anoLectivo), {SQL.Parameter("pkMatrizCurricular", Pk_MatrizCurricular)})

                    SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                          String.Format(sqlTEMPLATE_DELETE, Tables.OfertaTurno, Tables.Turma & " JOIN " & Tables.OfertaCurricular &
                                        " ON " & Turma.Columns.Pk_Turma & " = " & OfertaCurricular.Columns.Fk_Turma &
                                        " JOIN " & Tables.OfertaTurno & " ON " & OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & OfertaTurno.Columns.Fk_OfertaCurricular),
                          SQL.Parameter("anoLectivo", _anoLectivo), {SQL.Parameter("pkMatrizCurricular", Pk_MatrizCurricular)})

                    SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                          String.Format(sqlTEMPLATE_DELETE, Tables.OfertaCurricular, Tables.Turma & " JOIN " & Tables.OfertaCurricular & " ON " & Turma.Columns.Pk_Turma & " = " & OfertaCurricular.Columns.Fk_Turma),
                          SQL.Parameter("anoLectivo", _anoLectivo), {SQL.Parameter("pkMatrizCurricular", Pk_MatrizCurricular)})

                Else

                    'Caso Update

                    SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                          "UPDATE " & Tables.OfertaCurricular &
                          " SET " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & r3(0).Try("Pk_MatrizCurricular", 0) & ", " &
                          OfertaCurricular.Columns.ModifiedBy & " = '" & _modifiedby & "', " & OfertaCurricular.Columns.ModifiedOn & " = GETDATE()" &
                          " FROM " & Tables.OfertaCurricular &
                          " JOIN " & Tables.Turma & " ON " & OfertaCurricular.Columns.Fk_Turma & " = " & Turma.Columns.Pk_Turma &
                          " WHERE " & Turma.Columns.AnoLectivo & " = @anoLectivo " &
                          " AND " & OfertaCurricular.Columns.Fk_MatrizCurricular & " =  @pkMatrizCurricular ",
                          SQL.Parameter("anoLectivo", _anoLectivo), {SQL.Parameter("pkMatrizCurricular", Pk_MatrizCurricular)})


                    ' Repoints DisciplinaTurmaMISI rows the same way as the offers above, again
                    ' only for classes of _anoLectivo. The target key comes from the first
                    ' matching row in r3.
                    SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                          "UPDATE " & Tables.DisciplinaTurmaMISI &
                          " SET " & DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular & " = " & r3(0).Try("Pk_MatrizCurricular", 0) & ", " &
                          DisciplinaTurmaMISI.Columns.ModifiedBy & " = '" & _modifiedby & "', " & DisciplinaTurmaMISI.Columns.ModifiedOn & " = GETDATE()" &
                          " FROM " & Tables.DisciplinaTurmaMISI &
                          " JOIN " & Tables.Turma & " ON " & DisciplinaTurmaMISI.Columns.Fk_Turma & " = " & Turma.Columns.Pk_Turma &
                          " WHERE " & Turma.Columns.AnoLectivo & " = @anoLectivo " &
                          " AND " & DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular & " =  @pkMatrizCurricular ",
                          SQL.Parameter("anoLectivo", _anoLectivo), {SQL.Parameter("pkMatrizCurricular", Pk_MatrizCurricular)})

                End If

            Next
        End SyncLock
    End Sub

#End Region

#Region "Datas Matricula 2012 Erradas"

    ''' <summary>
    ''' True when any enrolment in classes of the hard-coded year has a date after the fixed cutoff.
    ''' </summary>
    Public Function DatasMatricula2012Apos31082012() As Boolean
        Return (DaMatriculas2012ComDatasMatriculasErradas().Count > 0)
    End Function

    ''' <summary>
    ''' SubSonic builds the SELECT and join, and the WHERE is appended as text. CONVERT style 105
    ''' reads the cutoff literal as dd-mm-yyyy, so a changed literal must keep that format.
    ''' </summary>
    Private Function DaMatriculas2012ComDatasMatriculasErradas() As List(Of Integer)
        Using dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                         DALENSINOBASICO.DB.Select(Matricula.Columns.Pk_Matricula & " Pk_Matricula") _
                           .From(Tables.Matricula) _
                           .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).BuildSqlStatement &
                           " WHERE " & Turma.Columns.AnoLectivo & " = 2012" &
                           " AND " & Matricula.Columns.DataMatricula & " > CONVERT(DATETIME, '31-08-2012', 105)",
                         SQL.EmptyParam)

            Return dt.Distinct("Pk_Matricula")

        End Using

    End Function

    ''' <summary>
    ''' Sets every listed enrolment to the given day, with the time part dropped through data.Date.
    ''' The key list is read inside the lock and written into the statement's IN list through
    ''' BuildIN.
    ''' </summary>
    Public Sub AlteraDatasMatricula2012Erradas(data As DateTime)

        SyncLock _semaforo

            Dim pkMatriculas = DaMatriculas2012ComDatasMatriculasErradas()

            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                  "UPDATE " & Tables.Matricula &
                  " SET " & Matricula.Columns.DataMatricula & " = CONVERT(DATETIME, @data, 105), " & Matricula.Columns.ModifiedBy & " = @_modifiedby, " & Matricula.Columns.ModifiedOn & " = GETDATE()" &
                  " WHERE " & Matricula.Columns.Pk_Matricula & " IN " & UtilService.BuildIN(pkMatriculas, ""),
                  SQL.Parameter("data", data.Date), {SQL.Parameter(Of String)("_modifiedby", _modifiedby)})

        End SyncLock

    End Sub

#End Region

#Region "Datas Matrícula"

    Public Sub AlteraDatasMatriculaDePara(de As DateTime, para As DateTime)
        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
              "UPDATE M_Matricula" &
              " SET DataMatricula = CONVERT(DATETIME, @para, 105), ModifiedBy = @modifiedby, ModifiedOn = GETDATE()" &
              " WHERE  " & New UtilService().SQLDateEqual("DataMatricula", "@Day"),
              SQL.Parameter("para", para.Date),
              {
                SQL.Parameter("modifiedby", _modifiedby),
                SQL.Parameter("Day", de.Date)
              })
    End Sub

    ''' <summary>
    ''' Returns the distinct enrolment dates of classes in _anoLectivo, sorted ascending.
    ''' </summary>
    Public Function ListarDatasMatriculas() As IEnumerable(Of DateTime)
        Using dt = DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.DataMatricula & " DataMatricula") _
                        .From(Matricula.Schema) _
                        .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                        .Where(Turma.Columns.AnoLectivo).IsEqualTo(_anoLectivo) _
                        .ExecuteDataSet.Tables(0)
            Return dt.Distinct(Of DateTime)("DataMatricula").OrderBy(Function(x) x)
        End Using
    End Function

#End Region

#Region "Autorizações 2011/2012"
    ''' <summary>
    ''' Copies the three leave-permission flags from each student's enrolment in the earlier
    ''' hard-coded year to their enrolment in the later one, matched by Fk_Aluno. ISNULL keeps the
    ''' later value when the earlier one is NULL. A student with more than one enrolment in either
    ''' year takes part in every earlier/later pairing of the join.
    ''' </summary>
    Public Sub CopiaAutorizacoesDaMatricula2011Para2012()

        SyncLock _semaforo
            Dim sqlTemplate = "UPDATE CM " &
                      "SET {0} = ISNULL(OM.{0}, CM.{0}), " &
                      "    {1} = ISNULL(OM.{1}, CM.{1}), " &
                      "    {2} = ISNULL(OM.{2}, CM.{2}), " &
                      "    {3} = GETDATE(), " &
                      "    {4} = '{5}' " &
                      "FROM {6} OM " &
                      "JOIN {7} OT ON OM.{8} = OT.{9} " &
                      "JOIN {6} CM ON OM.{10} = CM.{10} " &
                      "JOIN {7} CT ON CM.{8} = CT.{9} " &
                      "WHERE OT.{11} = 2011 AND CT.{11} = 2012"
            '{0} - AutorizaSairAlmoco
            '{1} - AutorizaSairLivre
            '{2} - AutorizaSairTempo
            '{3} - ModifiedOn
            '{4} - ModifiedBy
            '{5} - _modifiedby
            '{6} - M_Matricula
            '{7} - C_Turma
            '{8} - Fk_Turma
            '{9} - Pk_Turma
            '{10} - Fk_Aluno
            '{11} - AnoLectivo

            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                   String.Format(sqlTemplate,
                                 Matricula.Columns.AutorizaSairAlmoco,
                                 Matricula.Columns.AutorizaSairLivre,
                                 Matricula.Columns.AutorizaSairTempo,
                                 Matricula.Columns.ModifiedOn,
                                 Matricula.Columns.ModifiedBy,
                                 _modifiedby,
                                 Tables.Matricula,
                                 Tables.Turma,
                                 Matricula.Columns.Fk_Turma,
                                 Turma.Columns.Pk_Turma,
                                 Matricula.Columns.Fk_Aluno,
                                 Turma.Columns.AnoLectivo),
                   SQL.EmptyParam)

        End SyncLock

    End Sub

#End Region

#Region "Matricula Faltas Duplicadas"

    ''' <summary>
    ''' Runs the full listing again; True when at least one extra absence would be removed.
    ''' </summary>
    Public Function VerificarExistenciaDeFaltasRepetidas() As Boolean
        Dim ids = ListarIDsFaltasARemover()
        Return (ids.Count > 0)
    End Function

    ''' <summary>
    ''' Finds absences recorded more than once and returns the keys of every copy but one. Groups
    ''' are limited to the date span of periods 1 to 3 of _anoLectivo. A group qualifies when the
    ''' count of each of date, start, end, enrolment line and absence type is above one. COUNT skips
    ''' NULLs, so a group with NULL in any of these columns never qualifies. Example: three
    ''' identical absences give two keys.
    ''' </summary>
    Private Function ListarIDsFaltasARemover() As List(Of Integer)

        Dim u As New UtilService
        Dim _alService As New AnoLectivoService
        Dim interval As List(Of Date) = _alService.DaDataMinimaMaximaPeriodos({1, 2, 3}, _anoLectivo)

        ' The date range sits in the HAVING clause, applied to the grouped date column, next to
        ' the five count conditions.
        Using dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                 DALENSINOBASICO.DB.Select(MatriculaFaltum.DataFaltaColumn.Group("Data"),
                                                   MatriculaFaltum.HoraInicioColumn.Group("HoraInicio"),
                                                   MatriculaFaltum.HoraTermoColumn.Group("HoraTermo"),
                                                   MatriculaFaltum.Fk_LinhaMatriculaColumn.Group("FK_LinhaMatricula"),
                                                   MatriculaFaltum.Fk_TipoFaltaColumn.Group("FK_TipoFalta")) _
                                     .From(MatriculaFaltum.Schema) _
                                     .BuildSqlStatement &
                                 " HAVING " & u.SQLIsBetweenParam(MatriculaFaltum.Columns.DataFalta, "Min", "Max") & " AND " &
                                    String.Join(" AND ", {MatriculaFaltum.Columns.DataFalta,
                                                          MatriculaFaltum.Columns.HoraInicio,
                                                          MatriculaFaltum.Columns.HoraTermo,
                                                          MatriculaFaltum.Columns.Fk_LinhaMatricula,
                                                          MatriculaFaltum.Columns.Fk_TipoFalta}.Select(Function(x) FormatWith("COUNT({0}) > 1", x))),
                                 SQL.Parameter("Min", interval.Min), {SQL.Parameter("Max", interval.Max)})

            Dim lista As New List(Of Integer)

            For Each linhaduplicada As DataRow In dt.Rows

                ' Matches the group's values back to the stored rows. The date is compared with
                ' SQLDateEqual and the other four columns exactly.
                Using dt2 = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                  DALENSINOBASICO.DB.Select(MatriculaFaltum.Columns.Pk_MatriculaFalta & " PK") _
                                  .From(MatriculaFaltum.Schema) _
                                  .BuildSqlStatement &
                                  " WHERE " & u.SQLDateEqual(MatriculaFaltum.Columns.DataFalta, "Data") & _
                                    " AND " & MatriculaFaltum.Columns.HoraInicio & " = @HoraInicio " & _
                                    " AND " & MatriculaFaltum.Columns.HoraTermo & " = @HoraTermo " & _
                                    " AND " & MatriculaFaltum.Columns.Fk_LinhaMatricula & " = @FK_LinhaMatricula " & _
                                    " AND " & MatriculaFaltum.Columns.Fk_TipoFalta & " = @FK_TipoFalta ",
                                  SQL.Parameter("Data", linhaduplicada.Try(Of Date)("Data", New Date(1900, 1, 1))),
                                  {SQL.Parameter("HoraInicio", linhaduplicada.Try("HoraInicio")),
                                   SQL.Parameter("HoraTermo", linhaduplicada.Try("HoraTermo")),
                                   SQL.Parameter("FK_LinhaMatricula", linhaduplicada.Try("FK_LinhaMatricula", 0)),
                                   SQL.Parameter("FK_TipoFalta", linhaduplicada.Try("FK_TipoFalta", 0))}
                                     )

                    ' Starts at 1, so the row the database returns first stays and the rest are
                    ' listed.
                    For i As Integer = 1 To dt2.Rows.Count - 1
                        lista.Add(dt2.Rows(i).Try("PK", 0))
                    Next

                End Using

            Next

            Return lista

        End Using

    End Function

    ''' <summary>
    ''' Returns early when nothing is duplicated. The rows are read and logged before the delete,
    ''' and the delete reuses the same key list, so the log holds the rows that are removed.
    ''' </summary>
    Public Sub EliminarFaltasDuplicadas()

        Dim lista = ListarIDsFaltasARemover()

        If (lista.Count = 0) Then Return

        Using dt = DALENSINOBASICO.DB.Select.From(MatriculaFaltum.Schema).Where(MatriculaFaltum.Columns.Pk_MatriculaFalta).In(lista).ExecuteDataSet.Tables(0)
            Dim log As New LogService(_modifiedby, "")
            log.SetLog("A52D9ECA-948A-42CD-89B1-09BA1DABB281", dt)

            DALENSINOBASICO.DB.Delete.From(MatriculaFaltum.Schema).Where(MatriculaFaltum.Columns.Pk_MatriculaFalta).In(lista).Execute()

        End Using

    End Sub

#End Region

#Region "Avaliação Global"

    ''' <summary>
    ''' True when any parameter and enrolment pair of the year has more than one grade row.
    ''' </summary>
    Public Function VerificarSeExistemAvaliacoesGlobaisRepetidas() As Boolean

        Dim lista As List(Of AvaliacaoGlobalRepetida) = ListarAvaliacoesGlobaisRepetidas()

        Return (lista.Count > 0)

    End Function

    ''' <summary>
    ''' Lists each parameter and enrolment pair with more than one M_ParametroAvaliacaoNota row in
    ''' the year, using table and column names written directly. The aliases ParametroId and
    ''' MatriculaId match the property names of AvaliacaoGlobalRepetida, which ToTypedList fills.
    ''' </summary>
    Private Function ListarAvaliacoesGlobaisRepetidas() As List(Of AvaliacaoGlobalRepetida)

        Using DT = SQL.Q(BD.EnsinoBasico,
                           "select FK_ParametroAvaliacao ParametroId, FK_Matricula MatriculaId" & _
                           " from M_ParametroAvaliacaoNota" & _
                           " join C_ParametroAvaliacao on FK_ParametroAvaliacao = PK_ParametroAvaliacao" & _
                           " where AnoLectivo = @anoLectivo" & _
                           " group by FK_ParametroAvaliacao, FK_Matricula" & _
                           " having count(*) > 1",
                         SQL.Parameter("anoLectivo", _anoLectivo))

            Return DT.ToTypedList(Of AvaliacaoGlobalRepetida)()

        End Using

    End Function

    ''' <summary>
    ''' Row shape for the repeated pairs, used only inside this class.
    ''' </summary>
    Private Class AvaliacaoGlobalRepetida
        Public Property ParametroId As Integer
        Public Property MatriculaId As Integer
    End Class

    ''' <summary>
    ''' For each repeated pair, keeps the grade row with the lowest key, then logs and deletes the
    ''' others. Example: keys 10, 14 and 22 keep 10 and remove 14 and 22. This routine takes no lock
    ''' and logs with _user and _ip from the constructor.
    ''' </summary>
    Public Sub EliminarAvaliacoesGlobaisRepetidas()

        Dim log As New LogService(_user, _ip)

        For Each repetida As AvaliacaoGlobalRepetida In ListarAvaliacoesGlobaisRepetidas()

            Dim notas = DALENSINOBASICO.DB.Select().From(ParametroAvaliacaoNotum.Schema).Where(ParametroAvaliacaoNotum.Columns.Fk_ParametroAvaliacao).IsEqualTo(repetida.ParametroId).And(ParametroAvaliacaoNotum.Columns.Fk_Matricula).IsEqualTo(repetida.MatriculaId).ExecuteAsCollection(Of ParametroAvaliacaoNotumCollection)()

            ' The pair comes from the repeated list, so the collection normally holds two or more
            ' rows at this point.
            Dim minimumForThisCombo = notas.Min(Function(x) x.Pk_ParametroAvaliacaoNota)

            For Each toDelete In notas.Where(Function(x) Not (x.Pk_ParametroAvaliacaoNota = minimumForThisCombo))

                log.SetLog("52313EFE-8581-4620-8966-ED654DB06662", toDelete)
                ParametroAvaliacaoNotum.Delete(toDelete.Pk_ParametroAvaliacaoNota)

            Next

        Next

    End Sub

#End Region

#Region "Uppercase Names"

    ''' <summary>
    ''' Maps each table to the name columns whose letter case is changed. The guardian table is
    ''' included only when SubSistema.TemRegular() is True; the student and teacher entries are
    ''' always present.
    ''' </summary>
    Private Function Get_AllTablesAndColumnsToChangeNamesLetterCase() As Dictionary(Of String, List(Of String))

        Dim toReturn As New Dictionary(Of String, List(Of String))

        toReturn(DALIDENT.Tables.IdentAluno) = {DALIDENT.IdentAluno.Columns.Nome, DALIDENT.IdentAluno.Columns.Pai, DALIDENT.IdentAluno.Columns.Mae}.ToList()

        If SubSistema.TemRegular() Then
            toReturn(DALIDENT.Tables.EncarregadoEducacao) = {DALIDENT.EncarregadoEducacao.Columns.Nome}.ToList()
        End If

        toReturn(DALIDENT.Tables.Professor) = {DALIDENT.Professor.Columns.Nome, DALIDENT.Professor.Columns.NomeReduzido}.ToList()

        Return toReturn
    End Function

    ''' <summary>
    ''' Same kind of map for the professional tables, holding only the guardian name.
    ''' </summary>
    Private Function Get_AllTablesAndColumnsToChangeNamesLetterCaseProfissional() As Dictionary(Of String, List(Of String))

        Dim toReturn As New Dictionary(Of String, List(Of String))

        toReturn(BriteRix.DAL.Tables.EncarregadoEducacao) = {BriteRix.DAL.EncarregadoEducacao.Columns.Nome}.ToList()

        Return toReturn
    End Function

    ''' <summary>
    ''' Upper-cases names in the main tables, then in the professional tables when
    ''' SubSistema.TemProfissional(False) is True. Each group goes with its own connection item, 9
    ''' and 1.
    ''' </summary>
    Public Sub SetUpperCaseToNames()

        SyncLock _semaforo

            SetUpperCaseToNamesCommon(Get_AllTablesAndColumnsToChangeNamesLetterCase, 9)
            If SubSistema.TemProfissional(False) Then
                SetUpperCaseToNamesCommon(Get_AllTablesAndColumnsToChangeNamesLetterCaseProfissional, 1)
            End If

        End SyncLock

    End Sub

    ''' <summary>
    ''' Builds one UPDATE per table that upper-cases all listed columns in every row. Example: an
    ''' entry with columns A and B becomes UPDATE table SET A = UPPER(A), B = UPPER(B), with no
    ''' WHERE clause.
    ''' </summary>
    Private Sub SetUpperCaseToNamesCommon(TablesAndColumns As Dictionary(Of String, List(Of String)), cnn As MilaLia.Core.Shared.BdItem)

        For Each pair In TablesAndColumns

            Dim updateStatement As String = "UPDATE " & pair.Key & " SET " & String.Join(", ", pair.Value.Select(Function(x) x & " = UPPER(" & x & ")"))
            SQL.X(cnn, updateStatement, 60, {SQL.EmptyParam})

        Next

    End Sub

    ''' <summary>
    ''' Same flow as SetUpperCaseToNames, using proper case instead of upper case.
    ''' </summary>
    Public Sub SetProperCaseToNames()

        SyncLock _semaforo

            SetProperCaseToNamesCommon(Get_AllTablesAndColumnsToChangeNamesLetterCase(), 9)
            If SubSistema.TemProfissional(False) Then
                SetProperCaseToNamesCommon(Get_AllTablesAndColumnsToChangeNamesLetterCaseProfissional(), 1)
            End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' Proper-cases names row by row. For each table it gets the key column from GetIDColumnName
    ''' and reads the rows where at least one listed column has text. It then builds one UPDATE per
    ''' row from the trimmed value passed through StrConv ProperCase, then CorrigeParticulas, then
    ''' quote escaping. Example: JOAO SILVA becomes Joao Silva before CorrigeParticulas. The
    ''' statements are joined with semicolons in batches of 500 from GetSplittedList.
    ''' </summary>
    Private Sub SetProperCaseToNamesCommon(TablesAndColumns As Dictionary(Of String, List(Of String)), cnn As MilaLia.Core.Shared.BdItem)

        Dim u As New UtilService

        For Each pair In TablesAndColumns

            Dim keyColumn As String = u.GetIDColumnName(SQL.GetConnectionString(cnn), pair.Key)

            Using dt = SQL.Q(cnn, _
                             "SELECT " & keyColumn & ", " & String.Join(", ", pair.Value) & _
                             " FROM " & pair.Key & _
                             " WHERE " & String.Join(" OR ", pair.Value.Select(Function(x) "LEN(" & x & ") > 0")), _
                             SQL.EmptyParam)

                Dim sqlStatements As New List(Of String)

                For Each dr As DataRow In dt.Rows
                    Dim updateStatement As New Text.StringBuilder
                    ' The key is held as an Integer, so the key column must hold whole numbers.
                    Dim keyValue As Integer = 0
                    updateStatement.Append("UPDATE " & pair.Key & " SET ")
                    Dim hasSomeChangeToTheDatabase As New List(Of String)
                    For Each col As DataColumn In dt.Columns
                        If col.ColumnName = keyColumn Then
                            keyValue = dr(col)
                        Else
                            Dim value = Trim(dr.Try(Of String)(col.ColumnName, ""))
                            ' Blank columns are left out of the SET list, so an empty name is
                            ' never overwritten.
                            If value = "" Then
                                Continue For
                            End If
                            Dim newValue As String = u.EscaparPelicasParaSql(u.CorrigeParticulas(StrConv(value, VbStrConv.ProperCase)))
                            hasSomeChangeToTheDatabase.Add(col.ColumnName & " = '" & newValue & "'")
                        End If
                    Next
                    updateStatement.Append(String.Join(", ", hasSomeChangeToTheDatabase))
                    ' The key value is written into the text, so each statement targets a single
                    ' row.
                    updateStatement.Append(" WHERE " & keyColumn & " = " & keyValue)
                    sqlStatements.Add(updateStatement.ToString)
                Next

                For Each bulk In u.GetSplittedList(sqlStatements, 500)
                    SQL.X(cnn, String.Join("; ", bulk), 60, New List(Of SqlClient.SqlParameter))
                Next

            End Using

        Next

    End Sub


#End Region

#Region "Turmas sem Disciplinas"

    Public Function HaTurmasSemDisciplinas() As Boolean
        Return (TurmasSemDisciplinas.Count > 0)
    End Function

    ''' <summary>
    ''' The LEFT JOIN with a NULL offer key keeps only classes of _anoLectivo that have no
    ''' OfertaCurricular row.
    ''' </summary>
    Private Function TurmasSemDisciplinas() As List(Of Integer)
        Using dt = DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma & " Pk_Turma") _
                    .From(Tables.Turma) _
                    .LeftOuterJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                    .Where(OfertaCurricular.Columns.Pk_OfertaCurricular).IsNull _
                    .And(Turma.Columns.AnoLectivo).IsEqualTo(_anoLectivo) _
                    .ExecuteDataSet.Tables(0)

            Return dt.Distinct("Pk_Turma")

        End Using
    End Function

    ''' <summary>
    ''' Deletes those classes in chunks of 2000 from GetSplittedList, logging each chunk's loaded
    ''' rows before its delete. The class list is computed once, before the loop, and user and ip
    ''' come from the arguments, not the constructor.
    ''' </summary>
    Public Sub ApagaTurmasSemDisciplinas(user As String, ip As String)

        Dim log As New LogService(user, ip)
        Dim u As New UtilService

        For Each splittedList In u.GetSplittedList(TurmasSemDisciplinas(), 2000)

            log.SetLog("ED9F1983-67C7-42EB-8256-37834014432B",
                       (New TurmaCollection().Where(Turma.Columns.Pk_Turma, SubSonic.Comparison.In, splittedList).Load()))

            DALENSINOBASICO.DB.Delete.From(Tables.Turma).Where(Turma.Columns.Pk_Turma).In(splittedList).Execute()

        Next

    End Sub

#End Region

#Region "Encarregado de Educação 2013"

    Public Function MatriculasSemEncEdcEm2013() As Boolean
        Return (DaMatriculasComEncEdc2012ESemEm2013().Rows.Count > 0)
    End Function

    ''' <summary>
    ''' Pairs each later-year enrolment without a guardian (NULL or 0) with an earlier-year
    ''' enrolment of the same student that has one. It returns the earlier guardian key and the
    ''' later enrolment key. The years are hard-coded rather than taken from _anoLectivo.
    ''' </summary>
    Private Function DaMatriculasComEncEdc2012ESemEm2013() As DataTable
        Using dtResult = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _
                               "SELECT oM." & Matricula.Columns.Fk_EncarregadoEducacao & " FK_EncarregadoEducacao, cM." & Matricula.Columns.Pk_Matricula & " PK_Matricula" & _
                                " FROM " & Tables.Turma & " cT" & _
                                " JOIN " & Tables.Matricula & " cM ON cT." & Turma.Columns.Pk_Turma & " = cM." & Matricula.Columns.Fk_Turma & _
                                " JOIN " & Tables.Matricula & " oM ON cM." & Matricula.Columns.Fk_Aluno & " = oM." & Matricula.Columns.Fk_Aluno & _
                                " JOIN " & Tables.Turma & " oT ON oM." & Matricula.Columns.Fk_Turma & " = oT." & Turma.Columns.Pk_Turma & _
                                " WHERE cT." & Turma.Columns.AnoLectivo & " = 2013 AND oT." & Turma.Columns.AnoLectivo & " = 2012" & _
                                " AND ISNULL(cM." & Matricula.Columns.Fk_EncarregadoEducacao & ", 0) = 0 AND oM." & Matricula.Columns.Fk_EncarregadoEducacao & " > 0",
                               SQL.EmptyParam)
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' For each pair, asks AlunoService for a new guardian key copied from the earlier one and
    ''' stores it on the later enrolment. Enrolments that cannot be loaded, and pairs where the copy
    ''' returns 0, are skipped. The enrolment is logged before it changes and saved with the same
    ''' identifier string used for the log and the copy call.
    ''' </summary>
    Public Sub CopiaEncEdc2012Para2013(user As String, ip As String)

        SyncLock _semaforo

            Dim AS_ As New AlunoService
            Dim log As New LogService(user, ip)

            For Each r As DataRow In DaMatriculasComEncEdc2012ESemEm2013().Rows
                Dim newFk_EncarregadoEducacao As Integer = AS_.Get_NewPKEncEdcCopyingOtherOne(r.Try("FK_EncarregadoEducacao", 0), "40F0A6D5-BCCB-41EB-919C-6AAACB2A1E5C", ip)
                Dim M As New Matricula(r.Try("PK_Matricula", 0))
                If M.IsNew Then Continue For
                If newFk_EncarregadoEducacao = 0 Then Continue For
                log.SetLog("40F0A6D5-BCCB-41EB-919C-6AAACB2A1E5C", M)
                M.Fk_EncarregadoEducacao = newFk_EncarregadoEducacao
                M.Save("40F0A6D5-BCCB-41EB-919C-6AAACB2A1E5C")

            Next

        End SyncLock

    End Sub

#End Region

#Region "Presentes no Sumario"

    ''' <summary>
    ''' Scans summaries dated within periods 1 and 3 of _anoLectivo that have no substituted teacher
    ''' set. A summary needs a signature when no teacher is present, or when the present teachers
    ''' include neither its own teacher nor anyone ProfessorService says teaches that subject in
    ''' that class. With avancarNoPrimeiroCasoEncontrado True, the default, it returns True at the
    ''' first such summary. When PreencheAssinaturasDosSumarios sets the flag False, it records
    ''' summary-to-teacher pairs in sumariosParaAdicionarAssinaturas, finishes the scan and returns
    ''' False.
    ''' </summary>
    Public Function SumariosSemAssinaturas() As Boolean

        Dim _alService As New AnoLectivoService
        ' The Min and Max of the dates returned for periods 1 and 3 bound the scan, and both
        ' queries use the same bounds.
        Dim interval As List(Of Date) = _alService.DaDataMinimaMaximaPeriodos({1, 3}, _anoLectivo)

        ' WHERE shared by both queries. In the presence query it applies through the join to
        ' ProfessorSumario, so both tables cover the same summaries.
        Dim wclause = " WHERE " & ProfessorSumario.DataSumarioColumn.QualifiedName & " BETWEEN @Min AND @Max " & _
                          " AND " & ProfessorSumario.Fk_ProfessorQueFoiSubstituidoColumn.QualifiedName & " = 0"

        Using DT = SQL.Q(BD.EnsinoBasico, _
                         DALENSINOBASICO.DB.Select(ProfessorSumario.Pk_ProfessorSumarioColumn.QualifiedName & " PK",
                                         ProfessorSumario.Fk_ProfessorColumn.QualifiedName & " FK_Professor",
                                         ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " FK_Disciplina",
                                         ProfessorSumario.Fk_TurmaColumn.QualifiedName & " FK_Turma") _
                           .From(ProfessorSumario.Schema).BuildSqlStatement() & _
                           wclause, _
                         SQL.Parameter("Min", interval.Min.Date), {
                            SQL.Parameter("Max", interval.Max.Date)
                         })

            ' Loaded once for the whole range and then filtered in memory per summary, instead of
            ' one query per summary.
            Using ppsDT = SQL.Q(BD.EnsinoBasico,
                                DALENSINOBASICO.DB.Select("DISTINCT " & ProfessorPresenteSumario.Fk_ProfessorSumarioColumn.QualifiedName & " FK_Sumario",
                                               ProfessorPresenteSumario.Fk_ProfessorColumn.QualifiedName & " FK_Professor") _
                                .From(ProfessorPresenteSumario.Schema) _
                                .InnerJoin(ProfessorSumario.Pk_ProfessorSumarioColumn, ProfessorPresenteSumario.Fk_ProfessorSumarioColumn) _
                                .BuildSqlStatement() & _
                                wclause, _
                                SQL.Parameter("Min", interval.Min.Date), {
                                    SQL.Parameter("Max", interval.Max.Date)
                                })

                Dim profService As New ProfessorService

                For Each r As DataRow In DT.Rows

                    Dim sumarioId = r.Try("PK", 0)

                    Dim FK_Professor As Integer = r.Try("FK_Professor", 0)

                    Dim presentesSumario As DataRow() = ppsDT.Select("FK_Sumario = " & sumarioId)

                    If presentesSumario.Length = 0 Then
                        'nenhum dos professores esta assinado

                        If avancarNoPrimeiroCasoEncontrado Then Return True
                        ' Keyed by summary, which appears once in DT, with the summary's own
                        ' teacher as the value to sign in.
                        sumariosParaAdicionarAssinaturas(sumarioId) = FK_Professor

                    Else
                        'há pelo menos um presente

                        Dim r_2 = presentesSumario.Where(Function(x) x.Try("FK_Professor", 0) = FK_Professor)

                        ' The summary's own teacher is already present, so nothing is needed.
                        If r_2.Count > 0 Then
                            'o candidato a professor esta presente
                            Continue For
                        End If

                        'o candidato a presente não esta assinalado como tal
                        'há alguém que devia constar

                        Dim fk_disciplina As Integer = r.Try("FK_Disciplina", 0)
                        Dim fk_turma As Integer = r.Try("FK_Turma", 0)

                        Dim FoundProfessorWhichExecutesTheClass As Boolean = False

                        ' Any present teacher who teaches this subject in this class is enough,
                        ' and the first match ends the search.
                        For Each r2 As DataRow In presentesSumario

                            If profService.VerificaProfTemDisciplina(r2.Try("FK_Professor", 0), fk_turma, fk_disciplina) Then
                                FoundProfessorWhichExecutesTheClass = True
                                Exit For
                            End If

                        Next

                        If FoundProfessorWhichExecutesTheClass = False Then
                            ' não encontramos nenhum dos presentes que dava a disciplina sumariada

                            If avancarNoPrimeiroCasoEncontrado Then Return True
                            'a coisa é para corrigir... mapear os sumarios que temos de corrigir
                            sumariosParaAdicionarAssinaturas(sumarioId) = FK_Professor

                        End If

                    End If

                Next

            End Using

        End Using

        ' Reached when nothing stopped the scan early. In check mode there was nothing to fix; in
        ' collect mode the dictionary holds the findings.
        Return False

    End Function

    ''' <summary>
    ''' Switches SumariosSemAssinaturas between stopping at the first case and collecting all cases.
    ''' PreencheAssinaturasDosSumarios sets it and restores it.
    ''' </summary>
    Private avancarNoPrimeiroCasoEncontrado As Boolean = True

    ''' <summary>
    ''' Filled only in collect mode and Nothing otherwise, so it must be created before
    ''' SumariosSemAssinaturas runs with the flag False.
    ''' </summary>
    Private sumariosParaAdicionarAssinaturas As Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' The order matters: the flag is turned off and the dictionary created, then the scan runs,
    ''' then one ProfessorPresenteSumario is saved per summary with its own teacher, then the flag
    ''' and dictionary are reset. Without the reset, later checks would collect instead of returning
    ''' at the first case.
    ''' </summary>
    Public Sub PreencheAssinaturasDosSumarios()

        avancarNoPrimeiroCasoEncontrado = False
        sumariosParaAdicionarAssinaturas = New Dictionary(Of Integer, Integer)

        SumariosSemAssinaturas()

        For Each mapa In sumariosParaAdicionarAssinaturas
            Dim ppsToadd As New ProfessorPresenteSumario
            ppsToadd.Fk_ProfessorSumario = mapa.Key
            ppsToadd.Fk_Professor = mapa.Value
            ppsToadd.Save(_modifiedby)
        Next

        avancarNoPrimeiroCasoEncontrado = True
        sumariosParaAdicionarAssinaturas = Nothing

    End Sub

#End Region

#Region "Sumarios em Português"

    Public Function SumariosNaLPDeviamEstarEmPortugues() As Boolean
        Return (DaSumariosDeLP().Count > 0)
    End Function

    ''' <summary>
    ''' Lists summaries whose class offers a subject from a non-official course with internal code
    ''' 275, 276 or 277 whose matrix subject is 168, while the summary still uses subject 4. The
    ''' summary's turn must equal the offer's turn or be 0. SubSonic builds the joins and the WHERE
    ''' is appended as text.
    ''' </summary>
    Private Function DaSumariosDeLP() As List(Of Integer)

        Dim innerClause As String = DALENSINOBASICO.DB.Select("DISTINCT " & ProfessorSumario.Columns.Pk_ProfessorSumario & " Pk_ProfessorSumario") _
                                                .From(Curso.Schema) _
                                                .InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn) _
                                                .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                                .InnerJoin(ProfessorSumario.Fk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                                .BuildSqlStatement()

        Using dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _
                         innerClause & _
                         " WHERE " & Curso.Columns.CursoOficial & " = 0" & _
                         " AND " & Curso.Columns.Codigo_Interno & " IN (275, 276, 277)" & _
                         " AND " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = 168" & _
                         " AND " & ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " = 4" & _
                         " AND (" & OfertaTurno.Columns.Pk_OfertaTurno & " = " & ProfessorSumario.Columns.Fk_OfertaTurno & _
                         " OR " & ProfessorSumario.Columns.Fk_OfertaTurno & " = 0)",
                         SQL.EmptyParam)

            Return dt.Distinct("Pk_ProfessorSumario")

        End Using

    End Function

    ''' <summary>
    ''' Moves those summaries to subject 168 and stamps ModifiedBy and ModifiedOn. The key list is
    ''' computed again inside the lock and written into the statement through BuildIN.
    ''' </summary>
    Public Sub ColocaSumariosDeLinguaPortuguesaParaPortugues()

        SyncLock _semaforo

            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                  "UPDATE " & Tables.ProfessorSumario &
                  " SET " & ProfessorSumario.Columns.Fk_Disciplina & " = 168" & _
                  ", " & ProfessorSumario.Columns.ModifiedBy & " = @modifiedby" & _
                  ", " & ProfessorSumario.Columns.ModifiedOn & " = GETDATE()" & _
                  " WHERE " & ProfessorSumario.Columns.Pk_ProfessorSumario & " IN " & UtilService.BuildIN(DaSumariosDeLP(), ""),
                  SQL.Parameter("modifiedby", _modifiedby))

        End SyncLock

    End Sub

#End Region

#Region "Parametros Avaliacao"

    ''' <summary>
    ''' For each level key and internal code in the map, copies parameter rows of subject-4 matrices
    ''' in non-official courses of that level, from the earlier hard-coded year, into the
    ''' subject-168 matrix of the non-official course with that code at the same level. The LEFT
    ''' JOIN with IS NULL copies only into target matrices that have no parameter row yet, so
    ''' running it again adds nothing.
    ''' </summary>
    Public Sub CopiaParametrosLP2011paraPT2012()

        SyncLock _semaforo

            Dim mapaOfertasCurriculares As New Dictionary(Of Integer, Integer)

            mapaOfertasCurriculares(2) = 275
            mapaOfertasCurriculares(3) = 276
            mapaOfertasCurriculares(4) = 277

            ' Example for key 3 and code 276: the old matrix OM of subject 4 in non-official
            ' level-3 course OC joins, through course CC of level 3 and code 276, to its
            ' subject-168 matrix CM. Each earlier-year OP row then yields one new row for CM with
            ' the same area and Parametro.
            Dim insertStatementTemplate = "INSERT INTO {0} ({1}, {2}, {3}, {4}, {15}, {16})" & _
                                          " SELECT 2012, OP.{2}, CM.{5}, OP.{4}, GETDATE(), '{17}'" & _
                                          " FROM {0} OP" & _
                                          " JOIN {6} OM ON OP.{3} = OM.{5}" & _
                                          " JOIN {7} OC ON OM.{8} = OC.{9}" & _
                                          " JOIN {7} CC ON OC.{10} = CC.{10}" & _
                                          " JOIN {6} CM ON CC.{9} = CM.{8}" & _
                                          " LEFT JOIN {0} CP ON CM.{5} = CP.{3}" & _
                                          " WHERE OC.{10} =@pKey AND OM.{11} = 4" & _
                                          " AND OP.{1} = 2011" & _
                                          " AND CC.{12} = @pValue AND CM.{11} = 168" & _
                                          " AND OC.{13} = 0 AND CC.{13} = 0" & _
                                          " AND CP.{14} IS NULL"
            'Formato
            '{0}	-     C_ParametroCurriculoDisciplina
            '{1}	-     AnoLectivoParametro
            '{2}	-     Fk_AreaParametroCurriculoDisciplina
            '{3}	-     Fk_MatrizCurricular
            '{4}	-     Parametro
            '{5}	-     Pk_MatrizCurricular
            '{6}	-     C_MatrizCurricular
            '{7}	-     C_Curso
            '{8}	-     Fk_Curso
            '{9}	-     Pk_Curso
            '{10}	-     Fk_NivelEnsino
            '{11}	-     Fk_Disciplina
            '{12}	-     Codigo_Interno
            '{13}	-     CursoOficial
            '{14}	-     Pk_ParametroCurriculoDisciplina
            '{15}	-     CreatedOn
            '{16}	-     CreatedBy
            '{17}	-     _modifiedby

            For Each mapaOfertaCurricular In mapaOfertasCurriculares
                ' The level key and code go in as parameters; the table and column names are
                ' formatted into the text.
                SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                       String.Format(insertStatementTemplate,
                                     Tables.ParametroCurriculoDisciplina,
                                     ParametroCurriculoDisciplina.Columns.AnoLectivoParametro,
                                     ParametroCurriculoDisciplina.Columns.Fk_AreaParametroCurriculoDisciplina,
                                     ParametroCurriculoDisciplina.Columns.Fk_MatrizCurricular,
                                     ParametroCurriculoDisciplina.Columns.Parametro,
                                     MatrizCurricular.Columns.Pk_MatrizCurricular,
                                     Tables.MatrizCurricular,
                                     Tables.Curso,
                                     MatrizCurricular.Columns.Fk_Curso,
                                     Curso.Columns.Pk_Curso,
                                     Curso.Columns.Fk_NivelEnsino,
                                     MatrizCurricular.Columns.Fk_Disciplina,
                                     Curso.Columns.Codigo_Interno,
                                     Curso.Columns.CursoOficial,
                                     ParametroCurriculoDisciplina.Columns.Pk_ParametroCurriculoDisciplina,
                                     ParametroCurriculoDisciplina.Columns.CreatedOn,
                                     ParametroCurriculoDisciplina.Columns.CreatedBy,
                                     _modifiedby),
                       60,
                       {SQL.Parameter("pKey", mapaOfertaCurricular.Key),
                        SQL.Parameter("pValue", mapaOfertaCurricular.Value)}.ToList())
            Next


        End SyncLock


    End Sub

#End Region

#Region "Sumários com um mesmo caracter repetido mais do que x vezes seguidas"

    ''' <summary>
    ''' Returns summaries of the given year, keyed by summary key, for which
    ''' UtilService.CharItIsRepetingX called with x reports a repeated character. The helper is
    ''' given # as its value for no hit, so any other returned character marks the summary.
    ''' </summary>
    Public Function SumariosComUmCaracterRepetidoMaisDoQueXVezesSeguidas(anoLectivo As Integer, x As Integer) As Dictionary(Of Integer, String)

        Using dt As DataTable = DALENSINOBASICO.DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario & " PK",
                                                          ProfessorSumario.Columns.DescricaoSumario & " Sumario") _
                                                   .From(ProfessorSumario.Schema) _
                                                   .InnerJoin(Turma.Pk_TurmaColumn, ProfessorSumario.Fk_TurmaColumn) _
                                                   .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                                   .ExecuteDataSet.Tables(0)

            Dim toReturn As New Dictionary(Of Integer, String)
            Dim util As New UtilService

            For Each dr As DataRow In dt.Rows

                Dim pk = dr.Try("PK", 0)
                Dim sumario = dr.Try(Of String)("Sumario", "")
                Dim x_ As Char = util.CharItIsRepetingX(sumario, x, "#"c)

                If x_ = "#"c Then Continue For
                toReturn(pk) = sumario

            Next

            Return toReturn
        End Using
    End Function

#End Region

#Region "Registos Repetidos no Horário"

    Public Function RegistosRepetidosNoHorario() As Boolean
        Return (DaPKsHorarioRegistosRepetidos().Count > 0)
    End Function

    ''' <summary>
    ''' Finds timetable rows that agree on eleven fields (day, start, end, support group, activity,
    ''' subject, option group, teacher, subject type, class and turn number). Only rows between the
    ''' first period start and the third period end of _anoLectivo are read. It returns the keys of
    ''' every copy but the first, using a filter expression built for each row and run against the
    ''' loaded table.
    ''' </summary>
    Private Function DaPKsHorarioRegistosRepetidos() As List(Of Integer)

        Dim pks As New List(Of Integer)

        Dim compareFields As New List(Of Tuple(Of Type, String))
        compareFields.Add(Tuple.Create(GetType(Date), DALIDENT.Horario.Columns.Dia))
        compareFields.Add(Tuple.Create(GetType(String), DALIDENT.Horario.Columns.HoraInicio))
        compareFields.Add(Tuple.Create(GetType(String), DALIDENT.Horario.Columns.HoraTermo))
        compareFields.Add(Tuple.Create(GetType(String), DALIDENT.Horario.Columns.GrupoApoio))
        compareFields.Add(Tuple.Create(GetType(Int32), DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva))
        compareFields.Add(Tuple.Create(GetType(Int32), DALIDENT.Horario.Columns.Fk_Disciplina))
        compareFields.Add(Tuple.Create(GetType(Int32), DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar))
        compareFields.Add(Tuple.Create(GetType(Int32), DALIDENT.Horario.Columns.Fk_Professor))
        compareFields.Add(Tuple.Create(GetType(Int32), DALIDENT.Horario.Columns.Fk_TipoDisciplina))
        compareFields.Add(Tuple.Create(GetType(Int32), DALIDENT.Horario.Columns.Fk_Turma))
        compareFields.Add(Tuple.Create(GetType(Int32), DALIDENT.Horario.Columns.NumeroTurno))

        ' Each field type gets its own literal template for the expression and its own default for
        ' values that Try cannot read.
        Dim type_Template As New Dictionary(Of Type, String)
        type_Template(GetType(Date)) = "'#{0}#'"
        type_Template(GetType(String)) = "'{0}'"
        type_Template(GetType(Int32)) = "{0}"

        Dim type_Default As New Dictionary(Of Type, Object)
        type_Default(GetType(Date)) = New DateTime(1900, 1, 1)
        type_Default(GetType(String)) = "''"
        type_Default(GetType(Int32)) = 0

        Dim _alService As New AnoLectivoService
        Dim _UTILService As New UtilService

        ' The active year record supplies the first period start and third period end that bound
        ' the timetable read.
        Dim _activeYear As DALIDENT.AnoLectivo = _alService.Get_AnoLectivo(_anoLectivo)

        Using DT = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident,
                         DALIDENT.DB.Select().From(DALIDENT.Horario.Schema).BuildSqlStatement() & _
                         " WHERE " & _UTILService.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "@P1DataInicio", "@P3DataFim"),
                         SQL.Parameter("P1DataInicio", _activeYear.P1DataInicio.Date),
                         {
                           SQL.Parameter("P3DataFim", _activeYear.P3DataFim.Date)
                         }
                         )
            ' Called on the loaded table before any expression is built from its rows.
            DT.UnNullify()

            Dim alreadySeen As New List(Of String)

            For Each row As DataRow In DT.Rows

                Dim uniqueExpression As String = String.Join(" AND ", compareFields.Select(Function(x) x.Item2 & " = " & FormatWith(type_Template(x.Item1), row.Try(Of Object)(x.Item2, type_Default(x.Item1)))))

                ' alreadySeen stops a group from being listed once per member. Example: for
                ' identical rows P, Q and R, P's expression selects all three and adds the keys of
                ' the second and third. Q and R build the same expression and are skipped, so each
                ' extra key is added once.
                If alreadySeen.Contains(uniqueExpression) Then
                    Continue For
                End If

                Dim selection = DT.Select(uniqueExpression)

                ' A unique row selects only itself and is ignored, and its expression is not
                ' stored.
                If selection.Length < 2 Then
                    Continue For
                End If

                For i As Integer = 1 To selection.Length - 1
                    pks.Add(selection(i).Try(DALIDENT.Horario.Columns.Pk_Horario, 0))
                Next
                alreadySeen.Add(uniqueExpression)

            Next

        End Using
        Return pks
    End Function

    ''' <summary>
    ''' Deletes the duplicate timetable keys in chunks of 2000 through the DALIDENT provider,
    ''' without logging.
    ''' </summary>
    Public Sub EliminaRegistosDuplicadosNoHorario()

        SyncLock _semaforo
            Dim util As New UtilService
            For Each pks As List(Of Integer) In util.GetSplittedList(DaPKsHorarioRegistosRepetidos(), 2000)
                DALIDENT.DB.Delete().From(DALIDENT.Horario.Schema).Where(DALIDENT.Horario.Columns.Pk_Horario).In(pks).Execute()
            Next

        End SyncLock

    End Sub

#End Region

#Region "Sumarios Repetidos"

    ''' <summary>
    ''' Checks with the summary text included in the comparison. The next function leaves the text
    ''' out, so it matches as many rows or more.
    ''' </summary>
    Public Function VerificarExistenciaSumariosRepetidos() As Boolean

        Dim lista As List(Of Integer) = ListarPKsSumariosRepetidos(True)

        Return (lista.Count > 0)
    End Function

    Public Function VerificarExistenciaSumariosRepetidosExcuindoTexto() As Boolean

        Dim lista As List(Of Integer) = ListarPKsSumariosRepetidos(False)

        Return (lista.Count > 0)
    End Function


    ''' <summary>
    ''' Returns keys of repeated summaries dated within periods 1 to 3, keeping the most recently
    ''' modified row of each group. Grouping uses nine columns, plus the text cast to VARCHAR(8000)
    ''' when incluiDescricao is True. Two passes run, and each group is read again ordered by
    ''' ModifiedOn descending with all but the first row listed. Example: three copies give two
    ''' keys.
    ''' </summary>
    Private Function ListarPKsSumariosRepetidos(incluiDescricao As Boolean) As List(Of Integer)

        Dim _alService As New AnoLectivoService
        Dim u As New UtilService
        Dim interval As List(Of Date) = _alService.DaDataMinimaMaximaPeriodos({1, 2, 3}, _anoLectivo)

        Dim pks As New List(Of Integer)

        Dim groupFields As List(Of String) = {ProfessorSumario.Columns.Fk_Professor, ProfessorSumario.Columns.DataSumario, ProfessorSumario.Columns.Fk_Turma, ProfessorSumario.Columns.Fk_Disciplina, ProfessorSumario.Columns.Fk_OfertaTurno, ProfessorSumario.Columns.HoraInicio, ProfessorSumario.Columns.HoraTermo, ProfessorSumario.Columns.SumarioAulasConjuntas, ProfessorSumario.Columns.Fk_OfertaTurnoDiscSubstituida}.ToList()
        If incluiDescricao Then
            ' The cast compares only the first 8000 characters of the text.
            groupFields.Add("CAST(" & ProfessorSumario.Columns.DescricaoSumario & " AS VARCHAR(8000))")
        End If

        ' i = 0 covers summaries with no joint-class value (NULL or empty) and i = 1 the rest;
        ' conjunto picks the matching filter.
        For i = 0 To 1

            Dim conjunto = i = 1

            Using dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _
                           "SELECT " & ProfessorSumario.Columns.Fk_Professor & " FK_Professor, " & ProfessorSumario.Columns.DataSumario & " Data," &
                           " " & ProfessorSumario.Columns.Fk_Turma & " FK_Turma," &
                           " " & ProfessorSumario.Columns.Fk_Disciplina & " FK_Disciplina," &
                           " " & ProfessorSumario.Columns.Fk_OfertaTurno & " FK_OfertaTurno," &
                           " " & ProfessorSumario.Columns.HoraInicio & " HoraInicio," &
                           " " & ProfessorSumario.Columns.HoraTermo & " HoraTermo," &
                           " " & ProfessorSumario.Columns.SumarioAulasConjuntas & " Conjunto," &
                           " " & ProfessorSumario.Columns.Fk_OfertaTurnoDiscSubstituida & " FK_OfertaTurnoSubstituida" &
                           " FROM " & Tables.ProfessorSumario &
                           " WHERE ISNULL(" & ProfessorSumario.Columns.SumarioAulasConjuntas & ", '') " & If(conjunto, " <> ", " = ") & " '' AND " &
                           u.SQLIsBetweenParam(ProfessorSumario.Columns.DataSumario, "@Min", "@Max") &
                           " GROUP BY " & String.Join(", ", groupFields) &
                           " HAVING " & String.Join(" AND ", groupFields.Select(Function(x) FormatWith("COUNT({0}) > 1", x))),
                           SQL.Parameter("Min", interval.Min.Date), {
                              SQL.Parameter("Max", interval.Max.Date)
                           })

                For Each row As DataRow In dt.Rows
                    ' The second read compares the joint-class value through ISNULL, matching the
                    ' pass's filter, and compares the date with SQLDateEqual.
                    Using dt2 = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                   "SELECT " & ProfessorSumario.Columns.Pk_ProfessorSumario & " PK_ProfessorSumario" & _
                                   " FROM " & Tables.ProfessorSumario & _
                                   " WHERE " & ProfessorSumario.Columns.Fk_Professor & " = @FK_Professor " & _
                                   " AND " & u.SQLDateEqual(ProfessorSumario.Columns.DataSumario, "@Data") & _
                                    " AND " & ProfessorSumario.Columns.Fk_Turma & " = @FK_Turma " & _
                                    " AND " & ProfessorSumario.Columns.Fk_Disciplina & " = @FK_Disciplina " & _
                                    " AND " & ProfessorSumario.Columns.Fk_OfertaTurno & " = @FK_OfertaTurno " & _
                                    " AND " & ProfessorSumario.Columns.HoraInicio & " = @HoraInicio " & _
                                    " AND " & ProfessorSumario.Columns.HoraTermo & " = @HoraTermo " & _
                                    " AND ISNULL(" & ProfessorSumario.Columns.SumarioAulasConjuntas & ", '') = @Conjunto " & _
                                    " AND " & ProfessorSumario.Columns.Fk_OfertaTurnoDiscSubstituida & " = @FK_OfertaTurnoSubstituida " & _
                                    " ORDER BY " & ProfessorSumario.Columns.ModifiedOn & " DESC",
                                   SQL.Parameter("FK_Professor", row.Try("FK_Professor", 0)),
                                   {
                                     SQL.Parameter("Data", CDate(row("Data")).Date),
                                     SQL.Parameter("FK_Turma", row.Try("FK_Turma", 0)),
                                     SQL.Parameter("FK_Disciplina", row.Try("FK_Disciplina", 0)),
                                     SQL.Parameter("FK_OfertaTurno", row.Try("FK_OfertaTurno", 0)),
                                     SQL.Parameter("HoraInicio", row.Try("HoraInicio")),
                                     SQL.Parameter("HoraTermo", row.Try("HoraTermo")),
                                     SQL.Parameter("Conjunto", row.Try("Conjunto")),
                                     SQL.Parameter("FK_OfertaTurnoSubstituida", row.Try("FK_OfertaTurnoSubstituida", 0))
                                   })

                        ' Index 0, the most recently modified row, stays.
                        For count As Integer = 1 To dt2.Rows.Count - 1

                            pks.Add(CInt(dt2.Rows(count)("PK_ProfessorSumario")))

                        Next

                    End Using
                Next
            End Using

        Next


        Return pks

    End Function

    ''' <summary>
    ''' For each listed key, copies the summary into SumarioApagado with a link back to its key and
    ''' saves it, then deletes the summary and its presence rows. The archive copy is saved before
    ''' the deletes, so the data is kept.
    ''' </summary>
    Public Sub ApagarSumariosRepetidos(incluiDescricao As Boolean)

        SyncLock _semaforo

            Dim u As New UtilService

            For Each pk As Integer In ListarPKsSumariosRepetidos(incluiDescricao)
                Dim pS As New ProfessorSumario(pk)
                Dim sA As New SumarioApagado
                u.CopySubSonicTablesData(Of ProfessorSumario, SumarioApagado)(pS, sA)
                sA.Fk_ProfessorSumario = pk

                sA.Save(_modifiedby)

                ProfessorSumario.Delete(pk)
                ProfessorPresenteSumario.Delete(ProfessorPresenteSumario.Columns.Fk_ProfessorSumario, pk)
            Next

        End SyncLock

    End Sub

    ''' <summary>
    ''' Builds a report of summaries that share one timetable cell. It first adds exact repeats on
    ''' eight fields, in the same two passes as ListarPKsSumariosRepetidos. It then adds cells with
    ''' three or more summaries, cells with two where one covers the whole class, and cells with two
    ''' from different teachers. Keys from the exact pass and the three-or-more step go into
    ''' sumariosJaAdicionados and are left out of later queries through NOT IN.
    ''' </summary>
    Public Function GerarTabelaSumariosNaMesmaCelulaComTextosDiferentes() As DataTable

        Dim result As New DataTable
        result.Columns.Add("Data", GetType(String))
        result.Columns.Add("Inicio", GetType(String))
        result.Columns.Add("Termo", GetType(String))
        result.Columns.Add("Professor", GetType(String))
        result.Columns.Add("Ano", GetType(String))
        result.Columns.Add("Turma", GetType(String))
        result.Columns.Add("Disciplina", GetType(String))
        result.Columns.Add("Turno", GetType(String))
        result.Columns.Add("Sumario", GetType(String))
        result.AcceptChanges()

        Dim _alService As New AnoLectivoService
        Dim u As New UtilService

        Dim interval As List(Of Date) = _alService.DaDataMinimaMaximaPeriodos({1, 2, 3}, _anoLectivo)
        Dim sumariosJaAdicionados As New List(Of Integer)

        Dim groupFields() As String = {ProfessorSumario.Columns.Fk_Professor, ProfessorSumario.Columns.DataSumario, ProfessorSumario.Columns.Fk_Turma, ProfessorSumario.Columns.Fk_Disciplina, ProfessorSumario.Columns.Fk_OfertaTurno, ProfessorSumario.Columns.HoraInicio, ProfessorSumario.Columns.HoraTermo, ProfessorSumario.Columns.SumarioAulasConjuntas}

        For i = 0 To 1

            Dim conjunto As Boolean = i = 1

            Using dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _
                           "SELECT " & ProfessorSumario.Columns.Fk_Professor & " FK_Professor, " & ProfessorSumario.Columns.DataSumario & " Data," &
                           " " & ProfessorSumario.Columns.Fk_Turma & " FK_Turma," &
                           " " & ProfessorSumario.Columns.Fk_Disciplina & " FK_Disciplina," &
                           " " & ProfessorSumario.Columns.Fk_OfertaTurno & " FK_OfertaTurno," &
                           " " & ProfessorSumario.Columns.HoraInicio & " HoraInicio," &
                           " " & ProfessorSumario.Columns.HoraTermo & " HoraTermo," &
                           " " & ProfessorSumario.Columns.SumarioAulasConjuntas & " Conjunto" &
                           " FROM " & Tables.ProfessorSumario &
                           " WHERE ISNULL(" & ProfessorSumario.Columns.SumarioAulasConjuntas & ", '') " & If(conjunto, " <> ", " = ") & " '' AND " &
                           u.SQLIsBetweenParam(ProfessorSumario.Columns.DataSumario, "@Min", "@Max") &
                           " GROUP BY " & String.Join(", ", groupFields) &
                           " HAVING " & String.Join(" AND ", groupFields.Select(Function(x) FormatWith("COUNT({0}) > 1", x))),
                           SQL.Parameter("Min", interval.Min.Date), {
                              SQL.Parameter("Max", interval.Max.Date)
                           })

                For Each row As DataRow In dt.Rows

                    ' Details are read with the turn and joint filters on, so only the repeated
                    ' rows come back.
                    Using dt2 = DetalhesParaRelatorioSumarios(row.Try("FK_Professor", 0), row("Data"), row.Try("FK_Turma", 0), row.Try("FK_Disciplina", 0), row.Try("FK_OfertaTurno", 0), row.Try("HoraInicio"), row.Try("HoraTermo"), row.Try("Conjunto"), True, True)

                        For Each pRow As DataRow In dt2.Rows
                            Dim sigla As String = New DALIDENT.NomeAnoEscolar(pRow.Try("FK_Ano", 0)).NomeAbreviadoParaTurma
                            Dim NomeProfessor As String = (New DALIDENT.Professor(pRow.Try("FK_Professor", 0))).Nome

                            sumariosJaAdicionados.Add(pRow.Try("PK", 0))

                            ' Teacher and school-year names are loaded from DALIDENT for each row,
                            ' and the date is shown as dd-MM-yyyy.
                            result.Rows.Add(CDate(pRow("Data")).ToString("dd-MM-yyyy"), pRow.Try("HoraInicio"), pRow.Try("HoraTermo"), NomeProfessor, sigla, pRow.Try("Designacao"), pRow.Try("NomeExtenso"), pRow.Try("Turno"), pRow.Try("DescricaoSumario"))

                        Next

                    End Using

                Next
            End Using
        Next

        ' Order matters: each call sees the keys added by the steps before it.
        ListarSumariosComPossiveisRepeticoes(result, sumariosJaAdicionados, interval.Min, interval.Max)

        ListarSumariosRepetidosComTodosTurnosEMaisAlgum(result, sumariosJaAdicionados, interval.Min, interval.Max)

        ListarSumariosRepetidosIgnorandoProfessor(result, sumariosJaAdicionados, interval.Min, interval.Max)

        Return result

    End Function

    ''' <summary>
    ''' Returns the detail rows for one cell: date, its day, month and year parts, times, teacher,
    ''' subject, class, turn and text. Turn shows TT when the summary has no matching OfertaTurno.
    ''' The turn and joint filters are added only when their flags are True, and the teacher filter
    ''' only when pkProfessor is above 0. All parameters are passed whether used or not.
    ''' </summary>
    Private Function DetalhesParaRelatorioSumarios(pkProfessor As Integer, data As Date, pkTurma As Integer, ByVal pkDisciplina As Integer, pkOfertaTurno As Integer, ByVal horaInicio As String, ByVal horaTermo As String, ByVal conjunto As String, ByVal filtrarturno As Boolean, ByVal filtrarconjunto As Boolean) As DataTable

        Dim query As String = "SELECT " & ProfessorSumario.Columns.Pk_ProfessorSumario & " PK, " & ProfessorSumario.Columns.DataSumario & " Data, DAY(" & ProfessorSumario.Columns.DataSumario & ") Dia, MONTH(" & ProfessorSumario.Columns.DataSumario & ") Mes, YEAR(" & ProfessorSumario.Columns.DataSumario & ") Ano, " & ProfessorSumario.Columns.HoraInicio & " HoraInicio, " & ProfessorSumario.Columns.HoraTermo & " HoraTermo, " & ProfessorSumario.Columns.Fk_Professor & " FK_Professor, " & Disciplina.Columns.NomeExtenso & " NomeExtenso," & Disciplina.Columns.Pk_Disciplina & " FK_Disciplina, " & Turma.Columns.Fk_Ano & " FK_Ano, " & Turma.Columns.Pk_Turma & " FK_Turma, " & Turma.Columns.Designacao & " Designacao, " & ProfessorSumario.Columns.Fk_OfertaTurno & " FK_OfertaTurno, " &
                                                "CASE WHEN (" & OfertaTurno.Columns.Numero & " IS NULL) THEN 'TT' " &
                                                "ELSE CAST(" & OfertaTurno.Columns.Numero & " AS VARCHAR(5)) " &
                                                "END Turno, " & ProfessorSumario.Columns.DescricaoSumario & " DescricaoSumario" &
                                                " FROM " & Tables.ProfessorSumario &
                                                " JOIN " & Tables.Turma & " ON " & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " = " & Turma.Pk_TurmaColumn.QualifiedName &
                                                " JOIN " & Tables.Disciplina & " ON " & ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " = " & Disciplina.Pk_DisciplinaColumn.QualifiedName &
                                                " LEFT JOIN " & Tables.OfertaTurno & " ON " & ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName &
                                                " WHERE " & New UtilService().SQLDateEqual(ProfessorSumario.Columns.DataSumario, "@data") & _
                                                 " AND " & ProfessorSumario.Columns.Fk_Turma & " = @pkTurma " & _
                                                 " AND " & ProfessorSumario.Columns.Fk_Disciplina & " = @pkDisciplina " & _
                                                 " AND " & ProfessorSumario.Columns.HoraInicio & " = @horaInicio " & _
                                                 " AND " & ProfessorSumario.Columns.HoraTermo & " = @horaTermo "

        If filtrarturno Then
            query &= " AND " & ProfessorSumario.Columns.Fk_OfertaTurno & " = @pkOfertaTurno "
        End If

        If filtrarconjunto Then
            query &= " AND ISNULL(" & ProfessorSumario.Columns.SumarioAulasConjuntas & ", '') = @conjunto "
        End If

        If pkProfessor > 0 Then
            query &= " AND " & ProfessorSumario.Columns.Fk_Professor & " = @pkProfessor "
        End If

        Return SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("data", data.Date), {SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("pkDisciplina", pkDisciplina), SQL.Parameter("horaInicio", horaInicio), SQL.Parameter("horaTermo", horaTermo), SQL.Parameter("pkOfertaTurno", pkOfertaTurno), SQL.Parameter("conjunto", conjunto), SQL.Parameter("pkProfessor", pkProfessor)})

    End Function

    ''' <summary>
    ''' Finds cells, regardless of turn, where teacher, date, class, subject and times match and the
    ''' count of Fk_OfertaTurno is three or more, leaving out keys already reported. Every row of
    ''' such a cell is added to the report, and its key to sumariosJaAdicionados.
    ''' </summary>
    Private Sub ListarSumariosComPossiveisRepeticoes(ByRef result As DataTable, ByRef sumariosJaAdicionados As List(Of Integer), inicio As Date, termo As Date)

        Dim u As New UtilService

        Dim groupFields() As String = {ProfessorSumario.Columns.Fk_Professor, ProfessorSumario.Columns.DataSumario, ProfessorSumario.Columns.Fk_Turma, ProfessorSumario.Columns.Fk_Disciplina, ProfessorSumario.Columns.HoraInicio, ProfessorSumario.Columns.HoraTermo}

        Using dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _
                       "SELECT " & ProfessorSumario.Columns.Fk_Professor & " FK_Professor, " & ProfessorSumario.Columns.DataSumario & " Data," &
                       " " & ProfessorSumario.Columns.Fk_Turma & " FK_Turma," &
                       " " & ProfessorSumario.Columns.Fk_Disciplina & " FK_Disciplina," &
                       " " & ProfessorSumario.Columns.HoraInicio & " HoraInicio," &
                       " " & ProfessorSumario.Columns.HoraTermo & " HoraTermo " &
                       " FROM " & Tables.ProfessorSumario &
                       " WHERE " & u.SQLIsBetweenParam(ProfessorSumario.Columns.DataSumario, "@inicio", "@termo") &
                         " AND " & ProfessorSumario.Columns.Pk_ProfessorSumario & " NOT IN " & UtilService.BuildIN(sumariosJaAdicionados, "") &
                       " GROUP BY " & String.Join(", ", groupFields) &
                       " HAVING COUNT(" & ProfessorSumario.Columns.Fk_OfertaTurno & ") >= 3" &
                         " AND " & String.Join(" AND ", groupFields.Select(Function(x) FormatWith("COUNT({0}) > 1", x))),
                       SQL.Parameter("inicio", inicio.Date), {
                          SQL.Parameter("termo", termo.Date)
                       })

            For Each row As DataRow In dt.Rows

                Using dt2 = DetalhesParaRelatorioSumarios(row.Try("FK_Professor", 0), row("Data"), row.Try("FK_Turma", 0), row.Try("FK_Disciplina", 0), 0, row.Try("HoraInicio"), row.Try("HoraTermo"), "", False, False)

                    For Each pRow As DataRow In dt2.Rows
                        Dim sigla As String = New DALIDENT.NomeAnoEscolar(pRow.Try("FK_Ano", 0)).NomeAbreviadoParaTurma
                        Dim NomeProfessor As String = (New DALIDENT.Professor(pRow.Try("FK_Professor", 0))).Nome
                        Dim data_ = CDate(pRow("Data"))

                        sumariosJaAdicionados.Add(pRow.Try("PK", 0))

                        result.Rows.Add(data_.ToString("dd-MM-yyyy"), pRow.Try("HoraInicio"), pRow.Try("HoraTermo"), NomeProfessor, sigla, pRow.Try("Designacao"), pRow.Try("NomeExtenso"), pRow.Try("Turno"), pRow.Try("DescricaoSumario"))

                    Next

                End Using

            Next
        End Using
    End Sub

    ''' <summary>
    ''' Finds cells with exactly two counted turn values for the same teacher. A row is reported
    ''' only when another row of the cell has FK_OfertaTurno 0. Example: PK 5 with turn 0 and PK 6
    ''' with turn 12. For 5 the other row has 12, so 5 is skipped; for 6 the other row has 0, so 6
    ''' is reported. No keys are added to sumariosJaAdicionados here.
    ''' </summary>
    Private Sub ListarSumariosRepetidosComTodosTurnosEMaisAlgum(ByRef result As DataTable, sumariosJaAdicionados As List(Of Integer), inicio As Date, termo As Date)

        Dim u As New UtilService

        Dim groupFields() As String = {ProfessorSumario.Columns.Fk_Professor, ProfessorSumario.Columns.DataSumario, ProfessorSumario.Columns.Fk_Turma, ProfessorSumario.Columns.Fk_Disciplina, ProfessorSumario.Columns.HoraInicio, ProfessorSumario.Columns.HoraTermo}

        Using dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _
                       "SELECT " & ProfessorSumario.Columns.Fk_Professor & " FK_Professor, " & ProfessorSumario.Columns.DataSumario & " Data," &
                       " " & ProfessorSumario.Columns.Fk_Turma & " FK_Turma," &
                       " " & ProfessorSumario.Columns.Fk_Disciplina & " FK_Disciplina," &
                       " " & ProfessorSumario.Columns.HoraInicio & " HoraInicio," &
                       " " & ProfessorSumario.Columns.HoraTermo & " HoraTermo " &
                       " FROM " & Tables.ProfessorSumario &
                       " WHERE " & u.SQLIsBetweenParam(ProfessorSumario.Columns.DataSumario, "@inicio", "@termo") &
                         " AND " & ProfessorSumario.Columns.Pk_ProfessorSumario & " NOT IN " & UtilService.BuildIN(sumariosJaAdicionados, "") &
                       " GROUP BY " & String.Join(", ", groupFields) &
                       " HAVING COUNT(" & ProfessorSumario.Columns.Fk_OfertaTurno & ") = 2" &
                         " AND " & String.Join(" AND ", groupFields.Select(Function(x) FormatWith("COUNT({0}) > 1", x))),
                       SQL.Parameter("inicio", inicio.Date), {
                          SQL.Parameter("termo", termo.Date)
                       })

            For Each row As DataRow In dt.Rows

                Using dt2 = DetalhesParaRelatorioSumarios(row.Try("FK_Professor", 0), row("Data"), row.Try("FK_Turma", 0), row.Try("FK_Disciplina", 0), 0, row.Try("HoraInicio"), row.Try("HoraTermo"), "", False, False)

                    For Each r As DataRow In dt2.Rows

                        Dim dateOfIt = CDate(r("Data"))

                        ' Dia, Mes and Ano come from the detail query and let the date be matched
                        ' by its parts in the in-memory filter.
                        Dim ds = dt2.Select(String.Join(" AND ",
                                                        {
                                                            "PK <> " & r.Try("PK", 0),
                                                            "Dia = " & dateOfIt.Day,
                                                            "Mes = " & dateOfIt.Month,
                                                            "Ano = " & dateOfIt.Year,
                                                            "HoraInicio = '" & r.Try("HoraInicio") & "'",
                                                            "HoraTermo = '" & r.Try("HoraTermo") & "'",
                                                            "FK_Professor = " & r.Try("FK_Professor", 0),
                                                            "FK_Turma = " & r.Try("FK_Turma", 0),
                                                            "FK_Disciplina = " & r.Try("FK_Disciplina", 0),
                                                            "FK_OfertaTurno = 0"
                                                        }.ToList()))

                        If ds.Length = 0 Then
                            Continue For
                        End If

                        Dim sigla As String = New DALIDENT.NomeAnoEscolar(r.Try("FK_Ano", 0)).NomeAbreviadoParaTurma
                        Dim NomeProfessor As String = (New DALIDENT.Professor(r.Try("FK_Professor", 0))).Nome


                        result.Rows.Add(dateOfIt.ToString("dd-MM-yyyy"), r.Try("HoraInicio"), r.Try("HoraTermo"), NomeProfessor, sigla, r.Try("Designacao"), r.Try("NomeExtenso"), r.Try("Turno"), r.Try("DescricaoSumario"))

                    Next

                End Using

            Next
        End Using
    End Sub

    ''' <summary>
    ''' Same test as the previous step, but the cell ignores the teacher. Grouping omits
    ''' Fk_Professor and the details are read with pkProfessor 0, so different teachers summarising
    ''' the same class and subject at the same time are caught.
    ''' </summary>
    Private Sub ListarSumariosRepetidosIgnorandoProfessor(ByRef result As DataTable, sumariosJaAdicionados As List(Of Integer), inicio As Date, termo As Date)

        Dim u As New UtilService

        Dim groupFields() As String = {ProfessorSumario.Columns.DataSumario, ProfessorSumario.Columns.Fk_Turma, ProfessorSumario.Columns.Fk_Disciplina, ProfessorSumario.Columns.HoraInicio, ProfessorSumario.Columns.HoraTermo}
        'casos em que o professor é diferente, mas a data é a mesma

        Using dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _
                       "SELECT " & ProfessorSumario.Columns.DataSumario & " Data," &
                       " " & ProfessorSumario.Columns.Fk_Turma & " FK_Turma," &
                       " " & ProfessorSumario.Columns.Fk_Disciplina & " FK_Disciplina," &
                       " " & ProfessorSumario.Columns.HoraInicio & " HoraInicio," &
                       " " & ProfessorSumario.Columns.HoraTermo & " HoraTermo " &
                       " FROM " & Tables.ProfessorSumario &
                       " WHERE " & u.SQLIsBetweenParam(ProfessorSumario.Columns.DataSumario, "@inicio", "@termo") &
                         " AND " & ProfessorSumario.Columns.Pk_ProfessorSumario & " NOT IN " & UtilService.BuildIN(sumariosJaAdicionados, "") &
                       " GROUP BY " & String.Join(", ", groupFields) &
                       " HAVING COUNT(" & ProfessorSumario.Columns.Fk_OfertaTurno & ") = 2" &
                         " AND " & String.Join(" AND ", groupFields.Select(Function(x) FormatWith("COUNT({0}) > 1", x))),
                       SQL.Parameter("inicio", inicio.Date), {
                          SQL.Parameter("termo", termo.Date)
                       })

            For Each row As DataRow In dt.Rows

                Using dt2 = DetalhesParaRelatorioSumarios(0, CDate(row("Data")), row.Try("FK_Turma", 0), row.Try("FK_Disciplina", 0), 0, row.Try("HoraInicio"), row.Try("HoraTermo"), "", False, False)

                    For Each r As DataRow In dt2.Rows

                        Dim dateOfIt = CDate(r("Data"))

                        Dim ds = dt2.Select(String.Join(" AND ",
                                                        {
                                                            "PK <> " & r.Try("PK", 0),
                                                            "Dia = " & dateOfIt.Day,
                                                            "Mes = " & dateOfIt.Month,
                                                            "Ano = " & dateOfIt.Year,
                                                            "HoraInicio = '" & r.Try("HoraInicio") & "'",
                                                            "HoraTermo = '" & r.Try("HoraTermo") & "'",
                                                            "FK_Turma = " & r.Try("FK_Turma", 0),
                                                            "FK_Disciplina = " & r.Try("FK_Disciplina", 0),
                                                            "FK_OfertaTurno = 0"
                                                        }.ToList()))

                        If ds.Length = 0 Then
                            Continue For
                        End If

                        Dim sigla As String = New DALIDENT.NomeAnoEscolar(r.Try("FK_Ano", 0)).NomeAbreviadoParaTurma
                        Dim NomeProfessor As String = (New DALIDENT.Professor(r.Try("FK_Professor", 0))).Nome

                        result.Rows.Add(dateOfIt.ToString("dd-MM-yyyy"), r.Try("HoraInicio"), r.Try("HoraTermo"), NomeProfessor, sigla, r.Try("Designacao"), r.Try("NomeExtenso"), r.Try("Turno"), r.Try("DescricaoSumario"))

                    Next

                End Using

            Next
        End Using

    End Sub

#End Region

#Region "RegistosAvaliacoesParametros"

    Public Function VerificarRegistosAvaliacoesParametrosRepetidos() As Boolean
        Return (ListarPKsRegistosAvaliacoesParametrosRepetidosPossiveisEliminar().Count > 0)
    End Function

    ''' <summary>
    ''' Groups the year's synthesis rows by parameter, period and grade row. Groups of two or more
    ''' are read again ordered by ModifiedOn descending, and all but the most recent row are listed.
    ''' </summary>
    Private Function ListarPKsRegistosAvaliacoesParametrosRepetidosPossiveisEliminar() As List(Of Integer)

        Dim lista As New List(Of Integer)

        Using dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _
                         "SELECT " & ProfessorSintesesAvaliacao.Fk_ParametroCurriculoDisciplinaColumn.QualifiedName & " FK_ParametroCurriculoDisciplina, " & ProfessorSintesesAvaliacao.PeriodoColumn.QualifiedName & " Periodo, " & ProfessorSintesesAvaliacao.Fk_LinhaMatriculaNotaColumn.QualifiedName & " FK_LinhaMatriculaNota" &
                          " FROM " & Tables.ProfessorSintesesAvaliacao &
                          " JOIN " & Tables.LinhaMatriculaNota & " ON " & ProfessorSintesesAvaliacao.Fk_LinhaMatriculaNotaColumn.QualifiedName & " = " & LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn.QualifiedName &
                          " JOIN " & Tables.LinhaMatricula & " ON " & LinhaMatriculaNota.Fk_LinhaMatriculaColumn.QualifiedName & " = " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName &
                          " JOIN " & Tables.Matricula & " ON " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " = " & Matricula.Pk_MatriculaColumn.QualifiedName &
                          " JOIN " & Tables.Turma & " ON " & Matricula.Fk_TurmaColumn.QualifiedName & " = " & Turma.Pk_TurmaColumn.QualifiedName &
                          " WHERE " & Turma.AnoLectivoColumn.QualifiedName & " = @anoLectivo " &
                          " GROUP BY " & ProfessorSintesesAvaliacao.Fk_ParametroCurriculoDisciplinaColumn.QualifiedName & ", " & ProfessorSintesesAvaliacao.PeriodoColumn.QualifiedName & ", " & ProfessorSintesesAvaliacao.Fk_LinhaMatriculaNotaColumn.QualifiedName &
                          " HAVING COUNT(" & ProfessorSintesesAvaliacao.Fk_ParametroCurriculoDisciplinaColumn.QualifiedName & ") > 1",
                         SQL.Parameter("anoLectivo", _anoLectivo))

            For Each r As DataRow In dt.Rows

                Using dt2 = DALENSINOBASICO.DB.Select(ProfessorSintesesAvaliacao.Columns.Pk_ProfessorSinteseAvaliacao & " PK") _
                              .From(ProfessorSintesesAvaliacao.Schema) _
                              .Where(ProfessorSintesesAvaliacao.Columns.Fk_ParametroCurriculoDisciplina).IsEqualTo(r.Try("FK_ParametroCurriculoDisciplina", 0)) _
                              .And(ProfessorSintesesAvaliacao.Columns.Fk_LinhaMatriculaNota).IsEqualTo(r.Try("FK_LinhaMatriculaNota", 0)) _
                              .And(ProfessorSintesesAvaliacao.Columns.Periodo).IsEqualTo(r.Try("Periodo", 0)) _
                              .OrderDesc(ProfessorSintesesAvaliacao.Columns.ModifiedOn) _
                              .ExecuteDataSet.Tables(0)

                    ' Index 0, the most recently modified row, stays.
                    For i = 1 To dt2.Rows.Count - 1
                        lista.Add(dt2.Rows(i).Try("PK", 0))
                    Next

                End Using

            Next

        End Using

        Return lista

    End Function

    ''' <summary>
    ''' Each row is loaded and logged before its delete, one key at a time.
    ''' </summary>
    Public Sub EliminarRegistosAvaliacoesParametrosRepetidos()

        SyncLock _semaforo

            Dim log As New LogService(_modifiedby, "")

            For Each pk As Integer In ListarPKsRegistosAvaliacoesParametrosRepetidosPossiveisEliminar()
                Dim psa As New ProfessorSintesesAvaliacao(pk)
                log.SetLog("0E27FB4D-D857-4957-864B-38013C6D3C2B", psa)
                ProfessorSintesesAvaliacao.Delete(pk)
            Next

        End SyncLock

    End Sub

#End Region

#Region "OfertasProfessor"

    ''' <summary>
    ''' Hands the check to ApagarOfertasProfessorRepetidas with the basic-education connection
    ''' string. Returns True when it lists any repeated rows for _anoLectivo.
    ''' </summary>
    Public Function VerificaSeExistemOfertasProfessorRepetidas() As Boolean
        Dim apagarOfertas = New MilaLia.Auxilio.ApagarOfertasProfessorRepetidas(SQL.GetConnectionString(BD.EnsinoBasico))
        Return apagarOfertas.ListarRetistosRepetidos(_anoLectivo).Count > 0
    End Function

    ''' <summary>
    ''' Logs the JSON of the repeated offers for the year and then applies the correction, so the
    ''' earlier state is recorded first. No lock is taken.
    ''' </summary>
    Public Sub EliminaRepeticoesDasOfertasProfessor(user As String, ip As String)
        Dim apagarOfertas As New MilaLia.Auxilio.ApagarOfertasProfessorRepetidas(SQL.GetConnectionString(BD.EnsinoBasico))
        Dim logservice As New LogService(user, ip)
        logservice.SetLog("E607D6FF-3EA4-4C1F-A761-00D819A3154F", apagarOfertas.GetToJson(_anoLectivo), Nothing, "")
        apagarOfertas.GravaCorreccao(_anoLectivo)
    End Sub

#End Region

    ''' <summary>
    ''' True when any class of the hard-coded year is offered through a course with internal code
    ''' 367.
    ''' </summary>
    Public Function VerificaTurmasNoCurriculoN912013Em2016() As Boolean
        Dim dt As DataTable = DALENSINOBASICO.DB.Select.From(Turma.Schema) _
            .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(2016) _
            .And(Curso.Columns.Codigo_Interno).IsEqualTo(367).ExecuteDataSet.Tables(0)

        Return dt.Rows.Count > 0
    End Function
End Class

End Namespace
