' Moves the classes of one school year off the non-official courses with internal codes 200–203
' and onto their counterparts 278–281, and later repoints some offers to matrix rows of another
' discipline type. Run is guarded by a once-only maintenance record and calls
' MoveTurmasNovosCursos. That method reads the old-course rows and has
' CreateIfCaseAndGet_CursosNaoOficiaisNovos create or complete the new courses by copying matrix
' rows and their distributions. It then repoints each class offer to a matching new matrix row, or
' deletes the enrolment lines, shift offers and offers tied to it. CorrigeActualizacao, called
' inside the creation step, adds the missing discipline-type correspondences that the inner-joined
' lookups of new-course rows depend on. RunCorrecoes is a separate once-only entry point that
' fixes offers of FK_Ano 14, 15 and 16 by discipline type.
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Namespace Auxilios
Public Class ActualizaCursoService
    ''' <summary>
    ''' Shared across instances, so Run calls in the same process execute one at a time, and a
    ''' second caller finds the record saved by the first and returns.
    ''' </summary>
    Private Shared Semaforo As New Object


    ''' <summary>
    ''' Runs the migration at most once per database: if a maintenance record with this task id
    ''' already exists the method returns, otherwise the record is written and the migration runs.
    ''' </summary>
    Public Sub Run()
        SyncLock Semaforo
            Dim RM As New DALIDENT.RegistosDeManutencao(DALIDENT.RegistosDeManutencao.Columns.Id_Tarefa, "1cb7305c-161a-435a-8a78-ac5c0de1a999")

            ' IsNew stays true only when no record matched the task id, so an existing record ends
            ' the call here.
            If Not RM.IsNew Then
                Return
            End If

            RM.Id_Tarefa = "1cb7305c-161a-435a-8a78-ac5c0de1a999"
            RM.Descricao = "Actualiza Cursos Secundario Para Novo DL."
            RM.Aplicacao = "Regular"
            ' The record is saved before the migration starts, so later calls return early even if
            ' MoveTurmasNovosCursos throws partway.
            RM.Save()
            ' The year is fixed here, whereas RunCorrecoes takes it as an argument.
            MoveTurmasNovosCursos(2012)
        End SyncLock
    End Sub

    ''' <summary>
    ''' True when at least one class of the year still has an offer on a typed matrix row of courses
    ''' 200–203.
    ''' </summary>
    Public Function TurmasEmCursosAntigos(anoLectivo As Integer) As Boolean
        Dim dt As DataTable = Get_TurmasEmCursosAntigos(anoLectivo)
        Return dt.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Returns distinct rows of internal code, matrix key, discipline, option group and discipline
    ''' type for matrix rows of non-official courses 200–203 with an offer in a class of the given
    ''' year. Because the correspondence table is inner-joined, matrix rows without a type are left
    ''' out, and a matrix row with several types yields several rows.
    ''' </summary>
    Public Function Get_TurmasEmCursosAntigos(anoLectivo As Integer) As DataTable
        Return DB.Select("DISTINCT " & Curso.Columns.Codigo_Interno & " Codigo_Interno",
                        MatrizCurricular.Columns.Pk_MatrizCurricular & " Pk_MatrizCurricular",
                        MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                        MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                        CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " Fk_TipoDisciplina").From(Curso.Schema).
            InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn).
            InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
            InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
            InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
            Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
            And(Curso.Columns.CursoOficial).IsEqualTo(0).
            And(Curso.Columns.Codigo_Interno).In(200, 201, 202, 203).ExecuteDataSet.Tables(0)

    End Function

    ''' <summary>
    ''' For each old code it obtains the new course and copies every old matrix row the new course
    ''' lacks. It then sets MostraDisciplinaNaPauta on all of that course's matrix rows. The result
    ''' is the new-course table read again after CorrigeActualizacao, so copied rows appear once
    ''' they have a type.
    ''' </summary>
    Public Function CreateIfCaseAndGet_CursosNaoOficiaisNovos(anoLectivo As Integer) As DataTable
        Dim CService As New TalroZo.EnsinoBasico.CurriculosService
        Dim CService_SEC As New TalroZo.EnsinoSecundario.CurriculosService

        ' Both tables are read once before the loop and are not refreshed inside it; each pass
        ' looks only at its own pair of codes.
        Dim dtAntigos As DataTable = Get_TurmasEmCursosAntigos(anoLectivo)
        Dim dtExistentes As DataTable = Get_CursosNaoOficiaisNovos()

        ' Fixed mapping: 200→278, 201→279, 202→280, 203→281.
        For codigoAntigo As Integer = 200 To 203
            Dim codigoNovo As Integer = 0
            Select Case codigoAntigo
                Case 200
                    codigoNovo = 278
                Case 201
                    codigoNovo = 279
                Case 202
                    codigoNovo = 280
                Case 203
                    codigoNovo = 281
            End Select

            Dim DrCodigoAntigo() As DataRow = dtAntigos.Select("Codigo_Interno = " & codigoAntigo)
            Dim DrCodigoNovo() As DataRow = dtExistentes.Select("Codigo_Interno = " & codigoNovo)

            Dim pkCursoNovo As Integer = 0
            ' Creation path, e.g. code 201 with old rows in the year and no 279 rows among the
            ' existing ones; the True argument is the one marked as creating, while the Else
            ' branch passes False to only look up the key.
            If DrCodigoAntigo.Length > 0 AndAlso DrCodigoNovo.Length = 0 Then

                Dim curso As Tuple(Of Integer, String) = CService.Get_PKCursoENomeFromCodigoInterno(codigoNovo, True) ' cria
                pkCursoNovo = CService_SEC.CriaCurriculoSecundario(curso.Item1, curso.Item2, anoLectivo)
            Else
                pkCursoNovo = CService.Get_PKCursoENomeFromCodigoInterno(codigoNovo, False).Item1
            End If

            ' A zero key skips the whole code, including the copies and the
            ' MostraDisciplinaNaPauta update.
            If pkCursoNovo = 0 Then Continue For
            For Each Linha As DataRow In DrCodigoAntigo
                Dim PkMatrizAntiga As Integer = Linha.Try("Pk_MatrizCurricular", 0)
                Dim IDdisc As Integer = Linha.Try("Fk_Disciplina", 0)
                Dim IdGrupo As Integer = Linha.Try("Fk_GrupoOpcaoDisciplinar", 0)
                ' Discipline 4 is replaced by 168 before the existence check, the same replacement
                ' CopiaMatrizCurricularParaOCurso applies to its copy, so a row copied on an
                ' earlier run is recognised.
                If IDdisc = 4 Then
                    IDdisc = 168
                End If

                ' Looks for a matrix row of the new course with the same discipline and option
                ' group. Continue For leaves the Using block, which disposes the table, and moves
                ' to the next old row, so each discipline/group pair is copied at most once.
                Using dt As DataTable = DB.Select().From(MatrizCurricular.Schema).
                                        Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCursoNovo).
                                        And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDdisc).
                                        And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(IdGrupo).ExecuteDataSet.Tables(0)
                    If dt.Rows.Count > 0 Then
                        Continue For
                    End If
                End Using
                CopiaMatrizCurricularParaOCurso(PkMatrizAntiga, pkCursoNovo)
            Next
            ' Applies to every matrix row of the new course, whether copied now or earlier.
            X(BdItem.Basico, "UPDATE C_MatrizCurricular SET MostraDisciplinaNaPauta = 1 WHERE FK_Curso = @pkCurso ", Parameter("pkCurso", pkCursoNovo))
        Next

        ' Must run before the re-read below, whose inner join on the correspondence table would
        ' otherwise miss new matrix rows that have no type yet.
        CorrigeActualizacao()

        Return Get_CursosNaoOficiaisNovos()
    End Function

    ''' <summary>
    ''' Copies one matrix row into course pkCurso together with its distribution rows; nothing is
    ''' copied when no OfertaCurricular refers to the source row.
    ''' </summary>
    Private Sub CopiaMatrizCurricularParaOCurso(pkMatrizCurricular As Integer, pkCurso As Integer)
        Dim mx As New MatrizCurricular(pkMatrizCurricular)

        Dim ofCur As New OfertaCurricular(OfertaCurricular.Columns.Fk_MatrizCurricular, pkMatrizCurricular)
        If ofCur.IsNew Then Return

        ' The source row's distributions are loaded up front so they can be cloned under the new
        ' key.
        Dim ColAnt As DistribuicaoCurricularCollection = (New DistribuicaoCurricularCollection).Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular, pkMatrizCurricular).Load()

        Dim cService As New TalroZo.EnsinoBasico.CurriculosService
        Dim gUtilService As New TalroZo.GLOBAL_.UtilService

        ' Starts from the source row's field values; course, discipline and order are then
        ' overwritten.
        Dim mxNova As New MatrizCurricular
        gUtilService.CopySubSonicTablesData(mx, mxNova)

        Dim IDdisc As Integer = mxNova.Fk_Disciplina
        If IDdisc = 4 Then
            IDdisc = 168
        End If

        ' Order is the next free value for the target course, not the source row's order;
        ' CorrigeActualizacao matches on this value, so it decides which type the copy later
        ' receives.
        mxNova.Ordem = cService.DaProximaOrdemDisponivelMatrizCurricular(pkCurso)
        mxNova.Fk_Disciplina = IDdisc
        mxNova.Fk_Curso = pkCurso
        ' Saved before the distributions so that its Pk_MatrizCurricular exists to link them to.
        mxNova.Save()

        For Each oldDi As DistribuicaoCurricular In ColAnt
            Dim newDI As New DistribuicaoCurricular
            gUtilService.CopySubSonicTablesData(oldDi, newDI)

            ' Each copied distribution keeps the source values except its link, which points to
            ' the new matrix row.
            newDI.Fk_MatrizCurricular = mxNova.Pk_MatrizCurricular
            newDI.Save()
        Next



    End Sub

    ''' <summary>
    ''' Matrix rows of non-official courses 278–281 with their discipline types, across all years,
    ''' since no class or year is joined here; rows without a type are excluded by the inner join.
    ''' </summary>
    Public Function Get_CursosNaoOficiaisNovos() As DataTable

        Return DB.Select(Curso.Columns.Codigo_Interno & " Codigo_Interno",
                    MatrizCurricular.Columns.Pk_MatrizCurricular & " Pk_MatrizCurricular",
                    MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                    MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                    CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " Fk_TipoDisciplina").From(Curso.Schema).
            InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn).
            InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
            Where(Curso.Columns.CursoOficial).IsEqualTo(0).
            And(Curso.Columns.Codigo_Interno).In(278, 279, 280, 281).ExecuteDataSet.Tables(0)

    End Function

    ''' <summary>
    ''' For one year, each offer still on an old matrix row is repointed to the matching new-course
    ''' row, or deleted along with its shifts and enrolment lines when no match exists.
    ''' </summary>
    Public Sub MoveTurmasNovosCursos(anoLectivo As Integer)
        Dim DtAntigaciao As DataTable = Get_TurmasEmCursosAntigos(anoLectivo)
        ' Creating or completing the new courses adds rows only to 278–281, so the old-row
        ' snapshot taken just above stays valid.
        Dim dtNovosCursosSecundario As DataTable = CreateIfCaseAndGet_CursosNaoOficiaisNovos(anoLectivo)
        For Each linha As DataRow In DtAntigaciao.Rows
            ' The source query only returns codes 200–203, so NovoCodigoInterno always receives a
            ' mapped value.
            Dim codInterno As Integer = linha.Try("Codigo_Interno", 0)
            Dim pkMatrizCurricular As Integer = linha.Try("Pk_MatrizCurricular", 0)
            Dim IDdisc As Integer = linha.Try("Fk_Disciplina", 0)
            Dim IdGrupo As Integer = linha.Try("Fk_GrupoOpcaoDisciplinar", 0)
            Dim IdTipo As Integer = linha.Try("Fk_TipoDisciplina", 0)
            Dim NovoCodigoInterno As Integer = 0
            Select Case codInterno
                Case 200
                    NovoCodigoInterno = 278
                Case 201
                    NovoCodigoInterno = 279
                Case 202
                    NovoCodigoInterno = 280
                Case 203
                    NovoCodigoInterno = 281
            End Select

            ' The discipline is left as {0} so two values can be tried. E.g. code 201, discipline
            ' 4, group 0, type 3 gives a filter on code 279, group 0 and type 3, tried first with
            ' discipline 4 and then with 168.
            Dim template As String = "Codigo_Interno = " & NovoCodigoInterno & " AND Fk_Disciplina = {0} AND Fk_GrupoOpcaoDisciplinar = " & IdGrupo & " AND Fk_TipoDisciplina = " & IdTipo
            Dim Dr() As DataRow = dtNovosCursosSecundario.Select(String.Format(template, IDdisc))
            If Dr.Length = 0 AndAlso IDdisc = 4 Then
                'por ser uma turma secundário buscamos tambem pela Fq-quimica/ Físico-Química mesmo só buscamos uma vez.
                Dr = dtNovosCursosSecundario.Select(String.Format(template, 168))

            End If



            ' With no matching new row, the offer and everything under it for this matrix row and
            ' year is removed.
            If Dr.Length = 0 Then
                'apaga Alunos, horarios colocados, ofertas e ofertTurno

                Dim SqlDel As String = "DELETE {0} FROM {1} WHERE " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = @pkMatrizCurricular " &
                                " AND " & Turma.Columns.AnoLectivo & " = @anoLectivo"

                ' The same template deletes enrolment lines, then shift offers, then offers. Each
                ' delete reaches its rows through the join with the offer, so removing a parent
                ' first would leave its children unreachable.
                X(BdItem.Basico, String.Format(SqlDel, Tables.LinhaMatricula, Tables.Turma & " JOIN " & Tables.OfertaCurricular & " ON " & Turma.Columns.Pk_Turma & " = " & OfertaCurricular.Columns.Fk_Turma & _
                                                                                                      " JOIN " & Tables.OfertaTurno & " ON " & OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & OfertaTurno.Columns.Fk_OfertaCurricular & _
                                                                                                      " JOIN " & Tables.LinhaMatricula & " ON " & OfertaTurno.Columns.Pk_OfertaTurno & " = " & LinhaMatricula.Columns.Fk_OfertaTurno), Parameter("pkMatrizCurricular", pkMatrizCurricular), Parameter("anoLectivo", anoLectivo))
                'e agora apagamos a do Zero.

                X(BdItem.Basico, String.Format(SqlDel, Tables.OfertaTurno, Tables.Turma & " JOIN " & Tables.OfertaCurricular & " ON " & Turma.Columns.Pk_Turma & " = " & OfertaCurricular.Columns.Fk_Turma & _
                                                                                                      " JOIN " & Tables.OfertaTurno & " ON " & OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & OfertaTurno.Columns.Fk_OfertaCurricular), Parameter("pkMatrizCurricular", pkMatrizCurricular), Parameter("anoLectivo", anoLectivo))

                'e agora apagamos a do Zero.

                X(BdItem.Basico, String.Format(SqlDel, Tables.OfertaCurricular, Tables.Turma & " JOIN " & Tables.OfertaCurricular & " ON " & Turma.Columns.Pk_Turma & " = " & OfertaCurricular.Columns.Fk_Turma), Parameter("pkMatrizCurricular", pkMatrizCurricular), Parameter("anoLectivo", anoLectivo))


                Continue For
            Else


                ' Only the first match, Dr(0), is used; its key is written into the SQL as an
                ' integer, and the join with Turma limits the change to classes of this year.
                X(BdItem.Basico, "UPDATE " & Tables.OfertaCurricular & " SET " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & Dr(0).Try("Pk_MatrizCurricular", 0) & ", " & OfertaCurricular.Columns.ModifiedOn & " = GETDATE() FROM " & Tables.OfertaCurricular & " JOIN " & Tables.Turma & " ON " & OfertaCurricular.Columns.Fk_Turma & " = " & Turma.Columns.Pk_Turma & " WHERE " & Turma.Columns.AnoLectivo & " = @anoLectivo " & " AND " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = @pkMatrizCurricular ", Parameter("pkMatrizCurricular", pkMatrizCurricular), Parameter("anoLectivo", anoLectivo))

                ' DisciplinaTurmaMISI rows of the same classes get the same new matrix key, so
                ' both tables agree.
                X(BdItem.Basico, "UPDATE " & Tables.DisciplinaTurmaMISI & " SET " & DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular & " = " & Dr(0).Try("Pk_MatrizCurricular", 0) & ", " & DisciplinaTurmaMISI.Columns.ModifiedOn & " = GETDATE() FROM " & Tables.DisciplinaTurmaMISI & " JOIN " & Tables.Turma & " ON " & DisciplinaTurmaMISI.Columns.Fk_Turma & " = " & Turma.Columns.Pk_Turma & " WHERE " & Turma.Columns.AnoLectivo & " = @anoLectivo " & " AND " & DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular & " = @pkMatrizCurricular ", Parameter("pkMatrizCurricular", pkMatrizCurricular), Parameter("anoLectivo", anoLectivo))

                Continue For
            End If


        Next

    End Sub

    ''' <summary>
    ''' Adds discipline-type correspondences for matrix rows of courses 278–281 that have none,
    ''' taking the type from the list built by BuildMatriz. Rows with no entry in that list stay
    ''' untyped.
    ''' </summary>
    Public Sub CorrigeActualizacao()

        Dim gUtilService As New TalroZo.GLOBAL_.UtilService

        Dim SQL As String = "SELECT PK_MatrizCurricular, Codigo_Interno, Ordem, FK_Disciplina, FK_GrupoOpcaoDisciplinar "
        SQL &= "FROM C_Curso "
        SQL &= "JOIN C_MatrizCurricular ON PK_Curso = FK_Curso "
        SQL &= "LEFT JOIN C_CorrespondenciaTipoDisciplinasSecundario ON PK_MatrizCurricular = Fk_MatrizCurricular "
        ' LEFT JOIN with IS NULL keeps only rows without a correspondence, so re-running adds
        ' nothing for rows already typed.
        SQL &= "WHERE Codigo_Interno IN (278, 279, 280, 281) AND Pk_CorrespondenciaTipoDisciplina IS NULL "
        SQL &= "ORDER BY PK_MatrizCurricular "

        Dim dt As DataTable = Q(ConnString.SubsonicProviderHelpers.Basico, SQL, EmptyParam)
        Dim BuildMatriz As New BuildMatriz

        Dim lstAMapear As List(Of DTOMatriz) = BuildMatriz.Build()

        Dim col As New CorrespondenciaTipoDisciplinasSecundarioCollection

        For Each dr As DataRow In dt.Rows
            Dim idMatriz As Integer = dr("PK_MatrizCurricular")
            Dim codInterno As Integer = dr("Codigo_Interno")
            Dim ordem As Integer = dr("Ordem")
            Dim idDisciplina As Integer = dr("FK_Disciplina")
            Dim idGrupo As Integer = dr("FK_GrupoOpcaoDisciplinar")

            ' Code, order, discipline and group must all match; a row whose order differs from the
            ' list entry is skipped.
            Dim DTOMatriz As DTOMatriz = lstAMapear.Find(Function(x) x.codigoInterno = codInterno And x.ordem = ordem And _
                                                                 x.idDisciplina = idDisciplina And x.idGrupo = idGrupo)
            If DTOMatriz Is Nothing Then Continue For

            Dim NewCorresp As New InovarDal.DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario
            NewCorresp.Fk_MatrizCurricular = idMatriz
            NewCorresp.Fk_TipoDisciplina = DTOMatriz.idTipo

            col.Add(NewCorresp)
        Next
        ' All new correspondences are saved together after the loop.
        col.BatchSave()
    End Sub

    ''' <summary>
    ''' Separate once-only entry point with its own task id. It fixes the year's offers in two
    ''' passes, FK_Ano 16 and then 14/15, which work on disjoint classes.
    ''' </summary>
    Public Sub RunCorrecoes(anoLectivo As Integer)
        Dim RM As New DALIDENT.RegistosDeManutencao(DALIDENT.RegistosDeManutencao.Columns.Id_Tarefa, "1cb7305c-161a-435a-8a78-ac5c0de1a111")

        If Not RM.IsNew Then
            Return
        End If

        RM.Id_Tarefa = "1cb7305c-161a-435a-8a78-ac5c0de1a111"
        RM.Descricao = "Corrige Cursos Secundario Para Novo DL."
        RM.Aplicacao = "Regular"
        ' As in Run, the record is saved before the corrections run.
        RM.Save()

        CorrigeMatriculas12Ano(anoLectivo)
        CorrigeMatriculas1011Anos(anoLectivo)
    End Sub

    ''' <summary>
    ''' For classes of FK_Ano 14 or 15 whose type-2 offers cover more than one of disciplines 13–16,
    ''' offers at the lowest weekly load stay, and the other option-group offers move to the type-4
    ''' matrix row of the same course, discipline and group.
    ''' </summary>
    Private Sub CorrigeMatriculas1011Anos(anoLectivo As Integer)
        Dim SQL As String = "SELECT PK_Turma, FK_Ano, Designacao, COUNT(distinct FK_Disciplina) " &
                            "FROM M_Turma " &
                            "JOIN M_OfertaCurricular ON PK_Turma = FK_Turma " &
                            "JOIN C_MatrizCurricular ON FK_MatrizCurricular = PK_MatrizCurricular " &
                            "JOIN C_CorrespondenciaTipoDisciplinasSecundario c ON PK_MatrizCurricular = c.Fk_MatrizCurricular " &
                            "WHERE FK_Ano IN (14, 15) AND FK_Disciplina IN (13, 14, 15, 16) AND Fk_TipoDisciplina = 2 AND AnoLectivo = @anoLectivo " &
                            "GROUP BY PK_Turma, FK_Ano, Designacao " &
                            "HAVING COUNT(DISTINCT FK_Disciplina) > 1"

        Dim dtTurmasSoluveis As DataTable = Q(BdItem.Basico, SQL, Parameter("anoLectivo", anoLectivo))

        For Each dr As DataRow In dtTurmasSoluveis.Rows
            Dim IdTurma As Integer = dr("PK_Turma")

            SQL = "SELECT FK_Curso, PK_OfertaCurricular, FK_Disciplina, FK_GrupoOpcaoDisciplinar, PK_MatrizCurricular, CargaHorariaSemanal " &
                  "FROM M_OfertaCurricular " &
                  "JOIN C_MatrizCurricular ON FK_MatrizCurricular = PK_MatrizCurricular " &
                  "WHERE FK_Turma = @idTurma " &
                  "And FK_GrupoOpcaoDisciplinar <> 0 " &
                  "ORDER BY CargaHorariaSemanal ASC"

            Dim dtMapeaGrupo As DataTable = Q(BdItem.Basico, SQL, Parameter("idTurma", IdTurma))
            ' A class with no option-group offers has nothing to compare and is skipped.
            If dtMapeaGrupo.Rows.Count = 0 Then Continue For
            ' Rows are ordered by weekly load ascending, so the first row holds the minimum.
            Dim cargaMinima As Integer = dtMapeaGrupo.Rows(0)("CargaHorariaSemanal")

            ' E.g. loads 3, 3 and 5 give a minimum of 3, so only the offer at 5 is repointed; when
            ' all loads are equal nothing changes.
            Dim lista() As DataRow = dtMapeaGrupo.Select("CargaHorariaSemanal <> " & cargaMinima)
            For Each DataRowDerrados As DataRow In lista

                Dim IDoferta As Integer = DataRowDerrados("PK_OfertaCurricular")
                Dim IDcurso As Integer = DataRowDerrados("FK_Curso")
                Dim IDdisciplina As Integer = DataRowDerrados("FK_Disciplina")
                Dim IDgrupo As Integer = DataRowDerrados("FK_GrupoOpcaoDisciplinar")
                Dim idMatrizCorrecta As Integer = DaIDMatrizDisciplinaCurso1011(IDdisciplina, IDgrupo, IDcurso)

                ' An offer without a type-4 counterpart is left as it is.
                If idMatrizCorrecta = 0 Then Continue For
                X(BdItem.Basico, "UPDATE M_OfertaCurricular SET Fk_MatrizCurricular = @idMatrizCorrecto WHERE Pk_OfertaCurricular = @idOferta ", Parameter("idMatrizCorrecto", idMatrizCorrecta), Parameter("idOferta", IDoferta))
            Next
        Next

    End Sub

    ''' <summary>
    ''' Offers in classes of FK_Ano 16 for disciplines 13–16 whose matrix type is not 5 or 6 are
    ''' repointed to a type-5 or type-6 row of the same course, discipline and group; without one
    ''' they stay unchanged.
    ''' </summary>
    Private Sub CorrigeMatriculas12Ano(anoLectivo As Integer)
        Dim SQL As String = "SELECT distinct FK_Curso, FK_Disciplina, FK_GrupoOpcaoDisciplinar, PK_OfertaCurricular " &
                            "FROM M_Turma " &
                            "JOIN M_OfertaCurricular ON PK_Turma = FK_Turma " &
                            "JOIN C_MatrizCurricular ON FK_MatrizCurricular = PK_MatrizCurricular " &
                            "JOIN C_CorrespondenciaTipoDisciplinasSecundario c ON PK_MatrizCurricular = c.Fk_MatrizCurricular " &
                            "WHERE FK_Ano = 16 AND FK_Disciplina IN (13, 14, 15, 16) AND Fk_TipoDisciplina NOT IN (5, 6) AND AnoLectivo = @anoLectivo"

        Dim dtTurmasSoluveis As DataTable = Q(BdItem.Basico, SQL, Parameter("anoLectivo", anoLectivo))


        If dtTurmasSoluveis.Rows.Count = 0 Then Exit Sub
        For Each DataRowDerrados As DataRow In dtTurmasSoluveis.Rows

            Dim IDcurso As Integer = DataRowDerrados("FK_Curso")
            Dim IDdisciplina As Integer = DataRowDerrados("FK_Disciplina")
            Dim IDgrupo As Integer = DataRowDerrados("FK_GrupoOpcaoDisciplinar")
            Dim IDoferta As Integer = DataRowDerrados("PK_OfertaCurricular")
            Dim correctMatriz As Integer = DaIDMatrizDisciplinaCurso12(IDdisciplina, IDgrupo, IDcurso)

            If correctMatriz = 0 Then Continue For
            X(BdItem.Basico, "UPDATE M_OfertaCurricular SET Fk_MatrizCurricular = @idCorrectoMatriz WHERE Pk_OfertaCurricular = @idOferta ", Parameter("idCorrectoMatriz", correctMatriz), Parameter("idOferta", IDoferta))
        Next
    End Sub

    ''' <summary>
    ''' Returns the key of a matrix row of the course with this discipline and group and type 5 or
    ''' 6, or 0 when none exists; with several, the first returned row wins, and no ORDER BY fixes
    ''' which.
    ''' </summary>
    Private Function DaIDMatrizDisciplinaCurso12(idDisciplina As Integer, idGrupo As Integer, idCurso As Integer) As Integer
        Dim SQL As String = "SELECT DISTINCT PK_MatrizCurricular " &
                            "FROM C_MatrizCurricular " &
                            "JOIN C_CorrespondenciaTipoDisciplinasSecundario ON PK_MatrizCurricular = Fk_MatrizCurricular " &
                            "WHERE FK_Disciplina = @idDisciplina " &
                            "AND FK_GrupoOpcaoDisciplinar = @idGrupo " &
                            "AND Fk_TipoDisciplina IN (5, 6) " &
                            "AND FK_Curso = @idCurso"

        Dim dt As DataTable = Q(BdItem.Basico, SQL, Parameter("idDisciplina", idDisciplina), Parameter("idCurso", idCurso), Parameter("idGrupo", idGrupo))
        If dt.Rows.Count = 0 Then Return 0

        ' The single column is converted implicitly to Integer on return.
        Return dt.Rows(0)(0)
    End Function

    ''' <summary>
    ''' Same lookup as DaIDMatrizDisciplinaCurso12 but restricted to type 4; 0 when none exists,
    ''' first returned row otherwise.
    ''' </summary>
    Private Function DaIDMatrizDisciplinaCurso1011(idDisciplina As Integer, idGrupo As Integer, idCurso As Integer) As Integer
        Dim SQL As String = "SELECT DISTINCT PK_MatrizCurricular " &
                            "FROM C_MatrizCurricular " &
                            "JOIN C_CorrespondenciaTipoDisciplinasSecundario ON PK_MatrizCurricular = Fk_MatrizCurricular " &
                            "WHERE FK_Disciplina = @idDisciplina " &
                            "AND FK_GrupoOpcaoDisciplinar = @idGrupo " &
                            "AND Fk_TipoDisciplina = 4 " &
                            "AND FK_Curso = @idCurso"

        Dim dt As DataTable = Q(BdItem.Basico, SQL, Parameter("idDisciplina", idDisciplina), Parameter("idGrupo", idGrupo), Parameter("idCurso", idCurso))
        If dt.Rows.Count = 0 Then Return 0

        Return dt.Rows(0)(0)
    End Function
End Class
End Namespace
