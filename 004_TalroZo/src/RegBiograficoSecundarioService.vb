' Builds the rows of a secondary-school student record: one DataTable row per subject. Each row
' holds the subject name and, for each enrolment, the school year, grade, turma, class number,
' three period grades, three final grades, total absences, an observation and the enrolment id.
' RegistoBioNew drives the work. It reads the student's external exams, optionally turns those
' backed by an active secondary qualification into extra subjects, then calls GetListaDisciplinas
' for the ordered subject list and GetMatriculas for the enrolments. For every subject and
' enrolment pair it calls DaFaltasENotasAlunoRegistoBiograficoSec, which returns one row of
' absences and period grades, and then raises the final columns with exam grades. The caller
' supplies the target table with its columns already in place and a legend list that receives the
' codes of non-numeric grades.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

''' <summary>
''' Holds no state between calls: each method builds its own service objects and queries the
''' database afresh, so the public methods can be called in any order and repeatedly.
''' </summary>
Public Class RegBiograficoSecundarioService
    'Classe que é utilizada para obter os dados os técnicos legais do aluno

    'Classe Interna
    Public Class Disciplina

        ''' <summary>
        ''' Subject as handed back to callers; together with idDisciplina, the option group and type
        ''' identify a curriculum entry, so one subject can appear several times with different
        ''' groups or types.
        ''' </summary>
        Property idDisciplina As Int32
        Property idTipo As Int32
        ''' <summary>
        ''' Display name; GetListaDisciplinas appends a language-level suffix for some option groups
        ''' before returning it.
        ''' </summary>
        Property disciplina As String
        Property idGrupoOpcaoDisciplinar As Int32
    End Class


    ''' <summary>
    ''' Adds the sort position used only while ordering subjects in GetListaDisciplinas: curriculum
    ''' matrix order for enrolled and course subjects, 9999 for subjects added through
    ''' AdicaoCurriculoAluno, 50 by default for exam-only subjects.
    ''' </summary>
    Public Class DisciplinaOrdemHelper
        Inherits Disciplina
        Property Ordem As Int32
    End Class

    ''' <summary>
    ''' One enrolment seen through the turma reached by its enrolment lines, built by GetMatriculas
    ''' in school-year then enrolment-date order.
    ''' </summary>
    Private Class Matricula

        Property idMatricula As Int32
        Property idTurma As Int32
        Property idAno As Int32
        ''' <summary>
        ''' Display form of anoLetivoInteiro, such as "2019/2020".
        ''' </summary>
        Property anoLetivo As String
        Property ano As String
        Property turma As String
        ''' <summary>
        ''' Student's number in the turma; taken from MatriculaSecundarioExtra, or 0, when the turma
        ''' is not the enrolment's own.
        ''' </summary>
        Property ordem As Int32
        ''' <summary>
        ''' When true, RegistoBioNew shows the three period grades of this enrolment as "--".
        ''' </summary>
        Property naoSujeitoAvaliacao As Boolean
        Property anoLetivoInteiro As Int32
        ''' <summary>
        ''' Situations 7 and 3 replace the observation cell with "Mudou de Turma" and "Transferido".
        ''' </summary>
        Property idSituacao As Int32

    End Class

    ''' <summary>
    ''' Same as the overload below with anoLetivo 0, which leaves the school-year filter out so
    ''' subjects from every year of the grades in lAnos are returned.
    ''' </summary>
    Public Function GetListaDisciplinas(idAluno As Int32, lAnos As List(Of Int32), lDiscComExame As List(Of Tuple(Of Int32, Int32, Int32))) As List(Of Disciplina)
        Return GetListaDisciplinas(idAluno, lAnos, lDiscComExame, 0)
    End Function

    ''' <summary>
    ''' Returns the student's subjects for the grades in lAnos, ordered for display. It merges three
    ''' sources: subjects on the student's enrolment lines, subjects added through
    ''' AdicaoCurriculoAluno, and the exam tuples (subject, option group, type) not already present.
    ''' Subjects that match a row of the curriculum matrix of the student's active secondary course
    ''' come first in matrix order; the rest follow by their own order.
    ''' </summary>
    Public Function GetListaDisciplinas(idAluno As Int32, lAnos As List(Of Int32), lDiscComExame As List(Of Tuple(Of Int32, Int32, Int32)), anoLetivo As Int32) As List(Of Disciplina)

        ' Position given to an exam subject found neither among the enrolled subjects nor in the
        ' course matrix; it sorts among the non-course subjects and before the 9999 additions.
        Const ordemPadraoDisciplina As Int32 = 50

        ' Internal code of the student's active secondary course. Only a positive code loads the
        ' matrix below; otherwise lDisciplinasOrdemCurso stays empty and no subject is treated as
        ' a course subject.
        Dim codigoCurso As Int32 = DALIDENT.DB.Select(DALIDENT.HabilitacoesSecundario.Columns.CodigoInternoCurso). _
            From(DALIDENT.HabilitacoesSecundario.Schema). _
            Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno). _
            And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsEqualTo(1). _
            ExecuteScalar(Of Int32)()

        Dim lDisciplinasOrdemCurso = New List(Of DisciplinaOrdemHelper)
        '[utilizado para criar objeto inicial com dados iniciais]
        If codigoCurso > 0 Then

            ' Matrix rows of the official course with that code. ISNULL turns a missing type
            ' correspondence into 0, so these rows can be compared by value with the exam tuples
            ' and with the enrolled subjects.
            lDisciplinasOrdemCurso = DALENSINOBASICO.DB.Select(
                DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " idDisciplina", _
                DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " idGrupoOpcaoDisciplinar", _
                "ISNULL(" & DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & ", 0) as idTipo", _
                DALENSINOBASICO.MatrizCurricular.Columns.Ordem).
                From(DALENSINOBASICO.MatrizCurricular.Schema).
                InnerJoin(DALENSINOBASICO.Curso.Pk_CursoColumn, DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn).
                LeftOuterJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                Where(DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(codigoCurso). _
                And(DALENSINOBASICO.Curso.Columns.CursoOficial).IsNotEqualTo(0).
                ExecuteTypedList(Of DisciplinaOrdemHelper)()

        End If

        ' Subjects on the student's enrolment lines in turmas of the grades in lAnos, skipping
        ' lines with situation 5. Grouping by subject, name, option group and type merges repeats
        ' across years and keeps the highest matrix order of each group. The year filter is added
        ' only when anoLetivo is positive.
        Dim dtDisciplinas1 As DataTable = SQL.Q(BdItem.AUI_Identidades, _
               DALENSINOBASICO.DB.Select(
               DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " idDisciplina",
               DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " disciplina",
               DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " idGrupoOpcaoDisciplinar",
               "MAX(" & DALENSINOBASICO.MatrizCurricular.Columns.Ordem & ") AS " & DALENSINOBASICO.MatrizCurricular.Columns.Ordem,
               DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " idTipo").
               From(DALENSINOBASICO.Disciplina.Schema).
               InnerJoin(DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn).
               InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
               InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).
               InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).
               InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).
               InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).
               LeftOuterJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
               BuildSqlStatement() & " WHERE " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " = @idAluno AND " & DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN " & UtilService.BuildIN(lAnos, "") & If(anoLetivo > 0, " AND " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @anoLetivo", "") &
               " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5" &
               " GROUP BY " & String.Join(", ", {DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, DALENSINOBASICO.Disciplina.Columns.NomeExtenso, DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina}) &
               " ORDER BY " & DALENSINOBASICO.MatrizCurricular.Columns.Ordem,
               SQL.Parameter(Of Int32)("idAluno", idAluno), SQL.Parameter(Of Int32)("anoLetivo", anoLetivo))


        ' Appends subjects added to the student's curriculum in turmas of the same grades, and the
        ' same year if one is given. They get Ordem 9999 and bring no option group or type values.
        dtDisciplinas1.Merge(SQL.Q(BdItem.AUI_Identidades,
            DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " idDisciplina",
            DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " disciplina",
            "9999 AS Ordem").
            From(DALENSINOBASICO.Disciplina.Schema).
            InnerJoin(DALENSINOBASICO.AdicaoCurriculoAluno.Fk_DisciplinaColumn, DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn).
            InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.AdicaoCurriculoAluno.Fk_MatriculaColumn).
            InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).
            BuildSqlStatement() & " WHERE " & DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN " & UtilService.BuildIN(lAnos, "") & If(anoLetivo > 0, " AND " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @anoLetivo", "") &
            " AND " & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " = @idAluno",
            SQL.Parameter(Of Int32)("anoLetivo", anoLetivo),
            SQL.Parameter(Of Int32)("idAluno", idAluno)))

        ' Typed copy used as the working set from here on; exam subjects are appended to it in the
        ' loop below.
        Dim dtDisciplinas As List(Of DisciplinaOrdemHelper) = dtDisciplinas1.ToTypedList(Of DisciplinaOrdemHelper)()

        ' An exam tuple is added only when no subject with the same id and option group is present
        ' yet. Because each added entry joins dtDisciplinas, a tuple repeated in lDiscComExame,
        ' for example once per exam phase, is still added only once.
        For Each disciplina In lDiscComExame
            'Do Curso, com tipo certo
            Dim ordemDisc = dtDisciplinas.FirstOrDefault(Function(x) x.idDisciplina = disciplina.Item1 AndAlso
                                                                        x.idGrupoOpcaoDisciplinar = disciplina.Item2 AndAlso
                                                                        x.idTipo = disciplina.Item3)

            If ordemDisc IsNot Nothing Then
                Continue For
            End If

            'Do Curso, outro tipo
            ordemDisc = dtDisciplinas.FirstOrDefault(Function(x) x.idDisciplina = disciplina.Item1 AndAlso
                                                                 x.idGrupoOpcaoDisciplinar = disciplina.Item2)

            ' A match on subject and option group is enough: the existing entry keeps its own type
            ' and the exam's type is ignored.
            If ordemDisc IsNot Nothing Then
                Continue For
            End If

            '[procura ordem no objeto ja criado]
            'APENAS POR DISCIPLINA
            Dim ordemDisc2 = lDisciplinasOrdemCurso.FirstOrDefault(Function(x) x.idDisciplina = disciplina.Item1)
            ' With an option group, the course lookup must also match group and type, and it
            ' yields Nothing rather than falling back to the subject-only match. Example: tuple
            ' (30, 0, 2) takes the first matrix row of subject 30, while tuple (30, 25, 2) needs a
            ' matrix row with group 25 and type 2.
            If disciplina.Item2 > 0 Then
                ordemDisc2 = lDisciplinasOrdemCurso.FirstOrDefault(Function(x) x.idDisciplina = disciplina.Item1 AndAlso x.idGrupoOpcaoDisciplinar = disciplina.Item2 AndAlso x.idTipo = disciplina.Item3)
            End If

            ' Defaults are the exam's type and order 50; a matrix match replaces both, so when the
            ' group also agrees the entry counts as a course subject in the sort below.
            Dim idTipo = disciplina.Item3
            Dim ordem As Int32 = ordemPadraoDisciplina


            If ordemDisc2 IsNot Nothing Then
                ordem = ordemDisc2.Ordem
                idTipo = ordemDisc2.idTipo
            End If

            'Se não pertencer ao Curso, Set o valor da disciplina para ser presente na Lista
            dtDisciplinas.Add(New DisciplinaOrdemHelper With {.idDisciplina = disciplina.Item1,
                                                          .idGrupoOpcaoDisciplinar = disciplina.Item2,
                                                          .idTipo = idTipo,
                                                          .Ordem = ordem,
                                                          .disciplina = New DALENSINOBASICO.Disciplina(disciplina.Item1).NomeExtenso}
                )
        Next

        ' Group Join pairs each subject with the course matrix rows that have the same subject,
        ' option group and type. Sorting on doCurso descending puts course subjects (True) first
        ' by matrix position, then the others by their own Ordem. Example: a course subject at
        ' matrix order 3, an exam-only subject at 50 and an added subject at 9999 come out in that
        ' order.
        Dim disciplinasAOrdenar = (From d In dtDisciplinas
                                  Group Join dc In lDisciplinasOrdemCurso On d.idDisciplina Equals dc.idDisciplina And d.idGrupoOpcaoDisciplinar Equals dc.idGrupoOpcaoDisciplinar And d.idTipo Equals dc.idTipo Into disciplinaCurso = Group
                                  Let doCurso = disciplinaCurso IsNot Nothing AndAlso disciplinaCurso.Any()
                                  Select New With {.disciplina = d, .doCurso = doCurso, .ordemFinal = If(doCurso, disciplinaCurso(0).Ordem, d.Ordem)}).OrderByDescending(Function(x) x.doCurso).ThenBy(Function(x) x.ordemFinal)


        ' Output list in the sorted order, built with plain Disciplina objects so the sort fields
        ' are not returned.
        Dim lDisciplinaAluno As New List(Of Disciplina)

        For Each disciplina In disciplinasAOrdenar
            Dim nome As String
            Dim obr As Boolean
            nome = disciplina.disciplina.disciplina

            ' Option groups 25, 26 and 43 get the suffixes (LI), (LII) and (LIII) appended
            ' straight to the name, so the same subject in different groups gets distinct labels.
            Select Case disciplina.disciplina.idGrupoOpcaoDisciplinar
                Case 25
                    nome = nome & "(LI)"
                Case 26
                    nome = nome & "(LII)"
                Case 43
                    nome = nome & "(LIII)"
            End Select

            ' Subject 216 is kept only once, at its first position in the sorted list, even when
            ' it appears under several option groups or types; every other subject keeps all of
            ' its entries.
            obr = disciplina.disciplina.idDisciplina = 216
            If obr And lDisciplinaAluno.Any(Function(x) x.idDisciplina = 216) Then Continue For
            lDisciplinaAluno.Add(New Disciplina With {.disciplina = nome, .idDisciplina = disciplina.disciplina.idDisciplina, .idTipo = disciplina.disciplina.idTipo, .idGrupoOpcaoDisciplinar = disciplina.disciplina.idGrupoOpcaoDisciplinar})

        Next

        Return lDisciplinaAluno

    End Function


    ''' <summary>
    ''' Returns the student's enrolments in turmas of the grades in lAnos, ordered by school year
    ''' then enrolment date. The turma is reached through the curricular offers of the enrolment
    ''' lines, so one row comes out per turma in which the student has lines. Grouping on every
    ''' selected column removes the repeats caused by several lines.
    ''' </summary>
    Private Function GetMatriculas(idAluno As Int32, lAnos As List(Of Int32)) As List(Of Matricula)
        Dim utilService = New UtilService()

        'Obter matriculas do aluno
        '-----------------------------------------------------------------------------------

        Dim dtMatriculas As DataTable = DALENSINOBASICO.DB.Select(
            New Aggregate(DALENSINOBASICO.Turma.Pk_TurmaColumn, "Pk_Turma", AggregateFunction.GroupBy),
            New Aggregate(DALENSINOBASICO.Turma.AnoLectivoColumn, "AnoLectivo", AggregateFunction.GroupBy),
            New Aggregate(DALENSINOBASICO.Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy),
            New Aggregate(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, "Pk_Matricula", AggregateFunction.GroupBy),
            New Aggregate(DALENSINOBASICO.Matricula.NumeroOrdemTurmaColumn, "NumeroOrdemTurma", AggregateFunction.GroupBy),
            New Aggregate(DALENSINOBASICO.Turma.Fk_AnoColumn, "Fk_Ano", AggregateFunction.GroupBy),
            New Aggregate(DALENSINOBASICO.Matricula.NaoSujeitoAvaliacaoColumn, "NaoSujeitoAvaliacao", AggregateFunction.GroupBy),
            New Aggregate(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, AggregateFunction.GroupBy),
            New Aggregate(DALENSINOBASICO.Matricula.Fk_TurmaColumn, "Fk_Turma", AggregateFunction.GroupBy),
            New Aggregate(DALENSINOBASICO.Matricula.DataMatriculaColumn, DALENSINOBASICO.Matricula.Columns.DataMatricula, AggregateFunction.GroupBy),
            New Aggregate(DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn, DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula, AggregateFunction.GroupBy),
            New Aggregate(DALENSINOBASICO.Matricula.Fk_TipoEnsinoColumn, "Fk_TipoEnsino", AggregateFunction.GroupBy),
            New Aggregate(DALENSINOBASICO.Matricula.Fk_AnoRegularColumn, "Fk_AnoRegular", AggregateFunction.GroupBy)).
            From(DALENSINOBASICO.Turma.Schema).
            InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).
            InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).
            InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).
            InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).
            Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno). _
            And(DALENSINOBASICO.Turma.Columns.Fk_Ano).In(lAnos).
            OrderAsc(DALENSINOBASICO.Turma.Columns.AnoLectivo, DALENSINOBASICO.Matricula.Columns.DataMatricula).
            ExecuteDataSet().Tables(0)

        ' Names for every grade id seen in the rows, from both Fk_Ano and Fk_AnoRegular, are
        ' loaded in one call; zero values are left out.
        Dim dicAnoEscolar = utilService.DaListaNomeAnoEscolar(dtMatriculas.Rows.Cast(Of DataRow).SelectMany(Function(x) {DataRows.Try(x, "Fk_Ano", 0), DataRows.Try(x, "Fk_AnoRegular", 0)}). _
                                                                  Where(Function(x) x > 0).Distinct.ToList)



        'Colocar as matriculas numa lista
        Dim lMatriculas As New List(Of Matricula)
        For Each row As DataRow In dtMatriculas.Rows
            Dim oMatricula As New Matricula

            oMatricula.anoLetivoInteiro = DataRows.Try(row, "AnoLectivo", 0)
            ' Example: 2019 becomes "2019/2020".
            oMatricula.anoLetivo = oMatricula.anoLetivoInteiro & "/" & (oMatricula.anoLetivoInteiro + 1)
            oMatricula.turma = DataRows.Try(row, "Designacao")
            oMatricula.idAno = DataRows.Try(row, "Fk_Ano", 0)

            ' Grade id used for the displayed name is resolved by CursoArtisticoHelper from the
            ' turma's grade, the teaching type, the regular grade and the turma, then looked up in
            ' dicAnoEscolar.
            Dim idAno = CursoArtisticoHelper.DaIdAnoEscolaridadeMatricula(oMatricula.idAno, DataRows.Try(row, "Fk_TipoEnsino", 0), DataRows.Try(row, "Fk_AnoRegular", 0), DataRows.Try(row, "Pk_Turma", 0))

            oMatricula.ano = dicAnoEscolar(idAno).NomeAbreviadoParaTurma
            oMatricula.idMatricula = DataRows.Try(row, "Pk_Matricula", 0)
            ' Class number in the enrolment's own turma; it is replaced below when this row's
            ' turma differs.
            oMatricula.ordem = DataRows.Try(row, "NumeroOrdemTurma", 0).ToString
            oMatricula.naoSujeitoAvaliacao = DataRows.Try(Of Boolean)(row, "NaoSujeitoAvaliacao", False)
            oMatricula.idTurma = DataRows.Try(row, "Pk_Turma", 0)
            oMatricula.idSituacao = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula, 0)

            ' Turma stored on the enrolment itself, compared with the turma reached through the
            ' enrolment lines.
            Dim lTurmaOnMatricula As Int32 = DataRows.Try(row, "Fk_Turma", 0)

            '------ Alterar Numero Aluno para matricula secundario extra

            If oMatricula.idTurma <> lTurmaOnMatricula Then

                ' When the lines belong to a turma other than the enrolment's own, the class
                ' number comes from the MatriculaSecundarioExtra record for that enrolment and
                ' turma; without such a record it becomes 0.
                Dim MatriculaSecundarioExtra = DALENSINOBASICO.DB.Select().
                    From(DALENSINOBASICO.MatriculaSecundarioExtra.Schema). _
                    Where(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(oMatricula.idMatricula). _
                    And(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(oMatricula.idTurma). _
                    ExecuteSingle(Of DALENSINOBASICO.MatriculaSecundarioExtra)

                oMatricula.ordem = 0
                If MatriculaSecundarioExtra IsNot Nothing Then
                    oMatricula.ordem = MatriculaSecundarioExtra.Numeracao.ToString
                End If

            End If

            lMatriculas.Add(oMatricula)

        Next

        Return lMatriculas

    End Function

    ''' <summary>
    ''' Appends one row per subject to dt and returns it. The layout is the subject name, then 13
    ''' cells per enrolment (school year, grade, turma, class number, three period grades, three
    ''' final grades, total absences, observation, enrolment id), then 13 placeholder cells for each
    ''' missing slot up to nAnos. dt must already have columns in this order. legenda receives "code
    ''' » description" entries and is replaced by a deduplicated list.
    ''' </summary>
    Public Function RegistoBioNew(dt As DataTable, pkAluno As Int32, lAnos As List(Of Int32), ByRef legenda As List(Of String), nAnos As Int32, incluirExamesExternos As Boolean) As DataTable


        Dim matriculasService = New EnsinoBasico.MatriculasNovoLayoutService()
        Dim utilService = New UtilService()

        'Vai tratar de todas as Disciplinas
        Dim dtDiscENE = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina,
                                              DALENSINOBASICO.DisciplinaENE.Columns.Fk_TipoDisciplina,
                                              DALENSINOBASICO.DisciplinaENE.Columns.Fk_GrupoOpcaoDisciplinar,
                                              DALENSINOBASICO.ExameSecundario.Columns.AnoLectivo,
                                              DALENSINOBASICO.ExameSecundario.Columns.ExameValores,
                                              DALENSINOBASICO.ExameSecundario.Columns.Fase).
        From(DALENSINOBASICO.ExameSecundario.Schema).
        InnerJoin(DALENSINOBASICO.LigacaoExameDisciplinaENE.CodExameColumn, DALENSINOBASICO.ExameSecundario.CodExameColumn).
        InnerJoin(DALENSINOBASICO.DisciplinaENE.Pk_DisciplinaEnesColumn, DALENSINOBASICO.LigacaoExameDisciplinaENE.Fk_DisciplinaENESColumn).
        InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.DisciplinaENE.Fk_DisciplinaColumn).
        Where(DALENSINOBASICO.ExameSecundario.Columns.Fk_Aluno).IsEqualTo(pkAluno).
        And(DALENSINOBASICO.ExameSecundario.Columns.Interno).IsEqualTo(0).
        And(DALENSINOBASICO.ExameSecundario.Columns.Ingresso).IsEqualTo(0).ExecuteDataSet.Tables(0)

        ' Tuples of (subject, option group, type) passed to GetListaDisciplinas; the list stays
        ' empty unless incluirExamesExternos is set.
        Dim discComExame As New List(Of Tuple(Of Int32, Int32, Int32))

        If incluirExamesExternos Then
            ' Grade records of the student's active secondary qualifications.
            Dim habilitacoes = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundarioNota.Schema).
                                InnerJoin(DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn, DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn).
                                Where(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).
                                And(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(pkAluno).ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioNotaCollection)().GetList()

            For Each row As DataRow In dtDiscENE.Rows

                Dim idDisciplina = DataRows.Try(row, DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)
                Dim idGrupoOpcao = DataRows.Try(row, DisciplinaENE.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim idTipoDisciplina = DataRows.Try(row, DisciplinaENE.Columns.Fk_TipoDisciplina, 0)

                Dim oHabilitacao As DALIDENT.HabilitacoesSecundarioNota = Nothing

                ' With a type, the qualification grade must match subject, option group and type;
                ' with type 0, any grade for the subject is enough. Only exams backed by such a
                ' grade become subject tuples.
                If idTipoDisciplina > 0 Then

                    oHabilitacao = habilitacoes.FirstOrDefault(Function(x) x.Fk_Disciplina = idDisciplina AndAlso
                                                           x.Fk_GrupoOpcaoDisciplinar = idGrupoOpcao AndAlso
                                                           x.Fk_TipoDisciplina = idTipoDisciplina)
                Else
                    oHabilitacao = habilitacoes.FirstOrDefault(Function(x) x.Fk_Disciplina = idDisciplina)
                End If

                If oHabilitacao Is Nothing Then Continue For

                discComExame.Add(New Tuple(Of Int32, Int32, Int32)(idDisciplina, idGrupoOpcao, idTipoDisciplina))

            Next

        End If

        ' Overload without a school-year filter, so subjects from every year of the grades in
        ' lAnos are listed.
        Dim dtDisciplinas = GetListaDisciplinas(pkAluno, lAnos, discComExame)
        Dim lMatriculas As List(Of Matricula) = GetMatriculas(pkAluno, lAnos)

        For Each disciplina In dtDisciplinas

            'Adicionar Disciplina
            Dim newRow As New List(Of String)
            Dim nome = disciplina.disciplina

            ' Subject 379 gets a suffix from the enrolment-line parameter of each enrolment. When
            ' several enrolments have one, the last in year order wins, and an empty or missing
            ' parameter keeps the previous value.
            If disciplina.idDisciplina = 379 Then
                'A EDUCACAO FISICA TEM QUE FICAR COM A MODALIDADE

                'Verificar em caso de mudar de turma
                Dim obs = ""

                For Each matricula In lMatriculas
                    ' Each enrolment costs a lookup of its enrolment line for this subject and
                    ' option group, plus a parameter query.
                    Dim idLMEF = (New EnsinoBasico.MatriculaService).DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(matricula.idMatricula, disciplina.idDisciplina, disciplina.idGrupoOpcaoDisciplinar)
                    Dim param = DataAcessFactorys.ParametroMegaFactory.GetListaParametros(AppItem.AUI_Academica, {idLMEF}.ToList()).FirstOrDefault(Function(x) x.IdLinhaMatricula = idLMEF)
                    If param IsNot Nothing AndAlso param.Parametro.Length >= 1 Then obs = " (" & param.Parametro & ")"
                Next

                If obs <> "" Then
                    nome += obs
                End If

            End If

            newRow.Add(nome)

            'Adicionar notas de cada ano letivo ao Registo biografico
            Dim contMatriculasSec = 0
            '------------------------------------------------------

            For Each matricula In lMatriculas

                ' Counts the slots filled so the padding loop below knows how many remain up to
                ' nAnos.
                contMatriculasSec += 1
                ' First four cells of the enrolment slot.
                newRow.Add(matricula.anoLetivo)
                newRow.Add(matricula.ano)
                newRow.Add(matricula.turma)
                newRow.Add(matricula.ordem)

                'Buscar notas
                '-----------------------------------------------------
                Dim notasFinal_1 As String = "--"
                ' The three final cells start as "--" and only take values larger than the current
                ' one. "--" is non-numeric, so the first positive grade replaces it.
                Dim notasFinal_2 As String = "--"
                Dim notasFinal_3 As String = "--"

                '[disponibilizar as notas não Avaliador]

                Dim FTotaisOK As Int32 = 0

                ' DaFaltasENotasAlunoRegistoBiograficoSec always returns exactly one row, so this
                ' body runs once per subject and enrolment and always adds three period cells.
                For Each rowDadosAluno As DataRow In DaFaltasENotasAlunoRegistoBiograficoSec(matricula.idMatricula,
                                                                                         matricula.idTurma,
                                                                                         matricula.anoLetivoInteiro,
                                                                                         disciplina.idDisciplina,
                                                                                         disciplina.idTipo).Rows

                    'adicionar as notas
                    FTotaisOK = DataRows.Try(rowDadosAluno, "FT", 0)

                    ' This shows "--" for the three period grades and skips the internal and
                    ' external exam grades and the situation codes for this enrolment. Exam rows
                    ' from dtDiscENE can still fill the final columns below.
                    If matricula.naoSujeitoAvaliacao Then
                        newRow.Add("--")
                        newRow.Add("--")
                        newRow.Add("--")
                        Continue For
                    End If

                    ' Blank period grades are shown as "--".
                    newRow.Add(If(DataRows.Try(rowDadosAluno, "Notas1P") = "", "--", DataRows.Try(rowDadosAluno, "Notas1P")))
                    newRow.Add(If(DataRows.Try(rowDadosAluno, "Notas2P") = "", "--", DataRows.Try(rowDadosAluno, "Notas2P")))
                    newRow.Add(If(DataRows.Try(rowDadosAluno, "Notas3P") = "", "--", DataRows.Try(rowDadosAluno, "Notas3P")))

                    ' Non-numeric grades such as letter codes go to the legend with their
                    ' description. A blank grade also passes this test; with a blank description
                    ' it yields " » ", which is removed after the main loop.
                    If IsNumeric(DataRows.Try(rowDadosAluno, "Notas1P")) = False AndAlso DataRows.Try(rowDadosAluno, "Notas1P") <> "--" Then legenda.Add(DataRows.Try(rowDadosAluno, "Notas1P") & " » " & DataRows.Try(rowDadosAluno, "Descricao1P"))
                    If IsNumeric(DataRows.Try(rowDadosAluno, "Notas2P")) = False AndAlso DataRows.Try(rowDadosAluno, "Notas2P") <> "--" Then legenda.Add(DataRows.Try(rowDadosAluno, "Notas2P") & " » " & DataRows.Try(rowDadosAluno, "Descricao2P"))
                    If IsNumeric(DataRows.Try(rowDadosAluno, "Notas3P")) = False AndAlso DataRows.Try(rowDadosAluno, "Notas3P") <> "--" Then legenda.Add(DataRows.Try(rowDadosAluno, "Notas3P") & " » " & DataRows.Try(rowDadosAluno, "Descricao3P"))

                    ' Both ids come back as literal 0 from the AdicaoCurriculoAluno branch of the
                    ' helper; a zero ID_LMN skips the internal exam lookup below.
                    Dim IDLMN = DataRows.Try(rowDadosAluno, "ID_LMN", 0)
                    Dim idPKLM = DataRows.Try(rowDadosAluno, DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, 0)
                    Dim li = New LinhaMatricula(idPKLM)

                    If IDLMN <> 0 Then
                        ' Secondary record of the grade row, found by its Fk_LinhaMatriculaNotas
                        ' column. Its internal exam grades, external exam grades and final subject
                        ' grade feed the three final columns.
                        Dim lmd = New LinhaMatriculaNota(IDLMN)
                        Dim lmdsec = New LinhaMatriculaNotasSecundario(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, lmd.Pk_LinhaMatriculaNota)

                        Dim c1_1 = lmdsec.Nota_Ce_1_1
                        Dim c2 = lmdsec.Nota_Ce_2
                        Dim CFD = lmdsec.Nota_Cfd

                        ' Each column keeps the highest value seen: a numeric value is replaced
                        ' only by a larger one, and "--" only by a positive one. Example: internal
                        ' phase 1 is 12 and external phase 1 is 15, so the first column ends at
                        ' 15.
                        If IsNumeric(notasFinal_1) AndAlso CInt(notasFinal_1) < c1_1 Then
                            notasFinal_1 = c1_1.ToString
                        ElseIf Not IsNumeric(notasFinal_1) And c1_1 > 0 Then
                            notasFinal_1 = c1_1.ToString

                        End If

                        If IsNumeric(notasFinal_2) AndAlso CInt(notasFinal_2) < c2 Then
                            notasFinal_2 = c2.ToString
                        ElseIf Not IsNumeric(notasFinal_2) And c2 > 0 Then
                            notasFinal_2 = c2.ToString
                        End If

                        If IsNumeric(notasFinal_1) AndAlso CInt(notasFinal_1) < lmdsec.Nota_CE1_Externo Then
                            notasFinal_1 = lmdsec.Nota_CE1_Externo.ToString
                        ElseIf Not IsNumeric(notasFinal_1) And lmdsec.Nota_CE1_Externo > 0 Then
                            notasFinal_1 = lmdsec.Nota_CE1_Externo.ToString
                        End If

                        If IsNumeric(notasFinal_2) AndAlso CInt(notasFinal_2) < lmdsec.Nota_CE2_Externo Then
                            notasFinal_2 = lmdsec.Nota_CE2_Externo.ToString
                        ElseIf Not IsNumeric(notasFinal_2) And lmdsec.Nota_CE2_Externo > 0 Then
                            notasFinal_2 = lmdsec.Nota_CE2_Externo.ToString
                        End If

                        ' Final subject grade: a non-empty value replaces "--", and a numeric
                        ' current value is replaced when the comparison finds CFD larger.
                        If IsNumeric(notasFinal_3) AndAlso CInt(notasFinal_3) < CFD Then
                            notasFinal_3 = CFD
                        ElseIf Not IsNumeric(notasFinal_3) And CFD <> "" Then
                            notasFinal_3 = CFD

                        End If

                    End If
                    ' Enrolment-line situations replace the final grade with a code: 2 AM, 3 TR, 4
                    ' EF, 5 NF, 9 AS. Any other situation leaves the grade as it is.
                    If li.Fk_SituacaoMatricula = 2 Then
                        notasFinal_3 = "AM"
                    ElseIf li.Fk_SituacaoMatricula = 3 Then
                        notasFinal_3 = "TR"
                    ElseIf li.Fk_SituacaoMatricula = 4 Then
                        notasFinal_3 = "EF"
                    ElseIf li.Fk_SituacaoMatricula = 5 Then
                        notasFinal_3 = "NF"
                    ElseIf li.Fk_SituacaoMatricula = 9 Then
                        notasFinal_3 = "AS"
                    End If

                Next

                'Buscar dados dos EXAMES
                Dim inserirExames1 As Boolean = disciplina.idTipo.IsIn({2, 9, 4})
                ' Exam rows are applied for types 2, 9 and 4, for types 3, 5 and 6, or for
                ' subjects 168 and 20. The two flags are only combined with OrElse, so together
                ' they act as a single list.
                Dim inserirExames2 As Boolean = disciplina.idTipo.IsIn({2, 9, 3, 5, 6}) OrElse disciplina.idDisciplina.IsIn({168, 20})

                If inserirExames1 OrElse inserirExames2 Then
                    ' Exams of this subject in this enrolment's school year, matched by subject id
                    ' only, whatever their option group or type.
                    Dim rowsEx = dtDiscENE.Select(DALENSINOBASICO.ExameSecundario.Columns.AnoLectivo & " = " & matricula.anoLetivoInteiro & " AND " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " = " & disciplina.idDisciplina)

                    For Each rowFase In rowsEx

                        Dim fase = DataRows.Try(rowFase, DALENSINOBASICO.ExameSecundario.Columns.Fase, 0)

                        Dim notaFinal1 As Int32 = 0
                        Dim notaFinal2 As Int32 = 0

                        ' Phase 1 feeds the first column and any other phase the second. Grades
                        ' are rounded half away from zero, so 13.5 becomes 14 and 9.4 becomes 9; a
                        ' non-numeric grade counts as 0.
                        If fase = 1 Then
                            Dim nota = DataRows.Try(Of String)(rowFase, DALENSINOBASICO.ExameSecundario.Columns.ExameValores, "")

                            If IsNumeric(nota) Then notaFinal1 = Convert.ToInt32(Math.Round(CDec(nota), 0, MidpointRounding.AwayFromZero))
                        Else
                            Dim nota = DataRows.Try(Of String)(rowFase, DALENSINOBASICO.ExameSecundario.Columns.ExameValores, "")

                            If IsNumeric(nota) Then notaFinal2 = Convert.ToInt32(Math.Round(CDec(nota), 0, MidpointRounding.AwayFromZero))
                        End If

                        ' NOTAS 1P
                        If utilService.CDouble(notasFinal_1) < notaFinal1 Then notasFinal_1 = notaFinal1.ToString

                        ' NOTAS 2P
                        If utilService.CDouble(notasFinal_2) < notaFinal2 Then notasFinal_2 = notaFinal2.ToString

                        ' NOTA FINAL
                        Dim notaEXameFinalForcada = If(notaFinal1 > notaFinal2, notaFinal1, notaFinal2)

                        ' The final column takes the higher of this row's two phase grades when it
                        ' exceeds the current value, so exams can raise the final grade but never
                        ' lower it.
                        If notaEXameFinalForcada > utilService.CDouble(notasFinal_3) Then notasFinal_3 = notaEXameFinalForcada.ToString
                    Next

                End If

                ' Final three cells: first exam column, second exam column, final grade.
                newRow.Add(notasFinal_1)
                newRow.Add(notasFinal_2)
                newRow.Add(notasFinal_3)

                ' FT is the sum of both absence types; a zero total is shown as "--".
                newRow.Add(If(FTotaisOK = 0, "--", FTotaisOK.ToString))

                Dim obsAdicao As String = ""
                ' Observation text from the evaluation linked to this enrolment and turma, if one
                ' exists.
                Dim adicao = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema). _
                    Where(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(matricula.idMatricula). _
                    And(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(matricula.idTurma). _
                    ExecuteSingle(Of DALENSINOBASICO.AvaliacaoMatriculaTurma)()

                If adicao IsNot Nothing Then
                    Dim autoavaliacaoAdic = New AvaliacaoMatricula(adicao.Fk_AvaliacaoMatricula)
                    If autoavaliacaoAdic IsNot Nothing Then obsAdicao = autoavaliacaoAdic.Avaliacao
                End If

                If obsAdicao = "" Then obsAdicao = "--"

                ' Situation codes take precedence over the evaluation text: 7 gives "Mudou de
                ' Turma" and 3 gives "Transferido".
                If matricula.idSituacao = 7 Then obsAdicao = "Mudou de Turma"
                If matricula.idSituacao = 3 Then obsAdicao = "Transferido"

                newRow.Add(obsAdicao)
                ' Last cell of the slot is the enrolment id.
                newRow.Add(matricula.idMatricula.ToString)
            Next

            ' Pads each missing slot up to nAnos with 12 "--" cells and "0" in the enrolment-id
            ' position, so the slot stays 13 cells wide. Example: nAnos 3 with two enrolments adds
            ' one padded slot; with more enrolments than nAnos no padding is added.
            For i As Int32 = contMatriculasSec + 1 To nAnos
                For j As Int32 = 1 To 7 + 2

                    newRow.Add("--")
                Next

                newRow.Add("--")
                newRow.Add("--")
                newRow.Add("--")
                newRow.Add("0")
            Next

            ' Values are placed by position, so dt's columns must follow the layout described on
            ' this method.
            dt.Rows.Add(newRow.ToArray)
            Dim row = dt.Rows(dt.Rows.Count - 1)

            Dim lDisciplinas = New List(Of String)

            For k As Int32 = 1 To 7
                lDisciplinas.Add(DataRows.Try(row, "PrimeiroPeriodo" & k))
                lDisciplinas.Add(DataRows.Try(row, "SegundoPeriodo" & k))
                lDisciplinas.Add(DataRows.Try(row, "TerceiroPeriodo" & k))
            Next

        Next

        ' Marks every appended row as unchanged.
        dt.AcceptChanges()

        ' Duplicates arise when the same code appears in several periods or enrolments. After
        ' Distinct there is at most one bare " » ", left by a blank grade with a blank
        ' description, and Remove drops it.
        legenda = legenda.Distinct.ToList
        legenda.Remove(" » ")
        Return dt

    End Function


    ''' <summary>
    ''' Returns a one-row table for one enrolment, turma, school year, subject and type. The row
    ''' holds the total absences, type 1 and type 4 absences, then the alínea id, grade and
    ''' description for each of the three periods, then the grade row id and the enrolment line id.
    ''' Grades come from the enrolment lines, or from AdicaoCurriculoAluno for the enrolment and
    ''' subject when no line matches.
    ''' </summary>
    Private Function DaFaltasENotasAlunoRegistoBiograficoSec(pkMatricula As Int32,
                                                             pkTurma As Int32,
                                                             anoLectivo As Int32,
                                                             idDisciplina As Int32,
                                                             idTipo As Int32) As DataTable

        Dim utilService = New UtilService()
        Dim dt As New DataTable

        'Montar grelha
        dt.Columns.Add("FT", GetType(Int32))
        dt.Columns.Add("FI", GetType(Int32))
        dt.Columns.Add("FJ", GetType(Int32))

        ' Column order here matches the order in which values are added to newRow at the end.
        For i = 1 To 3
            dt.Columns.Add("PK_Alinea" & i & "P", GetType(Int32))
            dt.Columns.Add("Notas" & i & "P", GetType(String))
            dt.Columns.Add("Descricao" & i & "P", GetType(String))
        Next
        dt.Columns.Add("ID_LMN", GetType(Int32))
        dt.Columns.Add(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, GetType(Int32))
        dt.AcceptChanges()

        'Obter as notas do utilizador nos vários períodos
        'Se for transfinferido buscar notas e faltas na tabela Adicao
        Dim oDTNOTAS As String = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula,
                                                         DALENSINOBASICO.LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota,
                                                         DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P & " Avaliacao1Periodo",
                                                         DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PDescricao & " Avaliacao1PeriodoDescricao",
                                                         DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea1Periodo & " FK_Alinea1Periodo",
                                                         DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P & " Avaliacao2Periodo",
                                                         DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PDescricao & " Avaliacao2PeriodoDescricao",
                                                         DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea2Periodo & " FK_Alinea2Periodo",
                                                         DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P & " Avaliacao3Periodo",
                                                         DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PDescricao & " Avaliacao3PeriodoDescricao",
                                                         DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea3Periodo & " FK_Alinea3Periodo",
                                                         DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina,
                                                         DALENSINOBASICO.Matricula.Columns.Pk_Matricula,
                                                         DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName,
                                                         DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno & " TransitaAno",
                                                         DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                                                         DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).
                    From(DALENSINOBASICO.Matricula.Schema).
                    InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                    LeftOuterJoin(DALENSINOBASICO.LinhaMatriculaNota.Fk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn).
                    InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                    InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
                    InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                    InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).
                    LeftOuterJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                    BuildSqlStatement()

        ' The type filter accepts the requested type, or lines with no type correspondence at all.
        oDTNOTAS += " WHERE " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " = @pkMatricula AND " &
                            DALENSINOBASICO.Tables.OfertaCurricular & "." & DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma & " = @pkTurma AND " &
                            DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @idDisciplina AND " &
                            DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @anoLectivo AND (" &
                            DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = @idTipo OR " &
                            DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " IS NULL)"


        Dim oDTNotasD As DataTable = SQL.Q(BdItem.AUI_Identidades, oDTNOTAS, SQL.Parameter(Of Int32)("pkMatricula", pkMatricula),
                                       SQL.Parameter(Of Int32)("pkTurma", pkTurma),
                                       SQL.Parameter(Of Int32)("idDisciplina", idDisciplina),
                                       SQL.Parameter(Of Int32)("anoLectivo", anoLectivo),
                                       SQL.Parameter(Of Int32)("idTipo", idTipo)
                                      )

        ' Absence window is the school year; for example, anoLectivo 2020 covers 1 Sep 2020 to 31
        ' Aug 2021.
        Dim dtInicio1P As New DateTime(anoLectivo, 9, 1)
        Dim dtFim3P As New DateTime(anoLectivo + 1, 8, 31)

        Dim ofaltas As New DataTable

        ' Fallback when no enrolment line matches: added-curriculum rows for the subject and
        ' enrolment, with no turma or year filter. Both id columns are selected as literal 0.
        If oDTNotasD.Rows.Count = 0 Then

            oDTNotasD = DALENSINOBASICO.DB.Select(
                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo & " AS FI1P",
                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo & " AS FI2P",
                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo & " AS FI3P",
                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo & " AS FJ1P",
                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo & " AS FJ2P",
                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo & " AS FJ3P",
                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea1Periodo & " AS FK_Alinea1Periodo",
                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea2Periodo & " AS FK_Alinea2Periodo",
                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea3Periodo & " AS FK_Alinea3Periodo",
                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1P & " AS Avaliacao1Periodo",
                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2P & " AS Avaliacao2Periodo",
                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3P & " AS Avaliacao3Periodo",
                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1PDescricao & " AS Avaliacao1PeriodoDescricao",
                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2PDescricao & " AS Avaliacao2PeriodoDescricao",
                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3PDescricao & " AS Avaliacao3PeriodoDescricao",
                                                      DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno",
                                                      "0 " & DALENSINOBASICO.LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota,
                                                      "0 " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula
                                                  ). _
                From(DALENSINOBASICO.AdicaoCurriculoAluno.Schema). _
                InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.AdicaoCurriculoAluno.Fk_MatriculaColumn). _
                Where(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Disciplina).IsEqualTo(idDisciplina). _
                And(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula). _
                ExecuteDataSet().Tables(0)

            ' Gives the fallback rows the same TransitaAno column as the main query; it is filled
            ' from the enrolment-level check below.
            oDTNotasD.Columns.Add(DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno, GetType(Boolean))

            ofaltas.Columns.Add("Faltas", GetType(Int32))
            ofaltas.Columns.Add("Fk_TipoFalta", GetType(Int32))

            Dim oMatricula As New EnsinoBasico.MatriculaService
            Dim TransitouAno = oMatricula.VerificaAlunoTransitouPelaMatricula(pkMatricula)

            For Each rowAdic As DataRow In oDTNotasD.Rows

                Dim contFI As Int32 = 0
                Dim contFJ As Int32 = 0

                ' Per-period absences are summed for each row. Each row adds one type 1 and one
                ' type 4 entry to ofaltas, so several added rows add up in the sums below.
                For cont As Int32 = 1 To 3
                    contFI += utilService.TryGetValue(Of Int32)(rowAdic("FI" & cont & "P"), 0)
                    contFJ += utilService.TryGetValue(Of Int32)(rowAdic("FJ" & cont & "P"), 0)
                Next

                ofaltas.Rows.Add(contFI, 1)
                ofaltas.Rows.Add(contFJ, 4)

                rowAdic("TransitaAno") = TransitouAno
                rowAdic.AcceptChanges()

            Next

        Else
            ' Counts absence records of types 1 and 4 for this enrolment's lines of the subject
            ' within the school-year window, one row per type. A type with no records has no row
            ' and sums to 0 below.
            Dim sqlFaltas = "SELECT COUNT(" & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & ") AS Faltas, " & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " AS Fk_TipoFalta " & _
                            "FROM " & DALENSINOBASICO.Tables.MatriculaFaltum & " " & _
                            "JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " " & _
                            "JOIN " & DALENSINOBASICO.Tables.OfertaTurno & " ON " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " = " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " " &
                            "JOIN " & DALENSINOBASICO.Tables.OfertaCurricular & " ON " & DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular & " = " & DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " " & _
                            "JOIN " & DALENSINOBASICO.Tables.MatrizCurricular & " ON " & DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " " & _
                            "WHERE " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = " & CStr(pkMatricula) & " AND " & _
                            DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = " & idDisciplina & " AND " & utilService.SQLIsBetweenParam(DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta, "inicio1P", "fim3P") & " AND " & _
                            DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " IN (1, 4) " & _
                            "GROUP BY " & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta

            ofaltas = SQL.Q(BdItem.AUI_Identidades, sqlFaltas, SQL.Parameter(Of Int32)("pkMatricula", pkMatricula),
                        SQL.Parameter(Of Int32)("idDisciplina", idDisciplina),
                        SQL.Parameter(Of DateTime)("inicio1P", dtInicio1P.Date),
                        SQL.Parameter(Of DateTime)("fim3P", dtFim3P.Date)
                       )
        End If

        ofaltas.AcceptChanges()

        oDTNotasD.AcceptChanges()

        'Ver se alguma alínea existe presente na avaliação
        Dim lAlineas As New List(Of Int32)

        For cont = 1 To 3
            ' Collects the alínea ids of all three periods from every row, so one call builds the
            ' lookup used when a period grade is blank.
            lAlineas.AddRange(oDTNotasD.Distinct("FK_Alinea" & cont & "Periodo"))
        Next

        Dim hashAlineas = EnsinoBasico.UtilService.HashAvaliacaoAlineas(lAlineas)

        Dim newRow As New List(Of String)
        ' FI1 sums type 1 and FI2 type 4; their total fills the FT column.
        Dim filtroRows = ofaltas.Select("Fk_TipoFalta = 1")
        Dim FI1 = filtroRows.Sum(Function(x) DataRows.Try(x, "Faltas", 0))
        Dim filtroRows2 = ofaltas.Select("Fk_TipoFalta = 4")
        Dim FI2 = filtroRows2.Sum(Function(x) DataRows.Try(x, "Faltas", 0))
        newRow.Add((FI2 + FI1).ToString)
        newRow.Add(FI1.ToString)
        newRow.Add(FI2.ToString)


        ' With no grade rows, each period gets alínea 0 and "--", and the two id columns are left
        ' at their defaults.
        If oDTNotasD.Rows.Count = 0 Then

            newRow.Add(0)
            newRow.Add("--")
            newRow.Add("--")

            newRow.Add(0)
            newRow.Add("--")
            newRow.Add("--")

            newRow.Add(0)
            newRow.Add("--")
            newRow.Add("--")

        Else

            ' Only the first row is used when the query returns several lines.
            Dim rowNotaD = oDTNotasD.Rows(0)
            For cont As Int32 = 1 To 3
                Dim notaF = DataRows.Try(rowNotaD, "Avaliacao" & cont & "Periodo")
                Dim notaFDescricao = DataRows.Try(rowNotaD, "Avaliacao" & cont & "PeriodoDescricao")
                Dim idAlinea As Int32 = DataRows.Try(rowNotaD, "FK_Alinea" & cont & "Periodo", 0)

                ' A blank grade that has an alínea takes the alínea's value and description,
                ' tagged with its year; for example, AnoLectivoAlinea 2020 gives "(2020/21)".
                If notaF.Trim = "" Then
                    If idAlinea > 0 Then
                        Dim oAlinea = hashAlineas(idAlinea)
                        notaF = oAlinea.Valor
                        notaFDescricao = oAlinea.Descricao & "({0}/{1})".FormatWith(oAlinea.AnoLectivoAlinea, Mid((oAlinea.AnoLectivoAlinea + 1).ToString, 3, 2))
                    End If
                End If

                newRow.Add(idAlinea)
                newRow.Add(notaF)
                newRow.Add(notaFDescricao)

            Next

            newRow.Add(DataRows.Try(rowNotaD, DALENSINOBASICO.LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, 0))
            newRow.Add(DataRows.Try(rowNotaD, DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, 0))

        End If

        ' Exactly one row is added, which RegistoBioNew relies on for its fixed cell count.
        dt.Rows.Add(newRow.ToArray)
        dt.AcceptChanges()

        Return dt

    End Function


End Class
