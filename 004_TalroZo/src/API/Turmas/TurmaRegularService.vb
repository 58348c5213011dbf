' Assembles, for a teacher, the classes they direct or currently teach and the subjects of a class
' or of one student, across the regular, professional and recurrent subsystems.
' GetListaTurmasDoProfessorActivoOuDT starts from the regular list and appends the professional
' and recurrent lists only when those subsystems are enabled. GetDisciplinas, GetDisciplinasAluno
' and GetTurmas each branch on the AppItem value to a per-subsystem method and return an empty
' collection for any other value. GetDisciplinasProfessorAluno combines the first two, keeping a
' student's subjects whose IdOfertaTurno also appears among the teacher's. The methods keep no
' state between calls; each one queries the database afresh.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.[Shared]
Imports TalroZo.API.Models
Imports TalroZo.GLOBAL_
Imports TalroZo.SEGURANCA
Imports SubSonic

Namespace API.Turmas
    Public Class TurmaRegularService
        ''' <summary>
        ''' Regular classes come first, already sorted by year and name, then the professional and
        ''' recurrent lists in the order those services return them. Both extra lists are requested
        ''' with the name prefix flag set to True, so a professional class shows as, for example,
        ''' "Prof- 10º - A".
        ''' </summary>
        Public Function GetListaTurmasDoProfessorActivoOuDT(ByVal idProf As Integer, ByVal anoLetivo As Integer) As List(Of TurmaSimples)
            Dim lstResultados As List(Of TurmaSimples)
            lstResultados = DaListaTurmasDoProfessorActivoOuDTRegular(idProf, anoLetivo)
            ' AddRange extends the list built by the regular method, which is a fresh list made by
            ' ToList, so no other caller's list is changed.
            If SubSistema.TemProfissional(False) Then lstResultados.AddRange(DaListaTurmasDoProfessorActivoOuDTProfissional(idProf, anoLetivo, True))
            If SubSistema.TemRecorrente() Then lstResultados.AddRange(New RecorrenteAPIService().DaListaTurmasDoProfessorActivoOuDT(idProf, anoLetivo, True))
            Return lstResultados
        End Function
        ''' <summary>
        ''' A class qualifies in the given school year if the teacher is its class director, or has
        ''' an OfertaProfessor row marked active whose Inicio..Fim range contains today. Because the
        ''' query uses inner joins, a class appears only if it has at least one OfertaProfessor row,
        ''' even when the teacher is its director.
        ''' </summary>
        Public Function DaListaTurmasDoProfessorActivoOuDTRegular(ByVal pkProfessor As Integer, ByVal anoLectivo As Integer) As List(Of TurmaSimples)
            Dim util As New GLOBAL_.UtilService
            Dim lstResultados As List(Of TurmaSimples)
            Dim qx As String
            qx = DALENSINOBASICO.DB.Select("DISTINCT " & Turma.Pk_TurmaColumn.QualifiedName & " Id",
                      Turma.DesignacaoColumn.QualifiedName & " Nome ",
                      Turma.Fk_AnoColumn.QualifiedName & " IdAno",
                      Turma.Fk_ProfessorDirectorTurmaColumn.QualifiedName & " IdDiretorTurma").
                    From(Turma.Schema).
                    InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                    InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                    InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).BuildSqlStatement
            ' The year and professor are bound as parameters, while the column names come from the
            ' generated schema.
            qx &= " WHERE " & Turma.AnoLectivoColumn.QualifiedName & " = @anoLectivo"
            qx &= " AND (" & Turma.Fk_ProfessorDirectorTurmaColumn.QualifiedName & " = @pkProfessor" &
                  " OR (" & OfertaProfessor.Fk_ProfessorColumn.QualifiedName & " = @pkProfessor" &
                    " AND " & OfertaProfessor.ActivoColumn.QualifiedName & "= 1" &
                    " AND " & "(@Now BETWEEN {0} AND {1})".FormatWith(OfertaProfessor.Columns.Inicio, OfertaProfessor.Columns.Fim) &
                  "))"

            ' DISTINCT on the four selected columns collapses the several offer and shift rows
            ' that join to the same class.
            Dim tResultados As List(Of TurmaSimples) = SQL.Q(BdItem.Regular, qx, SQL.Parameter("anoLectivo", anoLectivo), SQL.Parameter("pkProfessor", pkProfessor), SQL.Parameter("Now", Now.Date)).ToTypedList(Of TurmaSimples)
            ' Year names are fetched in one batch for all returned years rather than once per
            ' class.
            Dim hashAno As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar(tResultados.Select(Function(x) x.IdAno))
            ' The class directors are loaded in one IN query keyed by IdDiretorTurma. Zero ids and
            ' repeated ids are included in the list, and the lookup below simply finds no match
            ' for them.
            Dim lstDiretores As List(Of DALIDENT.Professor) = New DALIDENT.ProfessorCollection().Where(DALIDENT.Professor.Columns.Pk_Professor, SubSonic.Comparison.In, (tResultados.Select(Function(f) f.IdDiretorTurma))).Load.GetList()
            For Each turmaItem As TurmaSimples In tResultados
                ' A class whose year has no entry in hashAno stays in the result untouched: no
                ' year prefix, no IsDT, and no Aplicacao or AnoLetivo set.
                If Not hashAno.ContainsKey(turmaItem.IdAno) Then Continue For
                Dim anoT As DALIDENT.NomeAnoEscolar = hashAno(turmaItem.IdAno)
                Dim nomeAnoAbreviado As String = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(turmaItem.IdAno, anoLectivo, anoT)
                Dim iPkDt As Integer = turmaItem.IdDiretorTurma
                ' Zero means the class has no director, so the lookup is skipped and NomeDT and
                ' EmailDT keep their defaults.
                If turmaItem.IdDiretorTurma <> 0 Then
                    Dim directorTurma As DALIDENT.Professor = lstDiretores.Find(Function(x) x.Pk_Professor = iPkDt)
                    If directorTurma IsNot Nothing Then
                        turmaItem.NomeDT = directorTurma.Nome
                        turmaItem.EmailDT = directorTurma.Email
                    End If
                End If
                ' IsDT is True only when the class director is this teacher. A class reached only
                ' through a teaching assignment gets False.
                turmaItem.IsDT = iPkDt = pkProfessor
                ' The year abbreviation goes in front of the designation with " - " as the
                ' separator, so year abbreviation X and designation "A" give "X - A".
                ' GetTurmas_Regular uses a single space for the same join.
                turmaItem.Nome = nomeAnoAbreviado & " - " & turmaItem.Nome
                turmaItem.Aplicacao = AppItem.ProfessorSec
                turmaItem.AnoLetivo = anoLectivo
            Next
            ' Sorting runs after the renaming, so ThenBy orders by the prefixed name. Within one
            ' IdAno, every class shares the same prefix, so the result matches sorting by
            ' designation.
            lstResultados = tResultados.OrderBy(Function(x) x.IdAno).ThenBy(Function(x) x.Nome).ToList()
            Return lstResultados
        End Function
        ''' <summary>
        ''' This mirrors the regular query against the professional database, using ProfessorTurno
        ''' instead of OfertaProfessor. Unlike the regular method, it does not sort the result.
        ''' </summary>
        Public Function DaListaTurmasDoProfessorActivoOuDTProfissional(ByVal pkProfessor As Integer, ByVal anoLectivo As Integer, ByVal prefixoNomeTurma As Boolean) As List(Of TurmaSimples)
            Dim util As New GLOBAL_.UtilService
            Dim lstResultados As List(Of TurmaSimples)
            Dim qx As String
            qx = BriteRix.DAL.DB.Select("DISTINCT " & BriteRix.DAL.Turma.Pk_TurmaColumn.QualifiedName & " Id",
                                                  BriteRix.DAL.Turma.DesignacaoColumn.QualifiedName & " Nome",
                                                  BriteRix.DAL.Turma.Fk_AnoColumn.QualifiedName & " IdAno",
                                                  BriteRix.DAL.Turma.Fk_ProfessorDirectorTurmaColumn.QualifiedName & " IdDiretorTurma").
                    From(BriteRix.DAL.Turma.Schema).
                    InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, BriteRix.DAL.Turma.Pk_TurmaColumn).
                    InnerJoin(BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn, BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn).
                    InnerJoin(BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn).BuildSqlStatement
            qx &= " WHERE " & BriteRix.DAL.Turma.AnoLectivoColumn.QualifiedName & " = @anoLectivo"
            qx &= " AND (" & BriteRix.DAL.Turma.Fk_ProfessorDirectorTurmaColumn.QualifiedName & " = @pkProfessor" &
                  " OR (" & BriteRix.DAL.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & " = @pkProfessor" &
                    " AND " & BriteRix.DAL.ProfessorTurno.ActivoColumn.QualifiedName & "= 1" &
                    " AND " & "(@Now BETWEEN {0} AND {1})".FormatWith(BriteRix.DAL.ProfessorTurno.Columns.Inicio, BriteRix.DAL.ProfessorTurno.Columns.Fim) &
                  "))"

            ' The same inclusive date filter applies here, with @Now bound to today's date.
            Dim tResultados As List(Of TurmaSimples) = SQL.Q(BdItem.Profissional, qx, SQL.Parameter("anoLectivo", anoLectivo), SQL.Parameter("pkProfessor", pkProfessor), SQL.Parameter("Now", Now.Date)).ToTypedList(Of TurmaSimples)
            ' Directors are looked up in DALIDENT.Professor even though the classes come from the
            ' professional database. The professional Fk_ProfessorDirectorTurma is therefore
            ' matched directly against DALIDENT's Pk_Professor.
            Dim lstDiretores As List(Of DALIDENT.Professor) = New DALIDENT.ProfessorCollection().Where(DALIDENT.Professor.Columns.Pk_Professor, SubSonic.Comparison.In, (tResultados.Select(Function(f) f.IdDiretorTurma))).Load.GetList()
            For Each turmaItem As TurmaSimples In tResultados
                Dim iPkDt As Integer = turmaItem.IdDiretorTurma
                If turmaItem.IdDiretorTurma <> 0 Then
                    Dim directorTurma As DALIDENT.Professor = lstDiretores.Find(Function(x) x.Pk_Professor = iPkDt)
                    If directorTurma IsNot Nothing Then
                        turmaItem.NomeDT = directorTurma.Nome
                        turmaItem.EmailDT = directorTurma.Email
                    End If
                End If
                ' Only the three curricular years 10, 11 and 12 get a label. Any other IdAno
                ' leaves tipoAno empty, so designation "A" becomes " - A".
                Dim tipoAno As String = ""
                If (turmaItem.IdAno = BriteRix.DAL.AnoCurricular.Décimo) Then tipoAno = "10º"
                If (turmaItem.IdAno = BriteRix.DAL.AnoCurricular.Undécimo) Then tipoAno = "11º"
                If (turmaItem.IdAno = BriteRix.DAL.AnoCurricular.Décimo_segundo) Then tipoAno = "12º"
                turmaItem.IsDT = iPkDt = pkProfessor
                turmaItem.Nome = tipoAno & " - " & turmaItem.Nome
                ' With prefixoNomeTurma set, the "Prof- " marker goes in front of the year label,
                ' for example "Prof- 11º - B".
                If prefixoNomeTurma Then
                    turmaItem.Nome = "Prof- " & turmaItem.Nome
                End If
                turmaItem.Aplicacao = AppItem.ProfissionalProf
                turmaItem.AnoLetivo = anoLectivo
            Next
            lstResultados = tResultados
            Return lstResultados
        End Function
        Public Shared Function IsDiretorTurma(ByVal idProf As Integer, ByVal aplicacao As AppItem, ByVal idTurma As Integer) As Boolean
            Return GLOBAL_.TurmaService.IsDiretorTurma(idProf, aplicacao, idTurma)
        End Function
        ''' <summary>
        ''' A class director (isDT True) gets every enrolment linked to any offer shift of the
        ''' class. Any other teacher gets only the enrolments in shifts where they have an
        ''' OfertaProfessor row whose Inicio..Fim range contains the current moment.
        ''' </summary>
        Public Shared Function GetIdsMatriculasTurmaProfessor_Regular(ByVal idTurma As Integer, ByVal idProfessor As Integer, ByVal isDT As Boolean) As List(Of Integer)
            Dim query As SqlQuery = DALENSINOBASICO.DB.Select("Distinct " & Matricula.Columns.Pk_Matricula).
            From(OfertaProfessor.Schema).
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
            InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
            InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
            Where(Turma.Columns.Pk_Turma).IsEqualTo(idTurma)

            ' This filter uses Date.Now with its time of day and does not check the Activo column,
            ' unlike the class-list query.
            If Not isDT Then
                query.And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor).
                And(OfertaProfessor.InicioColumn.QualifiedName).IsLessThanOrEqualTo(Date.Now).
                And(OfertaProfessor.FimColumn.QualifiedName).IsGreaterThanOrEqualTo(Date.Now)
            End If

            ' The ids are read from the first table of the dataset through the MilaLia Distinct
            ' extension on the Pk_Matricula column.
            Return query.ExecuteDataSet.Tables(0).Distinct(Matricula.Columns.Pk_Matricula)
        End Function
        ''' <summary>
        ''' comTodosTurnos is only forwarded to the professional and recurrent paths. The regular
        ''' path has no such parameter.
        ''' </summary>
        Public Shared Function GetDisciplinas(ByVal idTurma As Integer, aplicacao As AppItem, ByVal idProfessor As Integer, ByVal soDisciplinasDoProfessor As Boolean, comTodosTurnos As Boolean) As List(Of DisciplinaTurma)
            If aplicacao = AppItem.ProfessorSec Then
                Return GetDisciplinas_Regular(idTurma, idProfessor, soDisciplinasDoProfessor)
            ElseIf aplicacao = AppItem.ProfissionalProf Then
                Return GetDisciplinas_Profissional(idTurma, idProfessor, soDisciplinasDoProfessor, comTodosTurnos)
            ElseIf aplicacao = AppItem.Recorrente Then
                Return GetDisciplinas_Recorrente(idTurma, idProfessor, soDisciplinasDoProfessor, comTodosTurnos)
            End If
            Return New List(Of DisciplinaTurma)
        End Function
        ''' <summary>
        ''' The director check runs only when soDisciplinasDoProfessor is False. When it is True,
        ''' isDT stays False, so a director still gets only the subjects they teach.
        ''' </summary>
        Public Shared Function GetDisciplinas_Regular(ByVal idTurma As Integer, ByVal idProfessor As Integer, ByVal soDisciplinasDoProfessor As Boolean) As List(Of DisciplinaTurma)
            Dim lstR As New List(Of DisciplinaTurma)
            Dim isDT As Boolean = False
            If Not soDisciplinasDoProfessor Then
                isDT = IsDiretorTurma(idProfessor, AppItem.ProfessorSec, idTurma)
            End If
            Dim lstDiscProfAno As List(Of EnsinoBasico.TurmaService.DisciplinaTurma) = New EnsinoBasico.TurmaService().GetDisciplinasDaTurmaEProf(idTurma, idProfessor, isDT)
            ' Ordem is a running counter from 1 that follows the order returned by
            ' GetDisciplinasDaTurmaEProf, not a stored order value.
            Dim ordem As Integer = 1
            For Each discTurma As EnsinoBasico.TurmaService.DisciplinaTurma In lstDiscProfAno
                Dim disc As New DisciplinaTurma
                disc.Id = discTurma.PK_Disciplina
                disc.IdGrupoOpcao = discTurma.PK_GrupoOpcaoDisciplinar
                disc.IdOfertaTurno = discTurma.PK_OfertaTurno
                disc.Nome = discTurma.Disciplina
                disc.Ordem = ordem
                disc.Turno = discTurma.Turno
                lstR.Add(disc)
                ordem += 1
            Next
            Return lstR
        End Function
        ''' <summary>
        ''' The professional service takes the inverse of isDT as its third argument. The regular
        ''' path passes isDT itself.
        ''' </summary>
        Public Shared Function GetDisciplinas_Profissional(ByVal idTurma As Integer, ByVal idProfessor As Integer, ByVal soDisciplinasDoProfessor As Boolean, comTodosTurnos As Boolean) As List(Of DisciplinaTurma)
            Dim isDT As Boolean = False
            If Not soDisciplinasDoProfessor Then
                isDT = IsDiretorTurma(idProfessor, AppItem.ProfissionalProf, idTurma)
            End If
            Dim lstDisciplinas As New List(Of DisciplinaTurma)
            Dim lstOfertas As List(Of BriteRix.DALDTOs.DTODisciplinasProfessorMenuSumariosWeb) = New BriteRix.DAL.ProfessorWebServise().DaListaDisciplinasProfessorMenuSumariosWeb(idTurma, idProfessor, Not isDT)
            For Each od In lstOfertas
                If Not comTodosTurnos AndAlso od.Nome_Disciplina.Contains("<Todos") Then Continue For
                Dim disc As New DisciplinaTurma
                disc.Id = od.PK_Disciplina
                disc.IdOfertaTurno = od.FK_OfertaTurno
                disc.Nome = od.Nome_Disciplina
                disc.Ordem = od.Ordem_Disciplina
                disc.Turno = 0
                lstDisciplinas.Add(disc)
            Next
            Return lstDisciplinas
        End Function
        ''' <summary>
        ''' This matches the professional version, but the offers come from the recurrent
        ''' ProfessorService.
        ''' </summary>
        Public Shared Function GetDisciplinas_Recorrente(ByVal idTurma As Integer, ByVal idProfessor As Integer, ByVal soDisciplinasDoProfessor As Boolean, comTodosTurnos As Boolean) As List(Of DisciplinaTurma)
            Dim isDT As Boolean = False
            If Not soDisciplinasDoProfessor Then
                isDT = IsDiretorTurma(idProfessor, AppItem.Recorrente, idTurma)
            End If
            Dim lstDisciplinas As New List(Of DisciplinaTurma)
            Dim lstOfertas As List(Of BriteRix.DALDTOs.DTODisciplinasProfessorMenuSumariosWeb) = New RecorrenteService.Services.ProfessorService().DaListaDisciplinasProfessorMenuSumariosWeb(idTurma, idProfessor, Not isDT)
            For Each od In lstOfertas
                If Not comTodosTurnos AndAlso od.Nome_Disciplina.Contains("<Todos") Then Continue For
                Dim disc As New DisciplinaTurma
                disc.Id = od.PK_Disciplina
                disc.IdOfertaTurno = od.FK_OfertaTurno
                disc.Nome = od.Nome_Disciplina
                disc.Ordem = od.Ordem_Disciplina
                disc.Turno = 0
                lstDisciplinas.Add(disc)
            Next
            Return lstDisciplinas
        End Function
        Public Shared Function GetDisciplinasProfessorAluno(ByVal idTurma As Integer, ByVal aplicacao As AppItem, ByVal idProfessor As Integer, ByVal idMatricula As Integer) As List(Of DisciplinaTurma)
            'Não fazer este filtro por serviço porque o professor (DT) pode querer ver as classificações das disciplinas dos outros professores
            Dim ds_Prof As List(Of DisciplinaTurma) = GetDisciplinas(idTurma, aplicacao, idProfessor, True, False)
            Dim ds_Aluno As List(Of DisciplinaTurma) = GetDisciplinasAluno(idTurma, aplicacao, idMatricula)
            ' If either side is Nothing, the method returns an empty list rather than throwing.
            If ds_Prof Is Nothing OrElse ds_Aluno Is Nothing Then Return New List(Of DisciplinaTurma)
            'FIltro lista do aluno optendo as disciplinas que o professor leciona
            Return ds_Aluno.Where(Function(x) ds_Prof.Any(Function(z) z.IdOfertaTurno = x.IdOfertaTurno)).ToList
        End Function
        ''' <summary>
        ''' Any AppItem outside the three handled values yields an empty list.
        ''' </summary>
        Public Shared Function GetDisciplinasAluno(ByVal idTurma As Integer, ByVal aplicacao As AppItem, ByVal idMatricula As Integer) As List(Of DisciplinaTurma)
            If aplicacao = AppItem.ProfessorSec Then
                Return GetDisciplinasAluno_Regular(idTurma, idMatricula)
            ElseIf aplicacao = AppItem.ProfissionalProf Then
                Return GetDisciplinasAluno_Profissional(idTurma, idMatricula)
            ElseIf aplicacao = AppItem.Recorrente Then
                Return GetDisciplinasAluno_Recorrente(idTurma, idMatricula)
            End If
            Return New List(Of DisciplinaTurma)
        End Function
        ''' <summary>
        ''' The query groups by the offer, subject, matrix, class, enrolment situation and
        ''' enrolment. Pk_OfertaTurno and Numero are taken with Max, and each maximum is computed
        ''' separately, so for a student in two shifts of one offer they may come from different
        ''' shifts. Because Fk_Matricula is a grouping column, calling with idMatricula 0 or less
        ''' returns each subject once per enrolled student.
        ''' </summary>
        Public Shared Function GetDisciplinasAluno_Regular(ByVal idTurma As Integer, ByVal idMatricula As Integer) As List(Of DisciplinaTurma)
            Dim lstDisciplinas As New List(Of DisciplinaTurma)
            Dim q As String = DALENSINOBASICO.DB.Select(
                                            New Aggregate(OfertaCurricular.Pk_OfertaCurricularColumn, "Pk_OfertaCurricular", AggregateFunction.GroupBy),
                                            New Aggregate(Disciplina.NomeExtensoColumn, "NomeExtenso", AggregateFunction.GroupBy),
                                            New Aggregate(Disciplina.NomeReduzidoColumn, "NomeReduzido", AggregateFunction.GroupBy),
                                            New Aggregate(Disciplina.Pk_DisciplinaColumn, "Pk_Disciplina", AggregateFunction.GroupBy),
                                            New Aggregate(MatrizCurricular.Pk_MatrizCurricularColumn, "Pk_MatrizCurricular", AggregateFunction.GroupBy),
                                            New Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", AggregateFunction.GroupBy),
                                            New Aggregate(MatrizCurricular.OrdemColumn, "Ordem", AggregateFunction.GroupBy),
                                            New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                                            New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, AggregateFunction.GroupBy),
                                            New Aggregate(LinhaMatricula.Fk_MatriculaColumn, AggregateFunction.GroupBy),
                                            New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "Pk_OfertaTurno", AggregateFunction.Max),
                                            New Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.Max)).
                        From(LinhaMatricula.Schema).
                        InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                        InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                        InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                        InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).BuildSqlStatement()

            ' The filters are appended as HAVING because the generated statement ends in the
            ' grouping. Fk_Turma and Fk_SituacaoMatricula are grouping columns, so HAVING can test
            ' them. Lines whose situation is 5 are excluded.
            q &= " HAVING " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @idTurma AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5"
            ' The enrolment filter is added only for a positive id. @idMatricula is still bound
            ' below even when the SQL does not use it.
            If idMatricula > 0 Then q &= " AND " & LinhaMatricula.Columns.Fk_Matricula & " = @idMatricula"
            ' Rows are ordered by the matrix Ordem. That value is copied to Ordem as is, not
            ' renumbered.
            q &= " ORDER BY " & MatrizCurricular.Columns.Ordem

            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, q, SQL.Parameter("idTurma", idTurma), SQL.Parameter("idMatricula", idMatricula))
            For Each row As DataRow In dt.Rows
                ' The display name is the full subject name followed by whatever
                ' ConstroiGrupoOpcaoDisciplinar returns for the option group, which is passed 0
                ' when the column is empty.
                Dim disciplinaNome As String = CStr(row.Item("NomeExtenso")) & EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(row.Try("Fk_GrupoOpcaoDisciplinar", 0), False)
                Dim o As New DisciplinaTurma
                o.Nome = disciplinaNome
                o.Id = row.Try("Pk_Disciplina", 0)
                o.IdGrupoOpcao = row.Try("Fk_GrupoOpcaoDisciplinar", 0)
                o.IdOfertaTurno = row.Try("Pk_OfertaTurno", 0)
                o.Ordem = row.Try("Ordem", 0)
                ' Turno defaults to 1 when Numero cannot be read, while the other numeric fields
                ' default to 0.
                o.Turno = row.Try("Numero", 1)
                lstDisciplinas.Add(o)
            Next
            Return lstDisciplinas
        End Function
        ''' <summary>
        ''' The enrolment id is first turned into a student id, because the professional service
        ''' looks up subjects by class and student rather than by enrolment.
        ''' </summary>
        Public Shared Function GetDisciplinasAluno_Profissional(ByVal idTurma As Integer, ByVal idMatricula As Integer) As List(Of DisciplinaTurma)
            Dim lstDisciplinas As New List(Of DisciplinaTurma)
            Dim idAluno As Integer = New BriteRix.DAL.MatriculaService().GetIDAlunoPelaMatricula(idMatricula)
            Dim dt As List(Of BriteRix.DALDTOs.DTODisciplinaTurmaAluno) = New BriteRix.DAL.TurmaWebService().DaListaDisciplinasAlunoTurmaFrequenta(idTurma, idAluno)
            For Each row As BriteRix.DALDTOs.DTODisciplinaTurmaAluno In dt
                Dim o As New DisciplinaTurma
                o.Id = row.Pk_Disciplina
                o.IdOfertaTurno = row.PK_OfertaTurno
                o.Nome = row.NomeExtenso
                o.Ordem = row.Ordem
                o.Turno = row.Turno
                lstDisciplinas.Add(o)
            Next
            Return lstDisciplinas
        End Function
        ''' <summary>
        ''' This is the regular student-subject query run against the recurrent database, with the
        ''' same HAVING filters, the same situation-5 exclusion and the same ordering.
        ''' </summary>
        Public Shared Function GetDisciplinasAluno_Recorrente(ByVal idTurma As Integer, ByVal idMatricula As Integer) As List(Of DisciplinaTurma)
            Dim lstDisciplinas As New List(Of DisciplinaTurma)

            Dim q As String = InovarRecorrenteDAL.DAL.DB.Select(
                                            New Aggregate(InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, "Pk_OfertaCurricular", AggregateFunction.GroupBy),
                                            New Aggregate(InovarRecorrenteDAL.DAL.Disciplina.NomeExtensoColumn, "NomeExtenso", AggregateFunction.GroupBy),
                                            New Aggregate(InovarRecorrenteDAL.DAL.Disciplina.NomeReduzidoColumn, "NomeReduzido", AggregateFunction.GroupBy),
                                            New Aggregate(InovarRecorrenteDAL.DAL.Disciplina.Pk_DisciplinaColumn, "Pk_Disciplina", AggregateFunction.GroupBy),
                                            New Aggregate(InovarRecorrenteDAL.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, "Pk_MatrizCurricular", AggregateFunction.GroupBy),
                                            New Aggregate(InovarRecorrenteDAL.DAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", AggregateFunction.GroupBy),
                                            New Aggregate(InovarRecorrenteDAL.DAL.MatrizCurricular.OrdemColumn, "Ordem", AggregateFunction.GroupBy),
                                            New Aggregate(InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                                            New Aggregate(InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn, AggregateFunction.GroupBy),
                                            New Aggregate(InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn, AggregateFunction.GroupBy),
                                            New Aggregate(InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn, "Pk_OfertaTurno", AggregateFunction.Max),
                                            New Aggregate(InovarRecorrenteDAL.DAL.OfertaTurno.NumeroColumn, AggregateFunction.Max)).
                        From(InovarRecorrenteDAL.DAL.LinhaMatricula.Schema).
                        InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn, InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
                        InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                        InnerJoin(InovarRecorrenteDAL.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_MatrizCurricularColumn).
                        InnerJoin(InovarRecorrenteDAL.DAL.Disciplina.Pk_DisciplinaColumn, InovarRecorrenteDAL.DAL.MatrizCurricular.Fk_DisciplinaColumn).BuildSqlStatement()

            q &= " HAVING " & InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @idTurma AND " & InovarRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5"
            If idMatricula > 0 Then q &= " AND " & InovarRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_Matricula & " = @idMatricula"
            q &= " ORDER BY " & InovarRecorrenteDAL.DAL.MatrizCurricular.Columns.Ordem

            ' The connection is the recurrent provider, while the column naming and row mapping
            ' match the regular version.
            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Recorrente, q, SQL.Parameter("idTurma", idTurma), SQL.Parameter("idMatricula", idMatricula))
            For Each row As DataRow In dt.Rows
                Dim disciplinaNome As String = CStr(row.Item("NomeExtenso")) & EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(row.Try("Fk_GrupoOpcaoDisciplinar", 0), False)
                Dim o As New DisciplinaTurma
                o.Nome = disciplinaNome
                o.Id = row.Try("Pk_Disciplina", 0)
                o.IdGrupoOpcao = row.Try("Fk_GrupoOpcaoDisciplinar", 0)
                o.IdOfertaTurno = row.Try("Pk_OfertaTurno", 0)
                o.Ordem = row.Try("Ordem", 0)
                o.Turno = row.Try("Numero", 1)
                lstDisciplinas.Add(o)
            Next
            Return lstDisciplinas
        End Function
        ''' <summary>
        ''' The second argument to Try is a new TurmaSimples, used as the fallback when pkTurma is
        ''' not in the dictionary. In that case the method returns that object's Nome rather than
        ''' throwing.
        ''' </summary>
        Public Shared Function TryGetNomeTurma(ByVal appItem As AppItem, pkTurma As Integer) As String
            Return GetNomesTurmas(appItem, {pkTurma}).Try(pkTurma, New TurmaSimples).Nome
        End Function
        ''' <summary>
        ''' Despite the name, this returns the full TurmaSimples objects built by GetTurmas, not
        ''' only their names.
        ''' </summary>
        Public Shared Function GetNomesTurmas(ByVal appItem As AppItem, ByVal pksTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, TurmaSimples)
            Return GetTurmas(appItem, pksTurma)
        End Function
        Public Shared Function GetNomesTurmas_Profissional(ByVal pksTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, TurmaSimples)
            Return GetNomesTurmas(AppItem.ProfissionalProf, pksTurma)
        End Function
        Public Shared Function GetNomesTurmas_Regular(ByVal pksTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, TurmaSimples)
            Return GetNomesTurmas(AppItem.ProfessorSec, pksTurma)
        End Function

        ''' <summary>
        ''' The recurrent case delegates to RecorrenteAPIService. Any AppItem outside the three
        ''' handled values returns an empty dictionary.
        ''' </summary>
        Public Shared Function GetTurmas(ByVal appItem As AppItem, ByVal pksTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, TurmaSimples)
            If appItem = AppItem.ProfessorSec Then
                Return GetTurmas_Regular(pksTurma)
            ElseIf appItem = AppItem.ProfissionalProf Then
                Return GetTurmas_Profissional(pksTurma)
            ElseIf appItem = AppItem.Recorrente Then
                Return RecorrenteAPIService.GetNomesTurmas(pksTurma)
            End If
            Return New Dictionary(Of Integer, TurmaSimples)
        End Function
        Private Shared Function GetTurmas_Profissional(ByVal pksTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, TurmaSimples)
            ' Designacao is read into Turma, so Nome can be rebuilt with the year label below.
            Dim l As List(Of TurmaSimples) = BriteRix.DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma & " Id",
                                                                              BriteRix.DAL.Turma.Columns.Fk_Ano & " IdAno",
                                                                              BriteRix.DAL.Turma.Columns.Designacao & " Turma ",
                                                                              BriteRix.DAL.Turma.Columns.Fk_ProfessorDirectorTurma & " IdDiretorTurma ").
                From(BriteRix.DAL.Turma.Schema).
                Where(BriteRix.DAL.Turma.Columns.Pk_Turma).In(pksTurma).ExecuteTypedList(Of TurmaSimples)()
            ' An empty id list, or ids with no rows, returns an empty dictionary before the year
            ' labels are built.
            If l.Count = 0 Then Return New Dictionary(Of Integer, TurmaSimples)
            ' Labels exist only for curricular years 10, 11 and 12.
            Dim lstTipoAnoProfissional As New Dictionary(Of Integer, String)
            lstTipoAnoProfissional.Add(BriteRix.DAL.AnoCurricular.Décimo, BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(BriteRix.DAL.AnoCurricular.Décimo, False))
            lstTipoAnoProfissional.Add(BriteRix.DAL.AnoCurricular.Undécimo, BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(BriteRix.DAL.AnoCurricular.Undécimo, False))
            lstTipoAnoProfissional.Add(BriteRix.DAL.AnoCurricular.Décimo_segundo, BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(BriteRix.DAL.AnoCurricular.Décimo_segundo, False))
            For Each t In l
                ' The dictionary indexer throws KeyNotFoundException for a class whose IdAno is
                ' not one of those three years.
                Dim tipoAno As String = lstTipoAnoProfissional(t.IdAno)
                t.Nome = tipoAno & " - " & t.Turma
                t.Aplicacao = AppItem.ProfissionalProf
                t.NomeAno = tipoAno
            Next
            ' GroupBy then First keeps one object per Id, so a repeated id cannot make
            ' ToDictionary fail on a duplicate key.
            Return l.GroupBy(Function(x) x.Id).ToDictionary(Function(x) x.Key, Function(z) z.First)
        End Function
        ''' <summary>
        ''' Rows are read in year then designation order, and the year name comes from the class's
        ''' own AnoLetivo column.
        ''' </summary>
        Private Shared Function GetTurmas_Regular(ByVal pksTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, TurmaSimples)
            Dim dic As New Dictionary(Of Integer, TurmaSimples)
            Dim l As List(Of TurmaSimples) = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma & " Id",
                                                                        DALENSINOBASICO.Turma.Columns.Fk_Ano & " IdAno",
                                                                        DALENSINOBASICO.Turma.Columns.Designacao & " Turma",
                                                                        DALENSINOBASICO.Turma.Columns.AnoLectivo & " AnoLetivo",
                                                                        DALENSINOBASICO.Turma.Columns.Fk_ProfessorDirectorTurma & " IdDiretorTurma").
                From(DALENSINOBASICO.Turma.Schema).
                Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).In(pksTurma).
                OrderAsc(DALENSINOBASICO.Turma.Columns.Fk_Ano).
                OrderAsc(DALENSINOBASICO.Turma.Columns.Designacao).
                ExecuteTypedList(Of TurmaSimples)()
            ' An empty dictionary is returned when nothing matched, so HashNomeAnoEscolar is never
            ' called with an empty set.
            If l.Count = 0 Then Return dic
            Dim hashAno As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar(l.Select(Function(x) x.IdAno))
            For Each t As TurmaSimples In l
                ' A class whose year has no name entry is left out of the dictionary entirely. The
                ' teacher class list keeps such classes instead.
                If Not hashAno.ContainsKey(t.IdAno) Then Continue For
                Dim anoT As DALIDENT.NomeAnoEscolar = hashAno(t.IdAno)
                Dim nomeAnoAbreviado As String = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(t.IdAno, t.AnoLetivo, anoT)
                ' Name and designation are joined with a single space here, for example year
                ' abbreviation X and designation "A" give "X A".
                t.Nome = nomeAnoAbreviado & " " & t.Turma
                t.Aplicacao = AppItem.ProfessorSec
                t.NomeAno = anoT.Designacao
                ' Assigning through the indexer means a repeated Id replaces the earlier entry
                ' instead of throwing.
                dic(t.Id) = t
            Next
            Return dic
        End Function
    End Class
End Namespace
