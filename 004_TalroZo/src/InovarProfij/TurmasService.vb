' Reads and writes class data for the vocational track (course names, year spans, levels with
' courses, module offers and turno modules) through SubSonic queries on the data layer. Course
' lookups join OfertaCurricular to MatrizCurricular to Curso. Most lookups build their result in
' two steps: one query fills a DataTable or typed list, and a loop then groups, de-duplicates or
' enriches it in memory. NumeroDeAnosDosCurso depends on DaNumeroAnosDoNivelEnsino.
' GravaModulosTurma writes records: it saves each offer immediately, deletes extra turno modules
' immediately, and defers every new turno-module insert to one batch save at the end.
Imports InovarDal.DALENSINOBASICO
Imports System.Web
Imports TalroZo.DALDTOs
Imports System.Collections.Generic
Imports SubSonic
Imports System.Linq
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections.Generic

Namespace InovarProfij
    Partial Public Class TurmasService

        ''' <summary>
        ''' Da Dictionary com keys os ID's das turmas que recebeu e values listas para cada turma:
        ''' 1. Pk do curso.
        ''' 2. Nome do curso mais ano/s
        ''' </summary>
        Function DaDadosCursosPelasTurmas(lPksTurmas As List(Of Integer)) As Dictionary(Of Integer, List(Of String))
            Dim oDataTable As DataTable
            ' A single query covers all requested classes by using an IN filter on Fk_Turma. A
            ' class with several curricular offers returns several rows, and the same course is
            ' repeated on each of them.
            oDataTable = _
                DB.Select(Curso.Columns.Pk_Curso + " AS Pk_Curso", Curso.Columns.DecretoLei + " AS DecretoLei", Curso.Columns.Nome + " AS Nome", Curso.Columns.Fk_NivelEnsino + " AS Fk_NivelEnsino", OfertaCurricular.Columns.Fk_Turma + " AS Fk_Turma") _
                  .From(OfertaCurricular.Schema) _
                  .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                  .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                  .Where(OfertaCurricular.Columns.Fk_Turma).In(lPksTurmas) _
                  .ExecuteDataSet().Tables(0)

            Dim dicTurmaCurso As New Dictionary(Of Integer, List(Of String))
            Dim nomeCurso As String

            For Each oDataRow As DataRow In oDataTable.Rows
                ' The level code picks the label. Levels 14 to 17 inclusive show the course's
                ' Nome, and every other level shows its DecretoLei.
                Dim nivelEnsino As Integer = oDataRow("Fk_NivelEnsino")

                If (nivelEnsino > 13) And (nivelEnsino < 18) Then
                    nomeCurso = oDataRow("Nome")
                Else
                    nomeCurso = oDataRow("DecretoLei")
                End If

                ' The indexer assigns rather than adds, so a repeated class row overwrites the
                ' earlier entry and the last row wins. The value is always a two-item list: the
                ' course pk as text, then the label.
                dicTurmaCurso(DataRows.Try(oDataRow, "Fk_Turma", 0)) = {DataRows.Try(oDataRow, "Pk_Curso", 0).ToString, nomeCurso}.ToList
                ' This removes the class from the caller's own list, which is mutated. Calling
                ' Remove again for a class already removed only returns False. After the loop, the
                ' list holds only classes that matched no row.
                lPksTurmas.Remove(DataRows.Try(oDataRow, "Fk_Turma", 0))
            Next

            ' Unmatched classes still get an entry, with both items set to "0". For example, input
            ' {5, 7} where only 5 has an offer gives 5 mapped to its course and 7 mapped to {"0",
            ' "0"}.
            For Each pkTurma In lPksTurmas
                dicTurmaCurso(pkTurma) = {"0", "0"}.ToList
            Next

            Return dicTurmaCurso
        End Function

        Function DaNomeCursoPelaTurma(pkTurma As Integer) As String
            Dim oDataTable As DataTable
            oDataTable = _
                DB.Select(Curso.Columns.Pk_Curso + " AS Pk_Curso", Curso.Columns.DecretoLei + " AS DecretoLei", Curso.Columns.Nome + " AS Nome", Curso.Columns.Fk_NivelEnsino + " AS Fk_NivelEnsino", OfertaCurricular.Columns.Fk_Turma + " AS Fk_Turma") _
                  .From(OfertaCurricular.Schema) _
                  .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                  .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                  .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                  .ExecuteDataSet().Tables(0)

            ' Only the first row's Nome is returned, whatever the level, unlike the level-based
            ' choice in DaDadosCursosPelasTurmas. The class must have at least one offer, because
            ' Rows(0) on an empty table raises an exception.
            Return DataRows.Try(oDataTable.Rows(0), "Nome")
        End Function

        Public Function NumeroDeAnosDosCurso(pkTurma As Integer) As String
            Dim oDataTable As DataTable

            oDataTable = _
                DB.Select(Curso.Columns.Pk_Curso + " AS Pk_Curso", Curso.Columns.DecretoLei + " AS DecretoLei", Curso.Columns.Nome + " AS Nome", Curso.Columns.Fk_NivelEnsino + " AS Fk_NivelEnsino", Turma.Columns.AnoLectivo + " AS AnoLectivo", OfertaCurricular.Columns.Fk_Turma + " AS Fk_Turma") _
                  .From(OfertaCurricular.Schema) _
                  .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                  .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                  .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                  .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                  .ExecuteDataSet().Tables(0)

            ' The first matched row supplies both values, and Try falls back to 0 when a column is
            ' missing. The extra join to Turma exists only to bring in AnoLectivo.
            Dim NivelEnsino As Integer = DataRows.Try(oDataTable.Rows(0), "Fk_NivelEnsino", 0)
            Dim anoLectivo As Integer = DataRows.Try(oDataTable.Rows(0), "AnoLectivo", 0)

            ' The span is the start year plus the level's year count minus one. For example,
            ' AnoLectivo 5 with a 3-year level gives "5 - 7". A level with no year names counts 0
            ' and gives "5 - 4".
            Return anoLectivo.ToString + " - " + (anoLectivo + (DaNumeroAnosDoNivelEnsino(NivelEnsino) - 1)).ToString

        End Function

        ''' <summary>
        ''' The count of NomeAnoEscolar rows linked to the level is treated as the number of years
        ''' the level lasts.
        ''' </summary>
        Public Function DaNumeroAnosDoNivelEnsino(ByVal IDNivelEnsino As Integer) As Integer

            Dim oNomeAnoEscolar As InovarDal.DALIDENT.NomeAnoEscolarCollection = _
                InovarDal.DALIDENT.DB.Select() _
               .From(InovarDal.DALIDENT.NomeAnoEscolar.Schema) _
               .Where(InovarDal.DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(IDNivelEnsino) _
               .ExecuteAsCollection(Of InovarDal.DALIDENT.NomeAnoEscolarCollection)()


            Return oNomeAnoEscolar.Count


        End Function

        ''' <summary>
        ''' The result is a list of teaching levels that have at least one non-official course of
        ''' the given school. Each entry carries its own courses, and levels keep the order in which
        ''' the collection loads them.
        ''' </summary>
        Function GetListNiveisEncinoOfertaDaEscola(pkEscola As Integer) As List(Of DTONiveisEnsinoECursos)

            Dim lNiveisEnsino As New List(Of DTONiveisEnsinoECursos)

            Dim ColNiveis As New InovarDal.DALMISI.NivelEnsinoCollection
            ' Every teaching level is loaded without a filter, and the course query below narrows
            ' the set down.
            ColNiveis = ColNiveis.Load

            Dim utilsService As New UtilsService

            ' One query fetches all candidate courses: the school's courses with CursoOficial = 0
            ' whose level is in the list supplied by UtilsService. They are then split per level
            ' in memory, so the database is not queried once per level.
            Dim lCursos As List(Of DTOCursos) = _
                DB.Select() _
                    .From(Curso.Schema) _
                    .Where(Curso.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                      .And(Curso.Columns.CursoOficial).IsEqualTo(0) _
                      .And(Curso.Columns.Fk_NivelEnsino).In(utilsService.GetListOfNilvelEnsinoProfij) _
                    .ExecuteTypedList(Of DTOCursos)()

            For Each oNivelEnsino In ColNiveis
                '--------------------------Cursos--------------------------
                Dim pkNivelEnsino As Integer = oNivelEnsino.Pk_NivelEnsino


                ' The LINQ filter picks out this level's courses from the list already loaded.
                Dim lCursosDoNivelEnsino As List(Of DTOCursos) = (From _
                                                                    oCurso _
                                                                    In lCursos _
                                                                        Where oCurso.FK_NivelEnsino = pkNivelEnsino) _
                                                                        .ToList

                ' Levels with no matching course are left out of the result entirely.
                If lCursosDoNivelEnsino.Count = 0 Then
                    Continue For
                End If

                Dim oDTONiveisEnsino As New DTONiveisEnsinoECursos(oNivelEnsino.Pk_NivelEnsino, oNivelEnsino.Designacao, oNivelEnsino.Abreviatura, oNivelEnsino.Tipo, oNivelEnsino.Ordem, lCursosDoNivelEnsino)

                lNiveisEnsino.Add(oDTONiveisEnsino)
            Next

            Return lNiveisEnsino
        End Function


        ''' <summary>
        ''' Each returned pk is the OfertaModular pk of a saved discipline, in the order the
        ''' disciplines were processed.
        ''' </summary>
        Public Function GravaModulosTurma(pkTurma As Integer, lDisciplinas As List(Of DTODisciplinasTurma)) As List(Of Integer)

            Dim lPksOfertas As New List(Of Integer)

            Dim oOfertaTurnoModuloCollection As New OfertaTurnoModuloCollection

            ' Disciplines with a weekly load of zero or less are skipped entirely. They are not
            ' saved, their turno modules are not touched, and their pk is not returned.
            For Each oDTODisciplinasTurma As DTODisciplinasTurma In lDisciplinas.Where(Function(x) x.CargaHorariaSemanal > 0)

                ' The offer is loaded by the DTO's FK_OfertaCurricular used as its key. When no
                ' record has that key, the object is new and Save inserts it.
                Dim oOfertaModular As New OfertaModular(oDTODisciplinasTurma.FK_OfertaCurricular)

                oOfertaModular.Fk_Turma = pkTurma
                oOfertaModular.Fk_MatrizModular = oDTODisciplinasTurma.FK_MatrizCurricular
                oOfertaModular.CargaHorariaSemanal = oDTODisciplinasTurma.CargaHorariaSemanal

                ' IsNew is captured before Save, which persists the record and assigns
                ' Pk_OfertaModular. That key is needed for the pk list and for the turno modules.
                Dim isNew = oOfertaModular.IsNew

                oOfertaModular.Save()
                lPksOfertas.Add(oOfertaModular.Pk_OfertaModular)

                ' A newly created offer always gets a turno module numbered 1. Like the other new
                ' modules, it is only queued here and written by BatchSave after the loop.
                If isNew Then
                    Dim oOfertaTurnoModulo As New OfertaTurnoModulo()
                    oOfertaTurnoModulo.Fk_OfertaModular = oOfertaModular.Pk_OfertaModular
                    oOfertaTurnoModulo.Numero = 1
                    oOfertaTurnoModulo.NumeroInicialSumario = 1

                    oOfertaTurnoModuloCollection.Add(oOfertaTurnoModulo)
                End If


                ' Turno is compared with TurnoInicial to grow or shrink the number of turno
                ' modules. For example, TurnoInicial 2 and Turno 4 queue modules 3 and 4, and
                ' equal values change nothing.
                If oDTODisciplinasTurma.Turno = oDTODisciplinasTurma.TurnoInicial Then
                    'não faz nada
                ElseIf oDTODisciplinasTurma.Turno > oDTODisciplinasTurma.TurnoInicial Then
                    'mais módulos
                    For i As Integer = oDTODisciplinasTurma.TurnoInicial + 1 To oDTODisciplinasTurma.Turno
                        Dim oOfertaTurnoModulo As New OfertaTurnoModulo()
                        oOfertaTurnoModulo.Fk_OfertaModular = oOfertaModular.Pk_OfertaModular
                        oOfertaTurnoModulo.Numero = i
                        oOfertaTurnoModulo.NumeroInicialSumario = 1

                        oOfertaTurnoModuloCollection.Add(oOfertaTurnoModulo)
                    Next

                Else
                    'menos módulos
                    Dim ListaModulos As New List(Of Integer)
                    ' The loop steps down from TurnoInicial to Turno + 1. For example,
                    ' TurnoInicial 4 and Turno 2 collect {4, 3}. The delete below runs at once,
                    ' not in the batch.
                    For i As Integer = oDTODisciplinasTurma.TurnoInicial To oDTODisciplinasTurma.Turno + 1 Step -1
                        ListaModulos.Add(i)
                    Next

                    'apaga os módulos eliminados
                    DB.Delete() _
                             .From(OfertaTurnoModulo.Schema) _
                             .Where(OfertaTurnoModulo.Columns.Fk_OfertaModular).IsEqualTo(oDTODisciplinasTurma.FK_OfertaCurricular) _
                             .And(OfertaTurnoModulo.Columns.Numero).In(ListaModulos) _
                             .Execute()

                End If

            Next

            ' All queued inserts are written in one batch here. If an exception occurs earlier,
            ' the offers and deletes already executed remain, but no new turno modules are
            ' written.
            oOfertaTurnoModuloCollection.BatchSave()

            Return lPksOfertas
        End Function


        ''' <summary>
        ''' The method builds the default module rows for a new class of a course. pkAno restricts
        ''' the rows to one year, and 0 or less means all years.
        ''' </summary>
        Function DaListaModulosNovaTurma(pkCurso As Integer, pkAno As Integer) As List(Of DTODisciplinasTurma)
            Dim listaModulos As New List(Of DTODisciplinasTurma)

            Dim SQuery As SubSonic.SqlQuery

            SQuery = _
                DB.Select(MatrizModular.OrdemColumn.QualifiedName, _
                          MatrizModular.Columns.Pk_MatrizModular, _
                          MatrizModular.Columns.Fk_GrupoOpcaoModular, _
                          MatrizModular.Columns.Fk_Modulo, _
                          DistribuicaoModular.Columns.Pk_DistribuicaoModulos, _
                          DistribuicaoModular.Columns.CargaHoraria) _
                   .From(MatrizModular.Schema) _
                   .InnerJoin(DistribuicaoModular.Fk_MatrizModularColumn, MatrizModular.Pk_MatrizModularColumn) _
                   .Where(MatrizModular.Columns.Fk_Curso).IsEqualTo(pkCurso)

            Dim oCurso As New Curso(pkCurso)
            Dim UtilService As New TalroZo.EnsinoBasico.UtilService


            ' The year filter is added to the same query object only when a positive year is
            ' given.
            If pkAno > 0 Then
                SQuery.And(DistribuicaoModular.Columns.Fk_Ano).IsEqualTo(pkAno)
            End If

            Dim oDataTable As DataTable = SQuery.ExecuteDataSet().Tables(0)

            ' The distinct module ids feed one lookup of Cursos_Ufcd records, instead of one
            ' lookup per row.
            Dim lModulos As List(Of Integer) = _
                 DataTables.Distinct(oDataTable, MatrizModular.Columns.Fk_Modulo).ToList

            'verificar se o tem filhos
            Dim lcursoUfcd As InovarDal.DALMISI.Cursos_UfcdCollection = _
              InovarDal.DALMISI.DB.Select() _
                .From(InovarDal.DALMISI.Cursos_Ufcd.Schema) _
                .Where(InovarDal.DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd).In(lModulos) _
                .ExecuteAsCollection(Of InovarDal.DALMISI.Cursos_UfcdCollection)


            ' The map is keyed by Pk_Curso_Ufcd so each row can find its Ufcd code by module id.
            ' Every module in the table must have an entry, or the lookup in the DTO constructor
            ' raises an exception.
            Dim dicCursoUfcd As New Dictionary(Of Integer, InovarDal.DALMISI.Cursos_Ufcd)
            For Each oCursoUfcd In lcursoUfcd
                dicCursoUfcd.Add(oCursoUfcd.Pk_Curso_Ufcd, oCursoUfcd)
            Next
            Dim listaModulosOnly As New List(Of String)

            For Each oDataRow As DataRow In oDataTable.Rows
                Dim pkModulo As Integer = DataRows.Try(oDataRow, MatrizModular.Columns.Fk_Modulo, 0)
                Dim pkFilho As Integer = 0

                ' pkFilho is always 0, so the key reduces to the module id. For example, module 12
                ' gives "12#0". This keeps only the first row per module when the module is
                ' distributed over several years.
                Dim keyDT As String = pkModulo & "#" & pkFilho

                'assim percebomelhor 
                If listaModulosOnly.Contains(keyDT) Then
                Else

                    ' The Ufcd text comes from the Cursos_Ufcd map. The maximum number of absences
                    ' is derived from the row's CargaHoraria and the course's school by
                    ' UtilService. The new Curso is loaded once before the loop for its Fk_Escola.
                    Dim oOfertaModular As New DTODisciplinasTurma(pkModulo, _
                                                          0, _
                                                          oDataRow.Item(MatrizModular.Columns.Pk_MatrizModular), _
                                                          oDataRow.Item(DistribuicaoModular.Columns.Pk_DistribuicaoModulos), _
                                                          pkFilho, _
                                                          "", _
                                                          dicCursoUfcd(DataRows.Try(oDataRow, MatrizModular.Columns.Fk_Modulo, 0)).Ufcd, _
                                                          0, _
                                                          "", _
                                                          1, _
                                                          1, _
                                                          oDataRow.Item(DistribuicaoModular.Columns.CargaHoraria),
                                                          False, _
                                                          "", _
                                                          UtilService.DaNumeroMaximoFaltas(oDataRow.Item(DistribuicaoModular.Columns.CargaHoraria), oCurso.Fk_Escola), _
                                                        False, 0, 0)
                    listaModulos.Add(oOfertaModular)
                    ' The key is recorded only after the DTO is added, so a later row for the same
                    ' module is skipped.
                    listaModulosOnly.Add(keyDT)
                End If

            Next

            Return listaModulos
        End Function


        ''' <summary>
        ''' The method lists the class's curricular disciplines, each with its teachers' names,
        ''' current module number and weekly load. When impressao is True, only disciplines flagged
        ''' to show on the grade sheet are listed.
        ''' </summary>
        Function DaListaDisciplinasTurmaProfij(pkTurma As Integer, impressao As Boolean) As List(Of DtoModulosDisciplinasTurmaProfij)
            Dim listaDisciplinasTurma As New List(Of DtoModulosDisciplinasTurmaProfij)

            Dim strSelect As String = DB.Select( _
                         OfertaCurricular.Columns.Pk_OfertaCurricular + " AS Pk_OfertaCurricular", _
                         Disciplina.Columns.Pk_Disciplina + " AS Pk_Disciplina", _
                         Disciplina.Columns.NomeExtenso + " AS NomeExtenso", _
                         Disciplina.Columns.NomeReduzido + " AS NomeReduzido", _
                         MatrizCurricular.Columns.Ordem + " AS Ordem", _
                         MatrizCurricular.Columns.Pk_MatrizCurricular + " AS Pk_MatrizCurricular", _
                         MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar + " AS Fk_GrupoOpcaoDisciplinar", _
                         OfertaCurricular.Columns.CargaHorariaSemanal + " AS CargaHorariaSemanal") _
                     .From(OfertaCurricular.Schema) _
                     .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                     .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                     .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).BuildSqlStatement()


            Dim SQueryAulasGeminadas As SubSonic.SqlQuery

            ' This query fills the table that the loop below walks. The optional filter and the
            ' sort are added to the query object before it runs.
            SQueryAulasGeminadas = _
                DB.Select(OfertaCurricular.Columns.Pk_OfertaCurricular + " AS Pk_OfertaCurricular", _
                          Disciplina.Columns.Pk_Disciplina + " AS Pk_Disciplina", _
                          Disciplina.Columns.NomeExtenso + " AS NomeExtenso", _
                          Disciplina.Columns.NomeReduzido + " AS NomeReduzido", _
                          MatrizCurricular.Columns.Ordem + " AS Ordem", _
                          MatrizCurricular.Columns.Pk_MatrizCurricular + " AS Pk_MatrizCurricular", _
                          MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar + " AS Fk_GrupoOpcaoDisciplinar", _
                          OfertaCurricular.Columns.CargaHorariaSemanal + " AS CargaHorariaSemanal") _
                      .From(OfertaCurricular.Schema) _
                      .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                      .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                      .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma)

            ' With impressao set, only matrices with MostraDisciplinaNaPauta = 1 are kept.
            If impressao Then
                SQueryAulasGeminadas.And(MatrizCurricular.Columns.MostraDisciplinaNaPauta).IsEqualTo(1)
            End If

            ' Sorting by the matrix Ordem sets the order of the returned list.
            SQueryAulasGeminadas.OrderAsc(MatrizCurricular.Columns.Ordem)

            Dim oDataTable As DataTable = SQueryAulasGeminadas.ExecuteDataSet().Tables(0)

            ' The offer pks of the listed disciplines restrict the teacher query and the module
            ' query to this class.
            Dim lPksOfertas As List(Of Integer) = _
                DataTables.Distinct(Of Integer)(oDataTable, "Pk_OfertaCurricular")

            ' Grouping by teacher, offer and Activo gives one row per active teacher per offer,
            ' however many turnos link them.
            Dim lProfessoresTurma As DataTable = _
               DB.Select(New Aggregate(OfertaProfessor.Fk_ProfessorColumn, "FK_Professor", AggregateFunction.GroupBy), _
                      New Aggregate(OfertaTurno.Fk_OfertaCurricularColumn, "Fk_OfertaCurricular", AggregateFunction.GroupBy), _
                      New Aggregate(OfertaProfessor.ActivoColumn, AggregateFunction.GroupBy)) _
                    .From(OfertaProfessor.Schema) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                    .Where(OfertaTurno.Columns.Fk_OfertaCurricular).In(lPksOfertas) _
                    .And(OfertaProfessor.Columns.Activo).IsEqualTo(True) _
                    .ExecuteDataSet().Tables(0)


            ' Each teacher's identity record is fetched once, keyed by teacher pk, for the name
            ' lookups in the loop.
            Dim dicProfessores As Dictionary(Of Integer, InovarDal.DALIDENT.Professor) = _
                EnsinoBasico.UtilService.DaIdentProfs(DataTables.Distinct(Of Integer)(lProfessoresTurma, "FK_Professor"))
            ' This gives the highest turno Numero per offer, used as the discipline's current
            ' module number.
            Dim dtNumeroModulosCorrentes As DataTable = DB.Select(New Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.Max), New Aggregate(OfertaTurno.Fk_OfertaCurricularColumn, "Fk_OfertaCurricular", AggregateFunction.GroupBy)) _
                        .From(OfertaTurno.Schema) _
                        .Where(OfertaTurno.Columns.Fk_OfertaCurricular).In(lPksOfertas) _
                        .ExecuteDataSet().Tables(0)


            Dim utilGlobal As New GLOBAL_.UtilService

            For Each oDataRow As DataRow In oDataTable.Rows
                Dim professoresDisciplina As String = ""
                ' The current module number defaults to 1 for an offer that has no turno row at
                ' all.
                Dim numeroModuloCorrente As Integer = 1
                Dim pkProfessor As Integer = 0

                Dim pkOferta As Integer = oDataRow("Pk_OfertaCurricular")

                ' The DataTable filter is built from an integer pk, so the expression needs no
                ' quoting.
                For Each drProfessor As DataRow In lProfessoresTurma.Select("Fk_OfertaCurricular = " & pkOferta)
                    Dim oIdentProf As InovarDal.DALIDENT.Professor = dicProfessores(drProfessor("FK_Professor"))
                    Dim nomeProf As String = oIdentProf.Nome


                    ' Names are joined with ", ". For example, two teachers give "A, B", and none
                    ' gives an empty string.
                    professoresDisciplina &= If(professoresDisciplina = "", "", ", ") & nomeProf
                    ' With several teachers, pkProfessor ends as the last one enumerated, and it
                    ' stays 0 when there are none.
                    pkProfessor = oIdentProf.Pk_Professor
                Next

                Dim drr As DataRow() = dtNumeroModulosCorrentes.Select("Fk_OfertaCurricular = " & pkOferta)

                If drr.Length > 0 Then
                    ' A null maximum reads as 0 through Try, which replaces the default of 1.
                    numeroModuloCorrente = DataRows.Try(drr(0), "Numero", 0)
                End If


                ' The group number both feeds the suffix appended to the long name and is passed
                ' on as its own field.
                Dim GrupoOpcaoDisciplinar As Integer = oDataRow.Item("FK_GrupoOpcaoDisciplinar")
                Dim nomeExtensoEGrupoOpcao As String = CStr(oDataRow.Item("NomeExtenso")) & EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(GrupoOpcaoDisciplinar, False)

                Dim oDisciplinasTurma As New DtoModulosDisciplinasTurmaProfij(DataRows.Try(oDataRow, "PK_Disciplina", 0),
                                                                      pkOferta, _
                                                                      0, _
                                                                      DataRows.Try(oDataRow, "PK_MatrizCurricular", 0), _
                                                                      0, 0, 0, _
                                                                      GrupoOpcaoDisciplinar, _
                                                                      0, _
                                                                      nomeExtensoEGrupoOpcao, _
                                                                      DataRows.Try(oDataRow, "NomeReduzido"), _
                                                                      DataRows.Try(oDataRow, "Ordem", 0), _
                                                                      professoresDisciplina, _
                                                                      numeroModuloCorrente, _
                                                                      numeroModuloCorrente, _
                                                                      utilGlobal.TryGetValue(Of Double)(oDataRow.Item("CargaHorariaSemanal"), 0), _
                                                                      False, "", False, pkProfessor)

                ' The current module number is passed twice, and the weekly load is read as a
                ' Double with 0 as the fallback.
                listaDisciplinasTurma.Add(oDisciplinasTurma)
            Next


            Return listaDisciplinasTurma
        End Function
    End Class
End Namespace
