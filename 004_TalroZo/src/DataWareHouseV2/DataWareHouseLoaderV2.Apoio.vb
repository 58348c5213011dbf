' Builds warehouse records for the school year in Year. The first two methods gather support
' sheets, count each sheet's absences, and tag each sheet with its application kind and the
' student's process number. DaApoio reads the main database and DaApoioProfissional reads the
' BriteRix source. Both methods query student keys in batches taken from PK_Alunos. They then read
' absence rows from individual support sessions dated inside the year and count the rows that
' match each sheet. DaDisciplinasTurmas turns flat joined offer rows into classes that hold
' subjects, and subjects that hold teachers, using _mapper for school, subject and teacher data.
Option Strict Off

Imports InovarDal.DALENSINOBASICO
Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports InovarDal.DataAcessFactorys
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Namespace DataWareHouseV2
    Partial Public Class DataWareHouseLoaderV2

#Region "Apoio e Tec Especializadas"


        ''' <summary>
        ''' Returns one Apoio per support sheet. Its Total is the number of recorded absences from
        ''' individual support sessions that share the sheet's student, group, teacher and subject.
        ''' </summary>
        Public Function DaApoio() As List(Of LoaderHelperDataStructs.Apoio)
            Dim apoio As List(Of LoaderHelperDataStructs.Apoio) = New List(Of LoaderHelperDataStructs.Apoio)
            ' Each element of PK_Alunos is a batch of student keys used in an In clause, so
            ' results from every batch are appended. Only sheets for this year that have both a
            ' group and a support teacher are kept.
            For Each lista In PK_Alunos
                apoio.AddRange(DB.Select _
                               (GalmelioDal.DALENSINOBASICO.FichaApoio.Pk_FichaApoioColumn.Group("PK_Apoio") _
                               , GalmelioDal.DALENSINOBASICO.FichaApoio.Fk_ProfessorApoioColumn.Group("PK_ProfessorApoio") _
                               , GalmelioDal.DALENSINOBASICO.FichaApoio.GrupoColumn.Group("Grupo") _
                               , GalmelioDal.DALENSINOBASICO.FichaApoio.Fk_AlunoColumn.Group("PK_Aluno") _
                               , GalmelioDal.DALENSINOBASICO.FichaApoio.Fk_DisciplinaColumn.Group("PK_Disciplina") _
                               , GalmelioDal.DALENSINOBASICO.FichaApoio.Fk_AlunoColumn.Group("Total")) _
                               .From(GalmelioDal.DALENSINOBASICO.FichaApoio.Schema) _
                               .Where(GalmelioDal.DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno).In(lista) _
                               .And(GalmelioDal.DALENSINOBASICO.FichaApoio.Columns.AnoLectivo).IsEqualTo(Year).And(GalmelioDal.DALENSINOBASICO.FichaApoio.Columns.Grupo).IsNotNull _
                               .And(GalmelioDal.DALENSINOBASICO.FichaApoio.Columns.Fk_ProfessorApoio).IsNotNull.ExecuteTypedList(Of LoaderHelperDataStructs.Apoio))
            Next

            ' With no sheets there are no students to look up, so the absence and process queries
            ' are skipped.
            If Not apoio.Any Then
                Return apoio
            End If

            ' One entry per distinct student key. It feeds both the absence query and the process
            ' number lookup.
            Dim alunos = apoio.Distinct(Function(x) x.PK_Aluno)

            ' Only absences from sessions within this school year are read. Each row is one absence
            ' from an individual support session, carrying the session's teacher and group.
            Dim anoLectivo As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, Year)
            ' The inner join takes the teacher and group from the session, because the absence row
            ' only carries student and subject. The date range runs from the start of the first
            ' period to the end of the third period.
            Dim dt = DB.Select(GalmelioDal.DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Aluno, GalmelioDal.DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Professor, GalmelioDal.DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Disciplina, GalmelioDal.DALENSINOBASICO.SumarioApoioIndividual.Columns.Grupo) _
                .From(SumarioFaltaApoioIndividual.Schema) _
                .InnerJoin(SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn, SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn) _
                .Where(SumarioFaltaApoioIndividual.Columns.Fk_Aluno).In(alunos) _
                .And(SumarioApoioIndividual.Columns.DataSumario).IsBetweenAnd(anoLectivo.P1DataInicio.Date, anoLectivo.P3DataFim.Date).ExecuteDataSet().Tables(0)

            ' Keyed by student key and read for every sheet below.
            Dim processos = New GLOBAL_.AlunoService().GetProcessosAlunos(alunos.ToList)
            Dim highSclItems = GLOBAL_.UtilService.ToTypedList(Of LoaderHelperDataStructs.FaltasAlunoApoio)(dt)

            For Each item As LoaderHelperDataStructs.Apoio In apoio
                item.App = AppItem.APOIO
                ' Any Total value mapped by the query is discarded. The count of matching absence
                ' rows replaces it.
                item.Total = 0
                ' All four keys must match. For example, a sheet for student 10, group "A",
                ' teacher 5 and subject 3 gets Total 3 when three absence rows carry those values,
                ' and a fourth row with teacher 6 is not counted.
                Dim temp = highSclItems.Where(Function(x) x.Fk_Aluno = item.PK_Aluno AndAlso x.Grupo = item.Grupo AndAlso x.Fk_Professor = item.PK_ProfessorApoio AndAlso x.Fk_Disciplina = item.PK_Disciplina)
                item.Total = temp.Count
                item.NumeroProcesso = processos(item.PK_Aluno)
            Next

            Return apoio
        End Function

        ''' <summary>
        ''' Follows the same pipeline as DaApoio against the BriteRix data source and tags results
        ''' as specialised techniques. Unlike DaApoio, it does not filter out sheets with a null
        ''' group or teacher. When haveProfissional is false it returns an empty list without
        ''' querying.
        ''' </summary>
        Public Function DaApoioProfissional() As List(Of LoaderHelperDataStructs.Apoio)
            If Not haveProfissional Then
                Return New List(Of LoaderHelperDataStructs.Apoio)
            End If

            Dim apoio As List(Of LoaderHelperDataStructs.Apoio) = New List(Of LoaderHelperDataStructs.Apoio)
            ' Batches from PK_Alunos are queried one at a time and concatenated. Only the year
            ' filter applies here.
            For Each lista In PK_Alunos
                apoio.AddRange(BriteRix.DAL.DB.Select _
                               (BriteRix.DAL.FichaAlunoApoio.Pk_FichaAlunoApoioColumn.Group("PK_Apoio") _
                                , BriteRix.DAL.FichaAlunoApoio.Fk_ProfessorApoioColumn.Group("PK_ProfessorApoio") _
                                , BriteRix.DAL.FichaAlunoApoio.GrupoColumn.Group("Grupo") _
                                , BriteRix.DAL.FichaAlunoApoio.Fk_AlunoColumn.Group("PK_Aluno") _
                                , BriteRix.DAL.FichaAlunoApoio.Fk_DisciplinaColumn.Group("PK_Disciplina")) _
                               .From(BriteRix.DAL.FichaAlunoApoio.Schema) _
                               .Where(BriteRix.DAL.FichaAlunoApoio.Columns.Fk_Aluno).In(lista) _
                               .And(BriteRix.DAL.FichaAlunoApoio.Columns.AnoLectivo).IsEqualTo(Year).ExecuteTypedList(Of LoaderHelperDataStructs.Apoio))
            Next

            If Not apoio.Any Then
                Return apoio
            End If

            ' Distinct students drive the absence query and the process number lookup, as in
            ' DaApoio.
            Dim alunos = apoio.Distinct(Function(x) x.PK_Aluno)

            Dim anoLectivo As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, Year)
            ' The same absence query shape as DaApoio, run on the BriteRix database.
            Dim dt = BriteRix.DAL.DB.Select _
                            (BriteRix.DAL.SumarioFaltaApoioIndividual.Columns.Fk_Aluno, BriteRix.DAL.SumarioApoioIndividual.Columns.Fk_Professor, BriteRix.DAL.SumarioFaltaApoioIndividual.Columns.Fk_Disciplina, BriteRix.DAL.SumarioApoioIndividual.Columns.Grupo) _
                            .From(BriteRix.DAL.SumarioFaltaApoioIndividual.Schema) _
                            .InnerJoin(BriteRix.DAL.SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn, BriteRix.DAL.SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn) _
                            .Where(BriteRix.DAL.SumarioFaltaApoioIndividual.Columns.Fk_Aluno).In(alunos) _
                            .And(BriteRix.DAL.SumarioApoioIndividual.Columns.DataSumario).IsBetweenAnd(anoLectivo.P1DataInicio.Date, anoLectivo.P3DataFim.Date).ExecuteDataSet().Tables(0)

            Dim processos = New GLOBAL_.AlunoService().GetProcessosAlunos(alunos.ToList)
            Dim highSclItems = GLOBAL_.UtilService.ToTypedList(Of LoaderHelperDataStructs.FaltasAlunoApoio)(dt)

            For Each item As LoaderHelperDataStructs.Apoio In apoio
                item.App = AppItem.TECNICASESPECIALIZADAS
                item.Total = 0
                ' Counts absence rows matching student, group, teacher and subject. The Total set
                ' to zero just before is always overwritten.
                Dim temp = highSclItems.Where(Function(x) x.Fk_Aluno = item.PK_Aluno AndAlso x.Grupo = item.Grupo AndAlso x.Fk_Professor = item.PK_ProfessorApoio AndAlso x.Fk_Disciplina = item.PK_Disciplina)
                item.Total = temp.Count
                item.NumeroProcesso = processos(item.PK_Aluno)
            Next

            Return apoio
        End Function


        ''' <summary>
        ''' Builds one Classe per class in the selected levels for the year, each with its subjects,
        ''' and each subject with its teachers.
        ''' </summary>
        Public Function DaDisciplinasTurmas() As List(Of DW.Entities.Classe)
            Dim turmasList = New List(Of DW.Entities.Classe)
            ' The leading "distinct" collapses rows that differ only by shift, so a teacher who
            ' has several shifts of the same subject appears once. The left join keeps offerings
            ' that have no teacher assigned. Classes with school key 0 are excluded.
            Dim result = DB.Select("distinct " & Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso, Disciplina.Columns.Sigla, Turma.Columns.Fk_Ano, _
                                    MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, MatrizCurricular.Columns.Ordem, _
                                    Turma.Columns.Designacao, OfertaProfessor.Columns.Fk_Professor, _
                                    MatrizCurricular.Columns.Fk_Curso, Turma.Columns.Fk_Escola, _
                                    Curso.Columns.Nome, Turma.Columns.Pk_Turma) _
                                .From(Turma.Schema) _
                                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                .LeftOuterJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                                .Where(Turma.Columns.Fk_Ano).In(niveis).And(Turma.Columns.AnoLectivo).IsEqualTo(Year).And(Turma.Columns.Fk_Escola).IsNotEqualTo(0) _
                                .ExecuteTypedList(Of DisciplinaTurmaRow)()

            ' Holds the distinct keys of classes for this year with at least one subject flagged
            ' for MISI export. Each class is checked against it to set its export flag.
            Dim misi = MilaLia.Core.Extensions.Data.DataTables.Distinct(DB.Select("Distinct " & DisciplinaTurmaMISI.Columns.Fk_Turma _
                                                                              ).From(DisciplinaTurmaMISI.Schema) _
                                                                              .InnerJoin(Turma.Pk_TurmaColumn, DisciplinaTurmaMISI.Fk_TurmaColumn) _
                                                                              .Where(Turma.Columns.AnoLectivo).IsEqualTo(Year).And(DisciplinaTurmaMISI.Columns.ExportarParaMISI).IsEqualTo(1).ExecuteDataSet().Tables(0), DisciplinaTurmaMISI.Columns.Fk_Turma)


            ' Class-level columns repeat on every row of a class, so they are read from the
            ' group's first row.
            For Each group As IGrouping(Of Integer, DisciplinaTurmaRow) In result.GroupBy(Function(r) r.Pk_Turma)
                Dim values = group.First()

                Dim number = group.Key
                ' Stays at the enum's default unless the school uses semesters and the class has a
                ' valid organisation configured. That organisation's kind then decides between
                ' semesters and trimesters. Any other kind also leaves the default.
                Dim type As DW.TipoOrganizacao = Nothing
                If escolaUsaSemestres Then
                    Dim avaliacaoSemestres = _dadosExtraLoader.GetConfigTurma(number).AvaliacaoSemestres
                    If avaliacaoSemestres.IsOrganizacaoValida Then
                        Dim organizacao = OrganizacaoFactory.GetById(avaliacaoSemestres.IdOrganizacao)
                        '(obter tipo de organizacao a partir IdOrganizacao)
                        If organizacao.Tipo = Organizacao.TipoOrganizacao.SEMESTRES Then
                            type = DW.TipoOrganizacao.SEMESTRES
                        End If
                        If organizacao.Tipo = Organizacao.TipoOrganizacao.TRIMESTRES Then
                            type = DW.TipoOrganizacao.TRIMESTRES
                        End If
                    End If
                End If
                ' Every class is created as regular teaching. The MISI flag is true only when the
                ' class key is in the export set.
                Dim turma1 = New DW.Entities.Classe(number.ToString, values.Designacao, values.Fk_Ano, _mapper.GetEscola(values.Fk_Escola), values.Fk_Curso, values.Nome, DW.TipoEnsino.REGULAR, misi.Contains(number), type)
                ' Within a class, the rows for one subject differ only by teacher, so subject
                ' fields come from the first row.
                For Each disGroup In group.GroupBy(Function(r) r.Pk_Disciplina)
                    Dim valuesGr = disGroup.First()

                    Dim disciplinaTurma = New DW.Entities.DisciplinaTurma
                    disciplinaTurma.Nome = valuesGr.NomeExtenso
                    disciplinaTurma.Sigla = valuesGr.Sigla
                    disciplinaTurma.Ordem = valuesGr.Ordem
                    ' When the subject has no option group, the option is an empty string rather
                    ' than a number.
                    disciplinaTurma.OpcaoDisciplinar = If(valuesGr.Fk_GrupoOpcaoDisciplinar Is Nothing, "", valuesGr.Fk_GrupoOpcaoDisciplinar.Value.ToString)
                    disciplinaTurma.HasExam = False
                    ' The MISI code comes from the mapper, not from the query.
                    disciplinaTurma.CodigoMisi = _mapper.GetDisciplina(valuesGr.Pk_Disciplina)


                    For Each turmadisProf In disGroup
                        ' A zero teacher key is skipped, which covers offerings without an
                        ' assigned teacher. Teachers whose mapped name is empty are skipped as
                        ' well.
                        If turmadisProf.Fk_Professor = 0 Then Continue For

                        Dim dp = _mapper.GetDadosProfessor(turmadisProf.Fk_Professor)
                        If dp.Nome = "" Then Continue For
                        disciplinaTurma.Teachers.Add(New DW.Professor(turmadisProf.Fk_Professor, dp.Nome, dp.NumeroContribuinte))
                    Next
                    ' A subject is added even when no teacher passed the filters, leaving its
                    ' teacher list empty.
                    turma1.Disciplinas.Add(disciplinaTurma)
                Next
                turmasList.Add(turma1)
            Next

            Return turmasList
        End Function

#End Region

    End Class
End Namespace
