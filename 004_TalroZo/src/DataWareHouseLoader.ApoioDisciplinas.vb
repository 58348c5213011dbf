' Builds the support-session and class/discipline data for the warehouse load from two databases:
' the regular-education one (InovarDal.DALENSINOBASICO) and the vocational one (BriteRix.DAL),
' which is only read when haveProfissional is set. The two support methods load the year's support
' records in batches of student ids from PK_Alunos. They then count each record's absences from
' session summaries dated within the school year and attach each student's process number. The two
' class methods read one joined row per class/discipline/teacher combination and group those rows
' by class and then by discipline. From the groups they build Classe objects whose DisciplinaTurma
' entries and teachers are resolved through _mapper. Every method filters on the shared Year field
' and returns an empty list, not Nothing, when there is nothing to load.
Imports TalroZo.DataWareHouseV2
Imports DisciplinaTurmaRow = TalroZo.DataWareHouseV2.DataWareHouseLoaderV2.DisciplinaTurmaRow
Imports DW
Imports DW.Entities
Imports MilaLia.Core.Extensions.Collections

Partial Public Class DataWareHouseLoader

    ''' <summary>
    ''' Each support record returned gets App = Regular, a Total equal to its number of matching
    ''' absences, and its student's process number.
    ''' </summary>
    Public Function DaApoio() As List(Of LoaderHelperDataStructs.Apoio)
        Dim apoios As New List(Of LoaderHelperDataStructs.Apoio)

        ' PK_Alunos is enumerated as batches of student ids; each batch becomes one IN query and
        ' its rows are appended, so one query runs per batch.
        For Each Items In PK_Alunos
            ' Only rows for the current Year that have both a group and a support teacher are
            ' kept; the Total read here from the student column is overwritten in the loop below
            ' with the absence count.
            apoios.AddRange(InovarDal.DALENSINOBASICO.DB _
                                                                .Select(InovarDal.DALENSINOBASICO.FichaApoio.Pk_FichaApoioColumn.Group("PK_Apoio"), InovarDal.DALENSINOBASICO.FichaApoio.Fk_ProfessorApoioColumn.Group("PK_ProfessorApoio") _
                                                    , InovarDal.DALENSINOBASICO.FichaApoio.GrupoColumn.Group("Grupo"), InovarDal.DALENSINOBASICO.FichaApoio.Fk_AlunoColumn.Group("PK_Aluno") _
                                                    , InovarDal.DALENSINOBASICO.FichaApoio.Fk_DisciplinaColumn.Group("PK_Disciplina"), InovarDal.DALENSINOBASICO.FichaApoio.Fk_AlunoColumn.Group("Total")) _
                                                .From(InovarDal.DALENSINOBASICO.FichaApoio.Schema) _
                                                .Where(InovarDal.DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno).In(Items) _
                            .And(InovarDal.DALENSINOBASICO.FichaApoio.Columns.AnoLectivo).IsEqualTo(Year) _
                            .And(InovarDal.DALENSINOBASICO.FichaApoio.Columns.Grupo).IsNotNull _
                            .And(InovarDal.DALENSINOBASICO.FichaApoio.Columns.Fk_ProfessorApoio).IsNotNull _
                                                .ExecuteTypedList(Of LoaderHelperDataStructs.Apoio)())
        Next

        ' Returning here skips the absence and process-number queries, which would otherwise run
        ' with an empty student list.
        If (apoios.Any() = False) Then
            Return apoios
        End If

        ' One id per student even when a student has several support records; the same set filters
        ' the absence query and is passed to the process-number lookup.
        Dim alunosComApoio = apoios.Distinct(Function(x) x.PK_Aluno)
        ' Absences from this school year's sessions are fetched once for all these students and
        ' matched to each support record in memory below.
        Dim anoLectivo As New InovarDal.DALIDENT.AnoLectivo(InovarDal.DALIDENT.AnoLectivo.Columns.Ano, Year)
        ' The window runs from P1DataInicio to P3DataFim of the AnoLectivo loaded for Year, with
        ' times dropped by .Date. Each row is one absence carrying the student, the session's
        ' teacher, discipline and group, the four keys matched in the loop.
        Dim SumariosFaltas = InovarDal.DALENSINOBASICO.DB _
                                                                            .Select(InovarDal.DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Aluno _
                                                                                   , InovarDal.DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Professor _
                                                                                   , InovarDal.DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Disciplina _
                                                                                   , InovarDal.DALENSINOBASICO.SumarioApoioIndividual.Columns.Grupo) _
                                                                    .From(InovarDal.DALENSINOBASICO.SumarioFaltaApoioIndividual.Schema) _
                                                                    .InnerJoin(InovarDal.DALENSINOBASICO.SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn _
                                                                               , InovarDal.DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn) _
                                    .Where(InovarDal.DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Aluno).In(alunosComApoio) _
                                    .And(InovarDal.DALENSINOBASICO.SumarioApoioIndividual.Columns.DataSumario).IsBetweenAnd(anoLectivo.P1DataInicio.Date, anoLectivo.P3DataFim.Date) _
                                .ExecuteDataSet().Tables(0)
        ' The loop indexes processos by PK_Aluno, so every student in alunosComApoio is looked up
        ' here.
        Dim processos = New GLOBAL_.AlunoService().GetProcessosAlunos(alunosComApoio.ToList())
        ' Converts the DataTable into FaltasAlunoApoio objects so the loop can filter on typed
        ' fields.
        Dim SumariosFaltasTyped = GLOBAL_.UtilService.ToTypedList(Of LoaderHelperDataStructs.FaltasAlunoApoio)(SumariosFaltas)

        For Each a As LoaderHelperDataStructs.Apoio In apoios
            ' An absence counts for a record only when student, group, teacher and discipline all
            ' match. Example: two absences in one group and one in another, same student, teacher
            ' and discipline, give Totals of 2 and 1 to the two support records.
            Dim faltas = SumariosFaltasTyped.Where(Function(x) x.Fk_Aluno = a.PK_Aluno AndAlso x.Grupo = a.Grupo _
                                                   AndAlso x.Fk_Professor = a.PK_ProfessorApoio _
                                                   AndAlso x.Fk_Disciplina = a.PK_Disciplina)
            ' Marks the record as coming from the regular-education source; DaApoioProfissional
            ' sets Profissional instead.
            a.App = MilaLia.Core.[Shared].AppItem.Regular
            a.Total = 0
            ' Count runs the lazy Where at this point, scanning the whole absence list once per
            ' support record.
            a.Total = faltas.Count
            a.NumeroProcesso = processos(a.PK_Aluno)
        Next

        Return apoios
    End Function


    ''' <summary>
    ''' Follows the same steps as DaApoio against the vocational database and tags records as
    ''' Profissional. Unlike DaApoio, its query does not exclude records lacking a group or a
    ''' support teacher. Returns an empty list without querying when haveProfissional is false.
    ''' </summary>
    Public Function DaApoioProfissional() As List(Of LoaderHelperDataStructs.Apoio)
        Dim apoios As New List(Of LoaderHelperDataStructs.Apoio)

        ' The vocational database is not touched at all unless haveProfissional is set.
        If (haveProfissional = False) Then
            Return apoios
        End If

        ' Same batching over PK_Alunos as DaApoio, one query per batch.
        For Each Items In PK_Alunos
            apoios.AddRange(BriteRix.DAL.DB _
                                                                .Select(BriteRix.DAL.FichaAlunoApoio.Pk_FichaAlunoApoioColumn.Group("PK_Apoio"), BriteRix.DAL.FichaAlunoApoio.Fk_ProfessorApoioColumn.Group("PK_ProfessorApoio") _
                                                    , BriteRix.DAL.FichaAlunoApoio.GrupoColumn.Group("Grupo"), BriteRix.DAL.FichaAlunoApoio.Fk_AlunoColumn.Group("PK_Aluno") _
                                                    , BriteRix.DAL.FichaAlunoApoio.Fk_DisciplinaColumn.Group("PK_Disciplina")) _
                                                .From(BriteRix.DAL.FichaAlunoApoio.Schema) _
                                                .Where(BriteRix.DAL.FichaAlunoApoio.Columns.Fk_Aluno).In(Items) _
                                                    .And(BriteRix.DAL.FichaAlunoApoio.Columns.AnoLectivo).IsEqualTo(Year) _
                                                .ExecuteTypedList(Of LoaderHelperDataStructs.Apoio)())
        Next

        If (apoios.Any() = False) Then
            Return apoios
        End If

        Dim alunosComApoio = apoios.Distinct(Function(x) x.PK_Aluno)
        ' The school-year dates still come from the InovarDal AnoLectivo, so both sources count
        ' absences over the same window.
        Dim anoLectivo As New InovarDal.DALIDENT.AnoLectivo(InovarDal.DALIDENT.AnoLectivo.Columns.Ano, Year)
        ' Same absence query shape as in DaApoio, but over the vocational summary tables.
        Dim SumariosFaltas = BriteRix.DAL.DB _
                                                                            .Select(BriteRix.DAL.SumarioFaltaApoioIndividual.Columns.Fk_Aluno _
                                                                                   , BriteRix.DAL.SumarioApoioIndividual.Columns.Fk_Professor _
                                                                                   , BriteRix.DAL.SumarioFaltaApoioIndividual.Columns.Fk_Disciplina _
                                                                                   , BriteRix.DAL.SumarioApoioIndividual.Columns.Grupo) _
                                                                    .From(BriteRix.DAL.SumarioFaltaApoioIndividual.Schema) _
                                                                    .InnerJoin(BriteRix.DAL.SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn _
                                                                               , BriteRix.DAL.SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn) _
                                    .Where(BriteRix.DAL.SumarioFaltaApoioIndividual.Columns.Fk_Aluno).In(alunosComApoio) _
                                    .And(BriteRix.DAL.SumarioApoioIndividual.Columns.DataSumario).IsBetweenAnd(anoLectivo.P1DataInicio.Date, anoLectivo.P3DataFim.Date) _
                                .ExecuteDataSet().Tables(0)
        Dim processos = New GLOBAL_.AlunoService().GetProcessosAlunos(alunosComApoio.ToList())
        Dim SumariosFaltasTyped = GLOBAL_.UtilService.ToTypedList(Of LoaderHelperDataStructs.FaltasAlunoApoio)(SumariosFaltas)

        For Each a As LoaderHelperDataStructs.Apoio In apoios
            ' Same four-key match as in DaApoio.
            Dim faltas = SumariosFaltasTyped.Where(Function(x) x.Fk_Aluno = a.PK_Aluno AndAlso x.Grupo = a.Grupo _
                                                   AndAlso x.Fk_Professor = a.PK_ProfessorApoio _
                                                   AndAlso x.Fk_Disciplina = a.PK_Disciplina)
            a.App = MilaLia.Core.[Shared].AppItem.Profissional
            a.Total = 0
            a.Total = faltas.Count
            a.NumeroProcesso = processos(a.PK_Aluno)
        Next

        Return apoios
    End Function

    ''' <summary>
    ''' Builds one Classe per regular class of the requested levels (niveis) in Year, each holding
    ''' its disciplines and named teachers; classes whose Fk_Escola is 0 are left out.
    ''' </summary>
    Public Function DaDisciplinasTurmas() As List(Of Classe)
        Dim Classes As New List(Of Classe)

        ' The distinct select collapses rows that differ only in columns not selected, such as the
        ' shift, so a teacher holding the same discipline in two shifts of a class yields one row.
        ' The left outer join keeps shifts with no teacher, so a discipline still appears when
        ' nobody teaches it.
        Dim DT = InovarDal.DALENSINOBASICO.DB _
                                    .Select("distinct " & InovarDal.DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, InovarDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso, InovarDal.DALENSINOBASICO.Disciplina.Columns.Sigla, InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano, InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Ordem, InovarDal.DALENSINOBASICO.Turma.Columns.Designacao, InovarDal.DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor, InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso _
                                                , InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Escola, InovarDal.DALENSINOBASICO.Curso.Columns.Nome, InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma) _
                                    .From(InovarDal.DALENSINOBASICO.Turma.Schema) _
                                    .InnerJoin(InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                                    .InnerJoin(InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                    .InnerJoin(InovarDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, InovarDal.DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                                    .InnerJoin(InovarDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn) _
                                    .LeftOuterJoin(InovarDal.DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, InovarDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
                                    .InnerJoin(InovarDal.DALENSINOBASICO.Curso.Pk_CursoColumn, InovarDal.DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn) _
                            .Where(InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano).In(niveis) _
                            .And(InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(Year) _
                            .And(InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Escola).IsNotEqualTo(0) _
                            .ExecuteTypedList(Of DisciplinaTurmaRow)()

        ' The MISI export flag for regular classes comes from a separate table: the ids of the
        ' year's classes having at least one DisciplinaTurmaMISI row with ExportarParaMISI = 1. It
        ' is checked with Contains when each Classe is built.
        Dim turmasMISI As List(Of Integer) = MilaLia.Core.Extensions.Data.DataTables.Distinct(InovarDal.DALENSINOBASICO.DB.Select("Distinct " & InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_Turma).From(InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Schema) _
                                         .InnerJoin(InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn, InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Fk_TurmaColumn) _
                                         .Where(InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(Me.Year) _
                                           .And(InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.ExportarParaMISI).IsEqualTo(1) _
                                         .ExecuteDataSet.Tables(0), InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_Turma)


        ' Rows are grouped by class, and the class-level values (name, level, school, course id
        ' and name) are taken from the first row of each group.
        For Each _ClassId In (From turma As DisciplinaTurmaRow In DT Group By turma.Pk_Turma Into Group)
            Dim TurmaStruct = _ClassId.Group.First
            Dim _SchoolClassId As Integer = _ClassId.Pk_Turma
            ' The organization stays Nenhum unless the school uses semesters and the class
            ' configuration points at a valid organization of type Semestres or Trimestres; any
            ' other type also leaves Nenhum.
            Dim orgId As TipoOrganizacao = TipoOrganizacao.Nenhum

            If (escolaUsaSemestres) Then
                Dim configTurma As InovarDal.DataStructRegular.ConfigTurmaAvaliacaoSemestres = _dadosExtraLoader.GetConfigTurma(_SchoolClassId).AvaliacaoSemestres
                If (configTurma.IsOrganizacaoValida) Then
                    Dim organizacao = InovarDal.DataAcessFactorys.OrganizacaoFactory.GetById(configTurma.IdOrganizacao)
                    If (organizacao.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Semestres) Then
                        orgId = TipoOrganizacao.Semestres
                    Else
                        If (organizacao.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Trimestres) Then
                            orgId = TipoOrganizacao.Trimestres
                        End If
                    End If
                End If
            End If
            ' The class id is passed as a string, the school is translated through
            ' _mapper.GetEscola, and the teaching type is fixed to Regular.
            Dim TurmaToAdd As New Classe(_SchoolClassId.ToString(), TurmaStruct.Designacao, TurmaStruct.Fk_Ano, _mapper.GetEscola(TurmaStruct.Fk_Escola), TurmaStruct.Fk_Curso, TurmaStruct.Nome, TipoEnsino.Regular, turmasMISI.Contains(_SchoolClassId), orgId)

            ' One DisciplinaTurma is built per discipline of the class, with name, abbreviation,
            ' order and option group taken from the first row of that discipline's rows.
            For Each DisciplinaId In (From dst As DisciplinaTurmaRow In _ClassId.Group Group By dst.Pk_Disciplina Into Group)
                Dim DisciplinaRowStruct = DisciplinaId.Group.First

                ' OpcaoDisciplinar becomes an empty string when there is no option group; HasExam
                ' is always False here.
                Dim currentDisciplina As New DisciplinaTurma With {.Nome = DisciplinaRowStruct.NomeExtenso _
                                                         , .Sigla = DisciplinaRowStruct.Sigla, .Ordem = DisciplinaRowStruct.Ordem _
                                                         , .OpcaoDisciplinar = If(DisciplinaRowStruct.Fk_GrupoOpcaoDisciplinar.HasValue, DisciplinaRowStruct.Fk_GrupoOpcaoDisciplinar.Value.ToString(), "") _
                                                         , .HasExam = False _
                                                         , .CodigoMisi = _mapper.GetDisciplina(DisciplinaRowStruct.Pk_Disciplina)}


                ' Each row of the discipline group is a teacher candidate. Rows with Fk_Professor
                ' 0 add nothing, and neither do teachers for whom _mapper returns an empty name.
                For Each ProfessorTurnoRelation In DisciplinaId.Group
                    If (ProfessorTurnoRelation.Fk_Professor = 0) Then
                    Else
                        Dim DadosProfessor = _mapper.GetDadosProfessor(ProfessorTurnoRelation.Fk_Professor)
                        If (DadosProfessor.Nome = "") Then
                            '' professor sem nome...
                            Continue For
                        End If
                        currentDisciplina.Teachers.Add(New DW.Professor(ProfessorTurnoRelation.Fk_Professor, DadosProfessor.Nome, DadosProfessor.NumeroContribuinte))
                    End If
                Next

                TurmaToAdd.Disciplinas.Add(currentDisciplina)
            Next

            Classes.Add(TurmaToAdd)
        Next

        Return Classes
    End Function

    ''' <summary>
    ''' Vocational counterpart of DaDisciplinasTurmas, working on a DataTable. Class names get a " -
    ''' Pro" suffix, the level is converted through LevelEnum, and the MISI flag is read from the
    ''' class row itself; returns an empty list when haveProfissional is false.
    ''' </summary>
    Public Function DaDisciplinasTurmasProfissional() As List(Of Classe)
        Dim Classes As New List(Of Classe)

        If (haveProfissional = False) Then
            Return Classes
        End If

        ' Only the vocational levels requested in niveis are turned into the Fk_Ano values (14,
        ' 15, 16) that this query filters the Turma table on; all other levels are ignored.
        Dim turmasAnosValidos As New List(Of Integer)

        If (niveis.Contains(LevelEnum.Y10Pro.ID)) Then turmasAnosValidos.Add(14)
        If (niveis.Contains(LevelEnum.Y11Pro.ID)) Then turmasAnosValidos.Add(15)
        If (niveis.Contains(LevelEnum.Y12Pro.ID)) Then turmasAnosValidos.Add(16)

        ' Same join chain as the regular query, with DistribuicaoCurricular between offer and
        ' curriculum matrix and ProfessorTurno supplying teachers. The school comes from
        ' Fk_EscolaAgrupamento, and no school filter is applied.
        Dim DT = BriteRix.DAL.DB _
                                    .Select("distinct " & BriteRix.DAL.Disciplina.Columns.Pk_Disciplina, BriteRix.DAL.Disciplina.Columns.NomeExtenso _
                                                     , BriteRix.DAL.Disciplina.Columns.Sigla, BriteRix.DAL.Turma.Columns.Fk_Ano, BriteRix.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar _
                                                     , BriteRix.DAL.MatrizCurricular.OrdemColumn.QualifiedName, BriteRix.DAL.Turma.Columns.Designacao, BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor, BriteRix.DAL.MatrizCurricular.Columns.Fk_Curso _
                                                     , BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento, BriteRix.DAL.Curso.NomeColumn.QualifiedName, BriteRix.DAL.Turma.Columns.Pk_Turma, BriteRix.DAL.Turma.Columns.ExportarTurmaParaMISI) _
                                    .From(BriteRix.DAL.Turma.Schema) _
                                    .InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, BriteRix.DAL.Turma.Pk_TurmaColumn) _
                                    .InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                    .InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                    .InnerJoin(BriteRix.DAL.Disciplina.Pk_DisciplinaColumn, BriteRix.DAL.MatrizCurricular.Fk_DisciplinaColumn) _
                                    .InnerJoin(BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn, BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
                                    .InnerJoin(BriteRix.DAL.Curso.Pk_CursoColumn, BriteRix.DAL.MatrizCurricular.Fk_CursoColumn) _
                                    .LeftOuterJoin(BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                            .Where(BriteRix.DAL.Turma.Columns.Fk_Ano).In(turmasAnosValidos) _
                            .And(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(Year) _
                            .ExecuteDataSet().Tables(0)


        ' Classes are enumerated by the distinct Pk_Turma values present in the result table.
        Dim DistinctTurmas = MilaLia.Core.Extensions.Data.DataTables.Distinct(DT, BriteRix.DAL.Turma.Columns.Pk_Turma)

        For Each row As Integer In DistinctTurmas

            ' Select with a numeric filter returns this class's rows; the first one supplies every
            ' class-level value read below.
            Dim rowInfo = DT.Select(BriteRix.DAL.Turma.Columns.Pk_Turma & " = " & row)(0)
            ' DataRows.Try reads a column with the given fallback value, so missing values become
            ' 0, an empty string or False as written.
            Dim TurmaId As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(rowInfo, BriteRix.DAL.Turma.Columns.Pk_Turma, 0)
            Dim designacao As String = MilaLia.Core.Extensions.Data.DataRows.Try(rowInfo, BriteRix.DAL.Turma.Columns.Designacao) + " - Pro"
            ' Fk_Ano is converted with GetLevelByOrderProfissional, so nivelId is a LevelEnum ID,
            ' whereas the regular method passes Fk_Ano as read.
            Dim nivelId As Integer = LevelEnum.GetLevelByOrderProfissional(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(rowInfo, BriteRix.DAL.Turma.Columns.Fk_Ano, 0)).ID
            Dim EscolaId As String = _mapper.GetEscola(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(rowInfo, BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento, 0))
            Dim CursoId As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(rowInfo, BriteRix.DAL.MatrizCurricular.Columns.Fk_Curso, 0)
            Dim CursoNome As String = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(rowInfo, BriteRix.DAL.Curso.Columns.Nome, "")
            Dim ExportarTurmaParaMISI As Boolean = MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(rowInfo, BriteRix.DAL.Turma.Columns.ExportarTurmaParaMISI, False)

            Dim orgId As TipoOrganizacao = TipoOrganizacao.Nenhum

            If (escolaUsaSemestres) Then
                ' Same organization logic as the regular method, but the class configuration comes
                ' from _dadosExtraLoaderPro.
                Dim configTurma As InovarDal.DataStructRegular.ConfigTurmaAvaliacaoSemestres = _dadosExtraLoaderPro.GetConfigTurma(TurmaId).AvaliacaoSemestres
                If (configTurma.IsOrganizacaoValida) Then
                    Dim organizacao = InovarDal.DataAcessFactorys.OrganizacaoFactory.GetById(configTurma.IdOrganizacao)
                    If (organizacao.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Semestres) Then
                        orgId = TipoOrganizacao.Semestres
                    Else
                        If (organizacao.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Trimestres) Then
                            orgId = TipoOrganizacao.Trimestres
                        End If
                    End If
                End If
            End If

            ' The teaching type is fixed to Profissional, and the MISI flag comes from this
            ' class's own column rather than a separate table.
            Dim TurmaToAdd As New Classe(TurmaId.ToString(), designacao, nivelId, EscolaId, CursoId, CursoNome, TipoEnsino.Profissional, ExportarTurmaParaMISI, orgId)

            ' tmp holds only this class's rows; the discipline grouping and the teacher loop
            ' filter tmp instead of the whole table.
            Dim tmp = GLOBAL_.UtilService.SelectToDT(DT, BriteRix.DAL.Turma.Columns.Pk_Turma & " = " & row)
            Dim DistinctDisciplinas = MilaLia.Core.Extensions.Data.DataTables.Distinct(tmp, BriteRix.DAL.Disciplina.Columns.Pk_Disciplina)

            For Each DisciplinaId As Integer In DistinctDisciplinas

                Dim disTabel = GLOBAL_.UtilService.SelectToDT(tmp, BriteRix.DAL.Disciplina.Columns.Pk_Disciplina & " = " & DisciplinaId)
                ' The discipline id was taken from tmp, so disTabel has at least one row and
                ' disRow holds its first row.
                Dim disRow As DataRow = disTabel.AsEnumerable.ElementAtOrDefault(0)

                ' Ordem falls back to 0 and OpcaoDisciplinar to an empty string when the column
                ' can't be read; HasExam is always False.
                Dim currentDisciplina As New DisciplinaTurma With {.Nome = MilaLia.Core.Extensions.Data.DataRows.Try(disRow, BriteRix.DAL.Disciplina.Columns.NomeExtenso) _
                                                         , .Sigla = MilaLia.Core.Extensions.Data.DataRows.Try(disRow, BriteRix.DAL.Disciplina.Columns.Sigla) _
                                                         , .Ordem = MilaLia.Core.Extensions.Data.DataRows.Try(disRow, BriteRix.DAL.MatrizCurricular.Columns.Ordem, 0) _
                                                         , .OpcaoDisciplinar = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(disRow, BriteRix.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, "") _
                                                         , .HasExam = False _
                                                         , .CodigoMisi = _mapper.GetDisciplina(MilaLia.Core.Extensions.Data.DataRows.Try(disRow, BriteRix.DAL.Disciplina.Columns.Pk_Disciplina, 0))}

                ' Every row of the discipline is a teacher candidate, skipped under the same rules
                ' as in DaDisciplinasTurmas: Fk_Professor 0 or an empty name from _mapper.
                For Each ProfessorTurno As DataRow In disTabel.Rows
                    Dim Fk_Professor As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(ProfessorTurno, BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor, 0)
                    If (Fk_Professor = 0) Then
                    Else

                        Dim DadosProfessor = _mapper.GetDadosProfessor(Fk_Professor)
                        If (DadosProfessor.Nome = "") Then
                            '' professor sem nome...
                            Continue For
                        End If
                        currentDisciplina.Teachers.Add(New Professor(Fk_Professor, DadosProfessor.Nome, DadosProfessor.NumeroContribuinte))
                    End If
                Next

                TurmaToAdd.Disciplinas.Add(currentDisciplina)
            Next

            Classes.Add(TurmaToAdd)

        Next

        Return Classes
    End Function

End Class
