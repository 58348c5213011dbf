Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
    ''' <summary>
    ''' The secondary classes' subjects and the students who pass their year by their secondary
    ''' qualification (the secondary class migration's reads).
    ''' </summary>
    Partial Public Class TurmaService

        ''' <summary>
        ''' The class's subjects that the curriculum distributes to the year idAno (its offers whose
        ''' matrix has a distribution of that year), in curriculum order, with the offer, matrix,
        ''' distribution, weekly hours and the secondary subject type.
        ''' </summary>
        Public Function DaListaDisciplinasTurmaSecundario(pkTurma As Integer, idAno As Integer) As List(Of DTODisciplinasTurmaSecundario)
            ' The inner join on the distribution drops offers whose matrix has no distribution for
            ' idAno. A matrix with several distributions of that year yields several rows, which
            ' DisciplinasSecundario collapses to one. The weekly hours read here are the offer's
            ' own CargaHorariaSemanal.
            Dim dt = DALENSINOBASICO.DB.Select(
                    DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn.QualifiedName & " Pk_Disciplina",
                    DALENSINOBASICO.Disciplina.NomeExtensoColumn.QualifiedName & " NomeExtenso",
                    DALENSINOBASICO.Disciplina.NomeReduzidoColumn.QualifiedName & " NomeReduzido",
                    DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " Pk_OfertaCurricular",
                    DALENSINOBASICO.OfertaCurricular.CargaHorariaSemanalColumn.QualifiedName & " CargaHorariaSemanal",
                    DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " Pk_MatrizCurricular",
                    DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar",
                    DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName & " Ordem",
                    DALENSINOBASICO.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & " Pk_DistribuicaoCurricular").
                From(DALENSINOBASICO.OfertaCurricular.Schema).
                InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                InnerJoin(DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                Where(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).IsEqualTo(pkTurma).
                And(DALENSINOBASICO.DistribuicaoCurricular.Fk_AnoColumn).IsEqualTo(idAno).
                OrderAsc(DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName).
                ExecuteDataSet().Tables(0)
            ' Both public lists go through the same builder, so de-duplication and subject-type
            ' lookup work the same way for existing and new classes.
            Return DisciplinasSecundario(dt)
        End Function

        ''' <summary>
        ''' The subjects a new class of the course and year gets: the course's active matrix lines
        ''' with a distribution of the year (of the school's courses when idEscola is given), in
        ''' curriculum order, as DaListaDisciplinasNovaTurma lists them, with the secondary type.
        ''' </summary>
        Public Function DaListaDisciplinasNovaTurmaSecundario(idCurso As Integer, idAno As Integer, idEscola As Integer) As List(Of DTODisciplinasTurmaSecundario)
            ' The weekly hours come from the distribution's CargaHoraria, under the same alias as
            ' the offer's hours in the other query. No offer column is selected here.
            Dim q = DALENSINOBASICO.DB.Select(
                    DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn.QualifiedName & " Pk_Disciplina",
                    DALENSINOBASICO.Disciplina.NomeExtensoColumn.QualifiedName & " NomeExtenso",
                    DALENSINOBASICO.Disciplina.NomeReduzidoColumn.QualifiedName & " NomeReduzido",
                    DALENSINOBASICO.DistribuicaoCurricular.CargaHorariaColumn.QualifiedName & " CargaHorariaSemanal",
                    DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " Pk_MatrizCurricular",
                    DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar",
                    DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName & " Ordem",
                    DALENSINOBASICO.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & " Pk_DistribuicaoCurricular").
                From(DALENSINOBASICO.MatrizCurricular.Schema).
                InnerJoin(DALENSINOBASICO.Curso.Pk_CursoColumn, DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn).
                InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                InnerJoin(DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                Where(DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn).IsEqualTo(idCurso).
                And(DALENSINOBASICO.MatrizCurricular.DisciplinaActivaColumn).IsNotEqualTo(0).
                And(DALENSINOBASICO.DistribuicaoCurricular.Fk_AnoColumn).IsEqualTo(idAno)
            ' An idEscola of 0 applies no school filter. The result of And is assigned back to q
            ' so the condition stays part of the query that is run below.
            If idEscola <> 0 Then q = q.And(DALENSINOBASICO.Curso.Fk_EscolaColumn).IsEqualTo(idEscola)
            ' The query is sorted by Ordem before the builder runs, because the builder keeps rows
            ' in the order it reads them.
            Dim dt = q.OrderAsc(DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName).ExecuteDataSet().Tables(0)
            Return DisciplinasSecundario(dt)
        End Function

        ''' <summary>One entry per matrix line (the first row of each), with its secondary subject type.</summary>
        Private Shared Function DisciplinasSecundario(dt As DataTable) As List(Of DTODisciplinasTurmaSecundario)
            ' The list holds one entry per distinct Pk_MatrizCurricular, in the order the table's
            ' rows arrive.
            Dim res As New List(Of DTODisciplinasTurmaSecundario)
            ' The distinct matrix keys let the type lookup run as one IN query rather than one
            ' query per row.
            Dim idsMatriz = dt.Distinct(Of Integer)("Pk_MatrizCurricular").ToList()
            Dim tipos As New Dictionary(Of Integer, Integer)
            ' The lookup is skipped when the table is empty, so no query is built with an empty IN
            ' list.
            If idsMatriz.Count > 0 Then
                For Each c As DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario In New DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundarioCollection().
                        Where(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, SubSonic.Comparison.In, idsMatriz).Load()
                    ' A matrix line with several correspondence rows keeps the type of the first
                    ' one loaded. Later rows are ignored.
                    If Not tipos.ContainsKey(c.Fk_MatrizCurricular) Then tipos(c.Fk_MatrizCurricular) = c.Fk_TipoDisciplina
                Next
            End If
            Dim vistas As New HashSet(Of Integer)
            For Each r As DataRow In dt.Rows
                Dim idMatriz = r.Try("Pk_MatrizCurricular", 0)
                ' HashSet.Add returns False for a key already seen, so only the first row of each
                ' matrix line is kept. For example, matrix 7 returned twice, once per
                ' distribution, gives a single entry.
                If Not vistas.Add(idMatriz) Then Continue For
                ' Values with no selected column are passed as fixed "", 0 and False. The subject
                ' type is 0 when the matrix line has no correspondence row.
                res.Add(New DTODisciplinasTurmaSecundario(r.Try("Pk_Disciplina", 0), r.Try("Pk_OfertaCurricular", 0), idMatriz, r.Try("Pk_DistribuicaoCurricular", 0),
                                                          r.Try("Fk_GrupoOpcaoDisciplinar", 0), r.Try("NomeExtenso", ""), r.Try("NomeReduzido", ""), r.Try("Ordem", 0),
                                                          "", 0, 0, r.Try("CargaHorariaSemanal", 0.0), False, If(tipos.ContainsKey(idMatriz), tipos(idMatriz), 0), False))
            Next
            Return res
        End Function

        ''' <summary>
        ''' The enrolments of the class (each with its student) whose student's active secondary
        ''' qualification records passing the class's year (Transita10Ano/11Ano/12Ano; the year
        ''' keys 14 to 16 are the 10th to 12th years, as the secondary services count them).
        ''' </summary>
        Public Function DaMatriculasTransitantesPelaHabilitacaoDaTurma(pkTurma As Integer) As List(Of Tuple(Of Integer, Integer))
            ' The tuples come back as (enrolment, student). A student with two qualifying
            ' enrolments in the class appears twice.
            Return Transitantes({pkTurma}).Where(Function(x) x.Item1 = pkTurma).Select(Function(x) Tuple.Create(x.Item2, x.Item3)).ToList()
        End Function

        ''' <summary>The number of such students of each class given (0 for a class with none).</summary>
        Public Function DaNumeroAlunosTransitantesPelaHabilitacaoEmTurmas(pksTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
            ' Duplicate class keys are collapsed, so each class has one dictionary entry.
            Dim ids = pksTurma.Distinct().ToList()
            ' Every requested class starts at 0, so classes with no passing students still appear
            ' in the result.
            Dim res = ids.ToDictionary(Function(x) x, Function(x) 0)
            For Each g In Transitantes(ids).GroupBy(Function(x) x.Item1)
                ' Students are counted once each, not enrolments. For example, enrolments 10 and
                ' 11 of student 5 in the same class give a count of 1.
                res(g.Key) = g.Select(Function(x) x.Item3).Distinct().Count()
            Next
            Return res
        End Function

        ''' <summary>(class, enrolment, student) of the passing students of the classes.</summary>
        Private Shared Function Transitantes(pksTurma As IEnumerable(Of Integer)) As List(Of Tuple(Of Integer, Integer, Integer))
            Dim res As New List(Of Tuple(Of Integer, Integer, Integer))
            ' The input is de-duplicated here too, since this method can be called directly with a
            ' repeated list.
            Dim ids = pksTurma.Distinct().ToList()
            ' An empty class list returns at once, without a query.
            If ids.Count = 0 Then Return res
            ' Only enrolments whose situation is Matriculado or Permanencias are read. The class's
            ' year key decides which pass flag is checked further down.
            Dim dt = DALENSINOBASICO.DB.Select(
                    DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & " Pk_Matricula",
                    DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno",
                    DALENSINOBASICO.Turma.Pk_TurmaColumn.QualifiedName & " Pk_Turma",
                    DALENSINOBASICO.Turma.Fk_AnoColumn.QualifiedName & " Fk_Ano").
                From(DALENSINOBASICO.Matricula.Schema).
                InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).
                Where(DALENSINOBASICO.Turma.Pk_TurmaColumn).In(ids).
                And(DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn).In(DALENSINOBASICO.SituacaoMatricula.Matriculado, DALENSINOBASICO.SituacaoMatricula.Permanencias).
                ExecuteDataSet().Tables(0)
            Dim alunos = dt.Distinct(Of Integer)("Fk_Aluno").ToList()
            ' When no enrolment matched, the qualification query is skipped.
            If alunos.Count = 0 Then Return res
            ' Inactive qualifications are dropped before grouping. When a student has several
            ' active ones, only the first loaded is used.
            Dim habilitacoes = New DALIDENT.HabilitacoesSecundarioCollection().
                Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno, SubSonic.Comparison.In, alunos).Load().
                Where(Function(h) h.Activo).GroupBy(Function(h) h.Fk_Aluno).ToDictionary(Function(g) g.Key, Function(g) g.First())
            For Each r As DataRow In dt.Rows
                Dim h As DALIDENT.HabilitacoesSecundario = Nothing
                ' Enrolments of students with no active qualification are skipped and never count
                ' as passing.
                If Not habilitacoes.TryGetValue(r.Try("Fk_Aluno", 0), h) Then Continue For
                Dim transita As Boolean
                ' The class year picks the flag. For example, a class with Fk_Ano 15 reads
                ' Transita11Ano. Any year other than 14, 15 or 16 never passes.
                Select Case r.Try("Fk_Ano", 0)
                    Case 14 : transita = h.Transita10Ano
                    Case 15 : transita = h.Transita11Ano
                    Case 16 : transita = h.Transita12Ano
                    Case Else : transita = False
                End Select
                ' The tuple order (class, enrolment, student) is the one both public callers read
                ' as Item1, Item2 and Item3.
                If transita Then res.Add(Tuple.Create(r.Try("Pk_Turma", 0), r.Try("Pk_Matricula", 0), r.Try("Fk_Aluno", 0)))
            Next
            Return res
        End Function

    End Class
End Namespace
