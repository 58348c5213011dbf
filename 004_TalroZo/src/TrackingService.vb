' Builds and caches a per-course, per-year report of how far each class shift has got through its
' planned teaching content, comparing summaries given against planned totals and against the
' lessons the timetable expects. Both public methods follow the same path: a structure query
' yields courses with their curriculum-matrix subjects and classes, each class's timetable is
' loaded once, then per subject the shift offerings, planned-content weights, last summarised
' topic and teacher names are queried into nested Curso objects. Results are stored through
' ModelPersister under a key from GetKey, and GetTrackingStucture reads that store before
' recomputing.
Imports System.Data.SqlClient
Imports i9.Services
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DataStructRegular
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports Newtonsoft.Json

''' <summary>
''' Holds no fields, so each call works only on its own local lists and on what ModelPersister has
''' stored under the tracking keys.
''' </summary>
Public Class TrackingService

  ''' <summary>
  ''' Returns the tracking model for one course and school year, served from the store unless
  ''' forcarrefresh is True, in which case it is rebuilt from the databases and saved again.
  ''' </summary>
  Public Function GetTrackingStucture(ByVal idCursoX As Integer, ByVal idAnoX As Integer, ByVal anoLetivo As Integer, Optional ByVal forcarrefresh As Boolean = False) As Curso
    ' Uses the same key format as SaveData, so a model saved by either public method for these
    ' three ids is found here.
    Dim key = GetKey(anoLetivo, idAnoX, idCursoX)
    Dim Models = ModelPersister.GetModels(Of Curso)(key)
    ' Any stored model is enough to skip the whole computation; its DataCalculo shows when it was
    ' built, and there is no check on its age here.
    If (Models.Any And forcarrefresh = False) Then
      Return Models.First().Value
    End If


    ' Collects one Curso per distinct (IdCurso, IdAno) pair; the query filters on both ids, so
    ' this list ends with at most one entry.
    Dim listaCursosExtracao As List(Of Curso) = New List(Of Curso)

    ' Joins course, curriculum matrix, subject, the optional secondary-type mapping and offering
    ' to class, keeping only classes of the given year and school year; the left outer join keeps
    ' subjects that have no type mapping, with a type of 0 after DataRows.Try.
    Dim descTable = GalmelioDal.DALENSINOBASICO.DB.Select(
                          "DISTINCT " & GalmelioDal.DALENSINOBASICO.Curso.Columns.Pk_Curso,
                          GalmelioDal.DALENSINOBASICO.Curso.Columns.Nome,
                          MatrizCurricular.Columns.Pk_MatrizCurricular,
                          MatrizCurricular.Columns.Fk_Disciplina,
                          MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                          CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina,
                          Disciplina.Columns.NomeExtenso,
                          Turma.Columns.Fk_Ano,
                          Turma.Columns.Pk_Turma).From(
        GalmelioDal.DALENSINOBASICO.Curso.Schema).InnerJoin(MatrizCurricular.Fk_CursoColumn, GalmelioDal.DALENSINOBASICO.Curso.Pk_CursoColumn).InnerJoin(
        Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).LeftOuterJoin(
        CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn,
        MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn,
                                                              MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).Where(
        Turma.Columns.Fk_Ano).IsEqualTo(idAnoX).And(GalmelioDal.DALENSINOBASICO.Curso.Columns.Pk_Curso).IsEqualTo(idCursoX).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteDataSet().Tables(0)


    ' Each row is one matrix subject in one class, so the same course and subject repeat once per
    ' class and are merged below.
    For Each row As DataRow In descTable.Rows
      Dim idc = DataRows.Try(row, GalmelioDal.DALENSINOBASICO.Curso.Columns.Pk_Curso, 0)
      Dim nomeCurso = DataRows.Try(row, GalmelioDal.DALENSINOBASICO.Curso.Columns.Nome)
      Dim idAno = DataRows.Try(row, Turma.Columns.Fk_Ano, 0)
      ' Rows are matched to an existing Curso by both course and year, so one course across two
      ' years would give two Curso entries.
      Dim cur = (From c In listaCursosExtracao Where c.IdCurso = idc And c.IdAno = idAno).FirstOrDefault
      If cur Is Nothing Then

        cur = New Curso With {.AnoLetivo = anoLetivo, .Curso = nomeCurso, .IdCurso = idc, .IdAno = idAno, .DataCalculo = Now}
        listaCursosExtracao.Add(cur)
      End If

      Dim idMatrizCurricular = DataRows.Try(row, MatrizCurricular.Columns.Pk_MatrizCurricular, 0)
      Dim idd = DataRows.Try(row, MatrizCurricular.Columns.Fk_Disciplina, 0)
      Dim idGrupo = DataRows.Try(row, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
      Dim idTipoSec = DataRows.Try(row, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
      Dim dNome = DataRows.Try(row, Disciplina.Columns.NomeExtenso)
      ' Subjects are merged by curriculum matrix id, not subject id, so the same subject under two
      ' matrix entries (e.g. different option groups) stays as two Disciplina entries.
      Dim disciplinaCurso = (From d In cur.Disciplinas Where d.IdMatrizCurricular = idMatrizCurricular).FirstOrDefault
      If (disciplinaCurso Is Nothing) Then
        disciplinaCurso = New Curso.Disciplina With {.IdDisciplina = idd, .IdGrupo = idGrupo, .IdTipo = idTipoSec, .Nome = dNome, .IdMatrizCurricular = idMatrizCurricular}
        cur.Disciplinas.Add(disciplinaCurso)
      End If
    Next

    ' Distinct class ids from the structure query; each timetable is fetched once here and reused
    ' for every subject taught in that class.
    Dim turmas = DataTables.Distinct(descTable, Turma.Columns.Pk_Turma)
    Dim horariosbyturma As New Dictionary(Of Integer, List(Of DALDTOs.DTOHorario))
    Dim hService As New EnsinoBasico.HorariosService


    For Each pkTurma In turmas
      ' The timetable window starts at the class's configured Inicio1P date and ends now, so
      ' Previstas counts only lessons up to the time of calculation.
      Dim cfg = New DadosExtraTurmaService().Get(Of ConfigTurmaAvaliacao)(pkTurma)
      horariosbyturma(pkTurma) = hService.Get_HorarioTurma(pkTurma, cfg.Inicio1P, Now, ModalidadeDeEnsino.Regular)
    Next


    For Each cur In listaCursosExtracao
      For Each disciplina In cur.Disciplinas
        ' One row per shift offering of this subject in classes of this year, with its count of
        ' numbered summaries (SemNumeracao null or 0); the left join gives shifts with no
        ' summaries a count of 0.
        Dim turmasdados = SQL.Q(BdItem.EnsinoBasico,
                                "select PK_OfertaTurno, PK_Turma, Designacao, numero, count(pk_professorsumario) as NSumario from M_OfertaCurricular " &
                                "join M_Turma on FK_Turma = PK_Turma join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular " &
                                "left join P_ProfessorSumario on FK_OfertaTurno = PK_OfertaTurno " &
                                "where FK_MatrizCurricular = @IdMatrizCurricular and FK_Ano = @IdAno and anolectivo = @anoLetivo and isnull(SemNumeracao, 0) = 0 " &
                                " group by PK_OfertaTurno, PK_Turma, Designacao, numero",
                                SQL.Parameter("IdMatrizCurricular", disciplina.IdMatrizCurricular),
                                SQL.Parameter("IdAno", cur.IdAno),
                                SQL.Parameter("anoLetivo", anoLetivo))
        ' A subject with no shift offerings keeps NumPlanificadas at 0 and an empty Turmas list.
        If turmasdados.Rows.Count = 0 Then
          Continue For
        End If
        ' Total planned summaries across the subject's non-deleted planning entries for this
        ' course, group, type and school year, with 0 given as the fallback value for FirstCell.
        disciplina.NumPlanificadas = DataTables.FirstCell(Of Integer)(
            SQL.Q(BdItem.Planificacao,
                  "select sum(TotalSumarios) from D_PlanificacaoConteudos where FK_Curso = @IdCurso and FK_Disciplina = @IdDisciplina and FK_GrupoOpcaoDisciplinar = @IdGrupo and Fk_TipoDisciplina = @IdTipo and anolectivo = @anoLetivo and deletedon is null",
                  SQL.Parameter("IdCurso", cur.IdCurso),
                  SQL.Parameter("IdDisciplina", disciplina.IdDisciplina),
                  SQL.Parameter("IdGrupo", disciplina.IdGrupo),
                  SQL.Parameter("IdTipo", disciplina.IdTipo),
                  SQL.Parameter("anoLetivo", anoLetivo)), 0)
        ' Groups the shift rows by class so the number of shifts in each class decides below
        ' whether shift numbers are kept.
        For Each turma In DataTables.Distinct(turmasdados, "PK_Turma")

          ' The class id comes from the query result as an integer, so concatenating it into the
          ' filter expression gives a plain numeric comparison such as "PK_Turma = 42".
          Dim turmaRows = turmasdados.Select("PK_Turma = " & turma)
          ' Timetables are keyed by class id from the structure query and shared by all shifts of
          ' that class; CalculadorDePrevistas narrows them to the shift.
          Dim horarios = horariosbyturma(turma)
          For Each row As DataRow In turmaRows
            Dim ot = DataRows.Try(row, "PK_OfertaTurno", 0)
            Dim designacao = DataRows.Try(row, "Designacao")
            ' A class with a single shift row gets NumeroTurno 0 whatever its stored number; with
            ' two rows numbered 1 and 2 the shifts keep 1 and 2, which keeps them apart in the
            ' lookup below.
            Dim numeroTurno = If(turmaRows.Count > 1, DataRows.Try(row, "numero", 0), 0)
            Dim nSumarios = DataRows.Try(row, "NSumario", 0)
            ' For this shift, sums the weights of numbered summaries per planning content across
            ' the two databases, returning each content's TotalSumarios alongside as its ceiling.
            Dim dtable = SQL.Q(BdItem.EnsinoBasico, "select FK_PlanificacaoConteudos, sum(Peso) Dadas, TotalSumarios from P_ProfessorSumario " & _
                              " join " & SQL.GetBdName(BdItem.Planificacao) & ".dbo.D_SumarioPlanificacao on PK_ProfessorSumario = fk_sumario " & _
                               " join " & SQL.GetBdName(BdItem.Planificacao) & ".dbo.D_PlanificacaoConteudos on FK_PlanificacaoConteudos = PK_PlanificacaoConteudos" & _
                               " where P_ProfessorSumario.FK_OfertaTurno =  @idOT and isnull(SemNumeracao, 0) = 0 group by FK_PlanificacaoConteudos, TotalSumarios ", SQL.Parameter("idOT", ot)).Rows


            ' Each entry pairs the weighted count of summaries given with the planned maximum;
            ' DadasDentroDaPlanificacao later caps the first at the second.
            Dim planificacoes As New List(Of Curso.Disciplina.Turma.Planificacao)
            For Each r As DataRow In dtable
              Dim idPl = DataRows.Try(r, "FK_PlanificacaoConteudos", 0)
              Dim peso = DataRows.Try(Of Double)(r, "Dadas", 0)
              Dim total = DataRows.Try(r, "TotalSumarios", 0)
              planificacoes.Add(New Curso.Disciplina.Turma.Planificacao With {.IdPlanificacao = idPl, .ValorMaximoPlanificacao = total, .ValorPonderadoNoSumario = peso})
            Next
            ' This is the topic of the newest summary by datasumario, or "" when there is none.
            ' A null SubConteudo leaves only the Conteudo, without the parenthesised part.
            Dim ultimoTema = DataTables.FirstCell(Of String)(
                SQL.Q(BdItem.EnsinoBasico, "select top(1) Conteudo + isnull(' (' + SubConteudo + ')', '') from P_ProfessorSumario " &
                   " join " & SQL.GetBdName(BdItem.Planificacao) & ".dbo.D_SumarioPlanificacao on PK_ProfessorSumario = fk_sumario " &
                               " join " & SQL.GetBdName(BdItem.Planificacao) & ".dbo.D_PlanificacaoConteudos on FK_PlanificacaoConteudos = PK_PlanificacaoConteudos" &
                               " where P_ProfessorSumario.FK_OfertaTurno =  @idOT and isnull(SemNumeracao, 0) = 0 order by datasumario desc",
                     SQL.Parameter("idOT", ot)), "")

            ' Teacher assignments for this shift; the distinct teacher ids then select the
            ' Professor rows whose names are joined for display.
            Dim queryProfessores = (New OfertaProfessorCollection() _
                             .Where(OfertaProfessor.Columns.Fk_OfertaTurno, ot).Load())
            Dim nomes = New ProfessorCollection().Where(Professor.Columns.Pk_Professor, SubSonic.Comparison.In, (From x In queryProfessores Select x.Fk_Professor).Distinct).Load() _
                                        .Select(Function(f) f.Nome)
            ' A class and shift number already present is kept as first built, so later rows with
            ' the same pair add nothing.
            Dim turmaAtual = disciplina.Turmas.FirstOrDefault(Function(t) t.IdTurma = turma And t.NumeroTurno = numeroTurno)
            If (turmaAtual Is Nothing) Then
              ' Previstas comes from the class timetable filtered by this shift's offering id, and
              ' is the denominator of Cumprimento.
              turmaAtual = New Curso.Disciplina.Turma With {.IdTurma = turma, .Professores = String.Join(", ", nomes), _
                                                            .NumeroTurno = numeroTurno, .Nome = designacao, .IdOfertaTurno = ot, _
                                                            .Previstas = CalculadorDePrevistas.Calcula(horarios, ot), _
                                                            .Planificacoes = planificacoes, .UltimoTemaSumariado = ultimoTema}
              disciplina.Turmas.Add(turmaAtual)
            End If

          Next

        Next

      Next
    Next

    ' Stores the rebuilt model before returning, so the next call without forcarrefresh reads it
    ' from the store.
    SaveData(listaCursosExtracao)

    ' Only the first Curso is returned; on a query that returned no rows the list is empty and
    ' First raises InvalidOperationException.
    Return listaCursosExtracao.First

  End Function

  ''' <summary>
  ''' Rebuilds and stores the tracking models for every course and year in the given school year,
  ''' following the same steps as GetTrackingStucture but with no store lookup and no return value.
  ''' </summary>
  Public Sub BuildTrackingStucture(ByVal anoLetivo As Integer)
    Dim listaCursosExtracao As List(Of Curso) = New List(Of Curso)

    ' Same structure query as in GetTrackingStucture but filtered on school year alone, so rows
    ' span all courses and years and listaCursosExtracao can hold many Curso entries.
    Dim descTable = GalmelioDal.DALENSINOBASICO.DB.Select(
                          "DISTINCT " & GalmelioDal.DALENSINOBASICO.Curso.Columns.Pk_Curso,
                          GalmelioDal.DALENSINOBASICO.Curso.Columns.Nome,
                          MatrizCurricular.Columns.Pk_MatrizCurricular,
                          MatrizCurricular.Columns.Fk_Disciplina,
                          MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                          CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina,
                          Disciplina.Columns.NomeExtenso,
                          Turma.Columns.Fk_Ano,
                          Turma.Columns.Pk_Turma).From(
        GalmelioDal.DALENSINOBASICO.Curso.Schema).InnerJoin(MatrizCurricular.Fk_CursoColumn, GalmelioDal.DALENSINOBASICO.Curso.Pk_CursoColumn).InnerJoin(
        Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).LeftOuterJoin(
        CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn,
        MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn,
                                                              MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).Where(
        Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteDataSet().Tables(0)


    For Each row As DataRow In descTable.Rows
      Dim idc = DataRows.Try(row, GalmelioDal.DALENSINOBASICO.Curso.Columns.Pk_Curso, 0)
      Dim nomeCurso = DataRows.Try(row, GalmelioDal.DALENSINOBASICO.Curso.Columns.Nome)
      Dim idAno = DataRows.Try(row, Turma.Columns.Fk_Ano, 0)
      Dim cur = (From c In listaCursosExtracao Where c.IdCurso = idc And c.IdAno = idAno).FirstOrDefault
      If cur Is Nothing Then

        cur = New Curso With {.AnoLetivo = anoLetivo, .Curso = nomeCurso, .IdCurso = idc, .IdAno = idAno, .DataCalculo = Now}
        listaCursosExtracao.Add(cur)
      End If

      Dim idMatrizCurricular = DataRows.Try(row, MatrizCurricular.Columns.Pk_MatrizCurricular, 0)
      Dim idd = DataRows.Try(row, MatrizCurricular.Columns.Fk_Disciplina, 0)
      Dim idGrupo = DataRows.Try(row, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
      Dim idTipoSec = DataRows.Try(row, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
      Dim dNome = DataRows.Try(row, Disciplina.Columns.NomeExtenso)
      Dim disciplinaCurso = (From d In cur.Disciplinas Where d.IdMatrizCurricular = idMatrizCurricular).FirstOrDefault
      If (disciplinaCurso Is Nothing) Then
        disciplinaCurso = New Curso.Disciplina With {.IdDisciplina = idd, .IdGrupo = idGrupo, .IdTipo = idTipoSec, .Nome = dNome, .IdMatrizCurricular = idMatrizCurricular}
        cur.Disciplinas.Add(disciplinaCurso)
      End If
    Next

    Dim turmas = DataTables.Distinct(descTable, Turma.Columns.Pk_Turma)
    Dim horariosbyturma As New Dictionary(Of Integer, List(Of DALDTOs.DTOHorario))
    Dim hService As New EnsinoBasico.HorariosService


    For Each pkTurma In turmas
      Dim cfg = New DadosExtraTurmaService().Get(Of ConfigTurmaAvaliacao)(pkTurma)
      ' Uses the timetable variant named for planning, with no teaching-modality argument, where
      ' GetTrackingStucture passes ModalidadeDeEnsino.Regular, so Previstas here can differ from
      ' the single-course path.
      horariosbyturma(pkTurma) = hService.Get_HorarioTurma_ParaPlanificacao(pkTurma, cfg.Inicio1P, Now)
    Next


    For Each cur In listaCursosExtracao
      For Each disciplina In cur.Disciplinas
        Dim turmasdados = SQL.Q(BdItem.EnsinoBasico,
                                "select PK_OfertaTurno, PK_Turma, Designacao, numero, count(pk_professorsumario) as NSumario from M_OfertaCurricular " &
                                "join M_Turma on FK_Turma = PK_Turma join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular " &
                                "left join P_ProfessorSumario on FK_OfertaTurno = PK_OfertaTurno " &
                                "where FK_MatrizCurricular = @IdMatrizCurricular and FK_Ano = @IdAno and anolectivo = @anoLetivo and isnull(SemNumeracao, 0) = 0 " &
                                " group by PK_OfertaTurno, PK_Turma, Designacao, numero",
                                SQL.Parameter("IdMatrizCurricular", disciplina.IdMatrizCurricular),
                                SQL.Parameter("IdAno", cur.IdAno),
                                SQL.Parameter("anoLetivo", anoLetivo))
        If turmasdados.Rows.Count = 0 Then
          Continue For
        End If
        disciplina.NumPlanificadas = DataTables.FirstCell(Of Integer)(
            SQL.Q(BdItem.Planificacao,
                  "select sum(TotalSumarios) from D_PlanificacaoConteudos where FK_Curso = @IdCurso and FK_Disciplina = @IdDisciplina and FK_GrupoOpcaoDisciplinar = @IdGrupo and Fk_TipoDisciplina = @IdTipo and anolectivo = @anoLetivo and deletedon is null",
                  SQL.Parameter("IdCurso", cur.IdCurso),
                  SQL.Parameter("IdDisciplina", disciplina.IdDisciplina),
                  SQL.Parameter("IdGrupo", disciplina.IdGrupo),
                  SQL.Parameter("IdTipo", disciplina.IdTipo),
                  SQL.Parameter("anoLetivo", anoLetivo)), 0)
        For Each turma In DataTables.Distinct(turmasdados, "PK_Turma")

          Dim turmaRows = turmasdados.Select("PK_Turma = " & turma)
          Dim horarios = horariosbyturma(turma)
          For Each row As DataRow In turmaRows
            Dim ot = DataRows.Try(row, "PK_OfertaTurno", 0)
            Dim designacao = DataRows.Try(row, "Designacao")
            Dim numeroTurno = If(turmaRows.Count > 1, DataRows.Try(row, "numero", 0), 0)
            Dim nSumarios = DataRows.Try(row, "NSumario", 0)
            ' Filters on an unqualified FK_OfertaTurno, where the single-course method names
            ' P_ProfessorSumario.FK_OfertaTurno; the column is resolved by SQL Server across the
            ' joined tables.
            Dim dtable = SQL.Q(BdItem.EnsinoBasico, "select FK_PlanificacaoConteudos, sum(Peso) Dadas, TotalSumarios from P_ProfessorSumario " & _
                              " join " & SQL.GetBdName(BdItem.Planificacao) & ".dbo.D_SumarioPlanificacao on PK_ProfessorSumario = fk_sumario " & _
                               " join " & SQL.GetBdName(BdItem.Planificacao) & ".dbo.D_PlanificacaoConteudos on FK_PlanificacaoConteudos = PK_PlanificacaoConteudos" & _
                               " where FK_OfertaTurno = @idOT and isnull(SemNumeracao, 0) = 0 group by FK_PlanificacaoConteudos, TotalSumarios ", SQL.Parameter("idOT", ot)).Rows


            Dim planificacoes As New List(Of Curso.Disciplina.Turma.Planificacao)
            For Each r As DataRow In dtable
              Dim idPl = DataRows.Try(r, "FK_PlanificacaoConteudos", 0)
              Dim peso = DataRows.Try(Of Double)(r, "Dadas", 0)
              Dim total = DataRows.Try(r, "TotalSumarios", 0)
              planificacoes.Add(New Curso.Disciplina.Turma.Planificacao With {.IdPlanificacao = idPl, .ValorMaximoPlanificacao = total, .ValorPonderadoNoSumario = peso})
            Next
            Dim ultimoTema = DataTables.FirstCell(Of String)(
                SQL.Q(BdItem.EnsinoBasico, "select top(1) Conteudo + isnull(' (' + SubConteudo + ')', '') from P_ProfessorSumario " &
                   " join " & SQL.GetBdName(BdItem.Planificacao) & ".dbo.D_SumarioPlanificacao on PK_ProfessorSumario = fk_sumario " &
                               " join " & SQL.GetBdName(BdItem.Planificacao) & ".dbo.D_PlanificacaoConteudos on FK_PlanificacaoConteudos = PK_PlanificacaoConteudos" &
                               " where FK_OfertaTurno = @idOT and isnull(SemNumeracao, 0) = 0 order by datasumario desc",
                     SQL.Parameter("idOT", ot)), "")

            Dim queryProfessores = (New OfertaProfessorCollection() _
                             .Where(OfertaProfessor.Columns.Fk_OfertaTurno, ot).Load())
            Dim nomes = New ProfessorCollection().Where(Professor.Columns.Pk_Professor, SubSonic.Comparison.In, (From x In queryProfessores Select x.Fk_Professor).Distinct).Load() _
                                        .Select(Function(f) f.Nome)
            Dim turmaAtual = disciplina.Turmas.FirstOrDefault(Function(t) t.IdTurma = turma And t.NumeroTurno = numeroTurno)
            If (turmaAtual Is Nothing) Then
              turmaAtual = New Curso.Disciplina.Turma With {.IdTurma = turma, .Professores = String.Join(", ", nomes), _
                                                            .NumeroTurno = numeroTurno, .Nome = designacao, .IdOfertaTurno = ot, _
                                                            .Previstas = CalculadorDePrevistas.Calcula(horarios, ot), _
                                                            .Planificacoes = planificacoes, .UltimoTemaSumariado = ultimoTema}
              disciplina.Turmas.Add(turmaAtual)
            End If

          Next

        Next

      Next
    Next


    ' Each Curso is saved under its own key, so a later GetTrackingStucture call for any course
    ' and year in this school year is served from the store.
    SaveData(listaCursosExtracao)

  End Sub

  ''' <summary>
  ''' Deletes by key before inserting, so each rebuild writes its model under a fresh Guid in place
  ''' of what was held for that course, year and school year.
  ''' </summary>
  Private Sub SaveData(ByVal lista As List(Of Curso))
    For Each c In lista
      Dim key = GetKey(c.AnoLetivo, c.IdAno, c.IdCurso)
      ModelPersister.Delete(key)
      ModelPersister.Insert(c, Guid.NewGuid, key)
    Next
  End Sub

  ''' <summary>
  ''' Key order is school year, year, course, filling the three placeholders, e.g. 3, 5 and 12 give
  ''' "Tracking#3#5#12"; both saving and reading depend on this exact order.
  ''' </summary>
  Private Function GetKey(ByVal anoLetivo As Integer, ByVal idAno As Integer, ByVal idCurso As Integer) As String
    Return "Tracking#{0}#{1}#{2}".FormatWith(anoLetivo, idAno, idCurso)
  End Function

  ''' <summary>
  ''' Nested model that ModelPersister stores: course, then subjects by curriculum matrix, then
  ''' class shifts, then per-content progress.
  ''' </summary>
  Public Class Curso
    Public Property AnoLetivo As Integer
    Public Property Curso As String
    Public Property IdCurso As Integer
    Public Property IdAno As Integer
    Public Property DataCalculo As DateTime
    ''' <summary>
    ''' Initialised on creation so subjects can be added as rows are read without a null check.
    ''' </summary>
    Public Property Disciplinas As New List(Of Disciplina)
    Public Class Disciplina
      Public Property IdMatrizCurricular As Integer
      Public Property IdDisciplina As Integer
      Public Property IdGrupo As Integer
      Public Property IdTipo As Integer
      Public Property NumPlanificadas As Integer
      Public Property Nome As String
      ''' <summary>
      ''' One entry per class and shift number pair, filled only for subjects that have at least one
      ''' shift offering.
      ''' </summary>
      Public Property Turmas As New List(Of Turma)
      Public Class Turma
        Public Property IdOfertaTurno As Integer
        Public Property IdTurma As Integer
        Public Property NumeroTurno As Integer
        Public Property Nome As String
        Public Property Professores As String
        Public Property Previstas As Integer
        Public Property UltimoTemaSumariado As String

        ''' <summary>
        ''' Total weighted summaries given, uncapped; with contents at (max 10, given 12) and (max
        ''' 8, given 5.5) this is 17.5.
        ''' </summary>
        Public Function LocalizacaoDaTurmaNoSumario() As Double
          Return Planificacoes.Sum(Function(x) x.ValorPonderadoNoSumario)
        End Function
        ''' <summary>
        ''' Same sum with each content capped at its planned maximum; for the example above 10 + 5.5
        ''' gives 15.5, so overrunning one content does not raise progress on the whole.
        ''' </summary>
        Public Function LocalizacaoDaTurmaNaPlanificacao() As Double
          Return Planificacoes.Sum(Function(x) x.DadasDentroDaPlanificacao)
        End Function


        ''' <summary>
        ''' Percentage of expected lessons covered by capped progress, rounded to one decimal with
        ''' midpoints away from zero; 15.5 against Previstas 40 gives 1550 / 40 = 38.75, rounded to
        ''' 38.8.
        ''' </summary>
        Public Function CumprimentoDouble() As Double
          Dim valorPlanificacaoTurma = LocalizacaoDaTurmaNaPlanificacao()
          ' Zero expected lessons gives 0 rather than dividing by zero.
          If Previstas = 0 Then Return 0
          Return Math.Round(valorPlanificacaoTurma * 100 / Previstas, 1, MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>
        ''' Text form of CumprimentoDouble, e.g. "38.8%", formatted with the current culture's
        ''' decimal separator; zero expected lessons gives an empty string, not "0.0%".
        ''' </summary>
        Public Function Cumprimento() As String
          Dim valorPlanificacaoTurma = LocalizacaoDaTurmaNaPlanificacao()
          If Previstas = 0 Then Return ""
          Return Math.Round(valorPlanificacaoTurma * 100 / Previstas, 1, MidpointRounding.AwayFromZero).ToString("0.0") + "%"
        End Function

        Public Property Planificacoes As New List(Of Planificacao)
        Public Class Planificacao
          Public Property IdPlanificacao As Integer
          ''' <summary>
          ''' Smaller of planned maximum and weighted summaries given: maximum 10 with 12 given
          ''' returns 10, maximum 8 with 5.5 given returns 5.5.
          ''' </summary>
          Public Function DadasDentroDaPlanificacao() As Double
            If ValorMaximoPlanificacao < ValorPonderadoNoSumario Then Return ValorMaximoPlanificacao
            Return ValorPonderadoNoSumario
          End Function
          ''' <summary>
          ''' Planned TotalSumarios for this content, an integer, while the weighted value can hold
          ''' fractions from summed weights.
          ''' </summary>
          Public Property ValorMaximoPlanificacao As Integer
          Public Property ValorPonderadoNoSumario As Double
        End Class

      End Class
    End Class

  End Class

End Class
