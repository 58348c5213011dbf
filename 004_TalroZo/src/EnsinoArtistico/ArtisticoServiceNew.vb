' Serves artistic-education courses, restricted to the internal course codes returned by
' CursoArtisticoHelper. It reads students, enrollments, teachers, disciplines and grade levels,
' writes enrollments and teacher assignments, and decides year transition. Enrollments (Matricula)
' reach the course and school year through LinhaMatricula → OfertaTurno → OfertaCurricular →
' MatrizCurricular/Turma, and nearly every query walks that chain. Explicit teacher–student
' assignments are one AlunosDisciplinaProfessor record per professor, discipline and school year,
' whose Alunos column holds a JSON list of student ids. The add/remove, lookup and "global or
' individual" methods all read and write that list. Year ids 9 to 16 map to grade levels 1 to 8
' through GetGrauPeloIdAno.
Imports InovarDal
Imports InovarDal.AlunosOrmModel
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.EnsinoArtistico.DTO
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports ServiceStack.Text
Imports Curso = InovarDal.DALENSINOBASICO.Curso

Namespace EnsinoArtistico
''' <summary>
''' Every member is Shared and the class keeps no fields, so all state lives in the database and
''' each call runs its own queries.
''' </summary>
Public Class ArtisticoServiceNew
#Region "AULAS"

    ''' <summary>
    ''' Every query below that filters on Codigo_Interno starts from this list. Several callers add
    ''' extra codes to the returned list with Add or AddRange before building their IN clause, so
    ''' they work on the list object this call hands back.
    ''' </summary>
    Private Shared Function GetCodigosCursosArtisticos() As List(Of Integer)
        Return CursoArtisticoHelper.GetCodigosInternos()
    End Function


    ''' <summary>
    ''' Alunos inscritos à data nas disciplinas de Formação Musica e Formação Creativa e que não obtiveram aprovação em nenhuma das disciplinas, 
    ''' nomeadamente nas épocas normais e extraordinárias do ano letivo  anterior
    ''' </summary>
    Public Shared Function GetAlunosParaRecuperacao(prova As EpocaRecupProvaArtistico, anoLetivo As Integer) As List(Of EpocaRecupInscricaoArtistico)
        ' Works in two phases. First it gathers candidate students from two enrollment queries and
        ' merges them with the inscriptions already stored for the exam. Then it removes every
        ' student who already has both a grade and an exam grade for that discipline and grade
        ' level in the table for the matching cycle.
        Dim lCodsCursos As List(Of Integer) = GetCodigosCursosArtisticos()


        ' Values are interpolated straight into the SQL text, with no parameters. The first
        ' candidate group is students whose class year is IdGrau+1 and whose line grade satisfies
        ' Grau+8 = IdGrau, with FK_Nivel equal to FK_Ano. For IdGrau 10 this means class year 11
        ' and line Grau 2. A null Grau counts as 0, so it only matches IdGrau 8.
        Dim dt = SQL.Q(
            BdItem.Secundario, $"
            SELECT DISTINCT FK_Aluno IDAluno  FROM [dbo].[M_Matricula] 
            INNER JOIN [dbo].[M_LinhaMatricula] ON [dbo].[M_Matricula].[PK_Matricula] = [dbo].[M_LinhaMatricula].[FK_Matricula] 
            INNER JOIN [dbo].[M_OfertaTurno] ON [dbo].[M_LinhaMatricula].[FK_OfertaTurno] = [dbo].[M_OfertaTurno].[PK_OfertaTurno]
            INNER JOIN [dbo].[M_OfertaCurricular] ON [dbo].[M_OfertaTurno].[FK_OfertaCurricular] = [dbo].[M_OfertaCurricular].[PK_OfertaCurricular] 
            INNER JOIN [dbo].[C_MatrizCurricular] ON [dbo].[M_OfertaCurricular].[FK_MatrizCurricular] = [dbo].[C_MatrizCurricular].[PK_MatrizCurricular] 
            INNER JOIN [dbo].[C_Curso] ON [dbo].[C_MatrizCurricular].[FK_Curso] = [dbo].[C_Curso].[PK_Curso] 
            INNER JOIN [dbo].[M_Turma] ON [dbo].[M_OfertaCurricular].[FK_Turma] = [dbo].[M_Turma].[PK_Turma] 
            WHERE AnoLectivo = {anoLetivo} 
            AND Codigo_Interno IN ({String.Join(", ", lCodsCursos)}) 
            AND FK_Ano = {prova.IdGrau + 1} 
            AND (Isnull(Grau, 0) + 8) = {prova.IdGrau} 
            AND FK_Disciplina = {prova.IdDisciplina} 
            AND FK_Nivel = FK_Ano", SQL.EmptyParam)

        ' The second candidate group is students whose FK_Nivel is IdGrau+1 but differs from the
        ' class year, for the same discipline and courses. FK_Aluno is not aliased here, so its
        ' ids are read below with the parameterless Distinct.
        Dim dt2 = SQL.Q(
            BdItem.Secundario, $"select distinct FK_Aluno from m_matricula join M_LinhaMatricula on PK_Matricula = FK_Matricula join M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno join M_OfertaCurricular oc on FK_OfertaCurricular = PK_OfertaCurricular join C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular join C_Curso on FK_Curso = PK_Curso join M_Turma on oc.FK_Turma = PK_Turma where AnoLectivo = {anoLetivo} and fk_nivel <> fk_ano and fk_disciplina = {prova.IdDisciplina} and fk_nivel = {prova.IdGrau + 1} and Codigo_Interno in ({String.Join(", ", lCodsCursos)})", SQL.EmptyParam)

        ' Each query yields a distinct list of student ids. lIdsAlunos is extended further down
        ' and reused as the input of the grade check.
        Dim lIdsAlunos = dt.Distinct("IDAluno")
        Dim lIdsAlunos2 = dt2.Distinct()


        ' With no candidates at all the method returns before loading inscriptions. This also
        ' keeps the later "fk_aluno in (...)" from being built with an empty list.
        If Not lIdsAlunos.Any AndAlso Not lIdsAlunos2.Any Then Return New List(Of EpocaRecupInscricaoArtistico)
        Dim lInscricoes As List(Of EpocaRecupInscricaoArtistico)
        ' Inscriptions already saved for this exam are the starting list. A candidate is appended
        ' only when no inscription has its IdAluno, so stored records are kept as they are and a
        ' student never appears twice. New entries carry only the student id and the exam id.
        lInscricoes = DataAcessFactorys.EpocaRecupArtisticoFactory.GetInscricoes(prova.Id)
        For Each id In lIdsAlunos
            If lInscricoes.Any(Function(x) x.IdAluno = id) Then
            Else
                lInscricoes.Add(New EpocaRecupInscricaoArtistico() With {.IdAluno = id, .IdEpocaRecupProvaArtistico = prova.Id})
            End If
        Next
        ' The second group gets the same duplicate check, so a student found by both queries, or
        ' already inscribed, is added once.
        For Each id In lIdsAlunos2
            If lInscricoes.Any(Function(x) x.IdAluno = id) Then
            Else
                Dim x As New EpocaRecupInscricaoArtistico() With {.IdAluno = id, .IdEpocaRecupProvaArtistico = prova.Id}
                lInscricoes.Add(x)
            End If
        Next

        ' Both groups go into one list, and the ids are deduplicated when turned into CSV inside
        ' the next query text.
        lIdsAlunos.AddRange(lIdsAlunos2)

        ' The doubled braces in this interpolated string leave literal {0}, {1} and {2}
        ' placeholders. FormatWith fills them below with the cycle table, its key, and the
        ' matching foreign-key column in d_habilitacoesartistico. Student ids are embedded as
        ' text, while grau and discipline go in as parameters. A student matches only when both
        ' nota and notaexame are non-empty.
        Dim queryDisciplineSit As String = $"select distinct fk_aluno  from {{0}} 
                                    join d_habilitacoesartistico on {{1}} = {{2}} 
                                    where fk_aluno in ({lIdsAlunos.Distinct.ToCsv}) 
                                    and grau = @grau 
                                    and fk_disciplina = @IdDisciplina 
                                    and isnull(nota, '') <> '' 
                                    and isnull(notaexame, '') <> '';"
        ' IdGrau picks the grades table: 9–10 use the 2nd-cycle table, 11–13 the 3rd-cycle table
        ' and 14–16 the secondary table. All three branches then remove the matching students from
        ' the whole inscription list, including inscriptions that were already stored.
        If prova.IdGrau.IsIn(9, 10) Then
            ' The grau parameter comes from the exam object's own GetGrauPeloIdAno, not from this
            ' class's mapping.
            Dim dt4 = SQL.Q(BdItem.Basico, queryDisciplineSit.FormatWith("d_habilitacoes2ciclo", "pk_habilitacoes2ciclo", "Fk_Habilitacoes_Basico"), SQL.Parameter("grau", prova.GetGrauPeloIdAno), SQL.Parameter("IdDisciplina", prova.IdDisciplina))
            Dim lAlunosComNota As List(Of Integer) = dt4.Distinct("fk_aluno")
            lInscricoes.RemoveAll(Function(x) lAlunosComNota.Contains(x.IdAluno))
            Return lInscricoes

        ElseIf prova.IdGrau.IsIn(11, 12, 13) Then
            Dim dt4 = SQL.Q(BdItem.Basico, queryDisciplineSit.FormatWith("d_habilitacoes3ciclo", "pk_habilitacoes3ciclo", "Fk_Habilitacoes_Basico"), SQL.Parameter("grau", prova.GetGrauPeloIdAno), SQL.Parameter("IdDisciplina", prova.IdDisciplina))
            Dim lAlunosComNota As List(Of Integer) = dt4.Distinct("fk_aluno")
            lInscricoes.RemoveAll(Function(x) lAlunosComNota.Contains(x.IdAluno))
            Return lInscricoes

        ElseIf prova.IdGrau.IsIn(14, 15, 16) Then
            Dim dt4 = SQL.Q(BdItem.Basico, queryDisciplineSit.FormatWith("d_habilitacoessecundario", "pk_habilitacoessecundario", "FK_Habilitacoes_Secundario"), SQL.Parameter("grau", prova.GetGrauPeloIdAno), SQL.Parameter("IdDisciplina", prova.IdDisciplina))
            Dim lAlunosComNota As List(Of Integer) = dt4.Distinct("fk_aluno")
            lInscricoes.RemoveAll(Function(x) lAlunosComNota.Contains(x.IdAluno))
            Return lInscricoes
        End If

        ' For an IdGrau outside 9–16 none of the branches run, so every gathered inscription is
        ' dropped and an empty list is returned.
        Return New List(Of EpocaRecupInscricaoArtistico)
    End Function

    ''' <summary>
    ''' Lists every enrollment in an artistic course for the school year, one entry per
    ''' PK_Matricula. Identity data comes from a per-student lookup and the situation abbreviation
    ''' from a per-situation lookup.
    ''' </summary>
    Public Shared Function GetAlunosAnoLetivo(anoLetivo As Integer) As List(Of AlunoMatricula)
        Dim lCodsCursos As List(Of Integer) = GetCodigosCursosArtisticos()

        Dim lIds As New List(Of AlunoMatricula)
        ' Rows come ordered by LinhaMatricula.Grau descending. Because the loop keeps only the
        ' first row per enrollment, the entry shows the enrollment's highest line grade. For
        ' example, an enrollment with lines of grau 3 and 5 is reported with Grau "5".
        Dim dt = DB.Select(
            "DISTINCT " & Turma.Columns.Pk_Turma & " PK_Turma",
            Matricula.Columns.Pk_Matricula & " PK_Matricula",
            Matricula.Columns.Fk_EncarregadoEducacao & " Fk_EncarregadoEducacao",
            Matricula.Columns.Fk_Aluno & " IDAluno",
            Matricula.Columns.NumeroOrdemTurma & " NumeroOrdem",
            Matricula.Columns.Fk_SituacaoDaMatricula & " IDSituacao",
            Matricula.Columns.DataSituacaoDaMatricula & " DataSituacao",
            OfertaCurricular.Fk_TurmaColumn.QualifiedName,
            LinhaMatricula.Columns.Grau,
            Curso.Columns.Pk_Curso,
            Curso.Columns.Nome & " NomeCurso",
            Matricula.Columns.Fk_TipoEnsino) _
        .From(Matricula.Schema) _
        .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
        .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
        .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
        .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
        .And(Curso.Columns.Codigo_Interno).In(lCodsCursos) _
        .OrderDesc(LinhaMatricula.Columns.Grau) _
        .ExecuteDataSet().Tables(0)
        ' Both lookups are built once from the distinct ids in the result, so the loop does no
        ' per-row queries.
        Dim HashAluno = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct("IDAluno"))
        Dim HashSituacao = EnsinoBasico.UtilService.HashSituacao(dt.Distinct("IDSituacao"))
        Dim lMatsJaAdicionadas As New List(Of Integer)
        ' lMatsJaAdicionadas stops one enrollment that has several lines (one per discipline) from
        ' producing several entries.
        For Each dr As DataRow In dt.Rows
            Dim PK_Matricula As Integer = dr.Try("PK_Matricula", 0)
            Dim IDAluno As Integer = dr.Try("IDAluno", 0)
            Dim PK_Turma As Integer = dr.Try("PK_Turma", 0)
            'Tentativa de contornar o facto que existe mais que uma matrícula... Tem de ser so uma para a mesma turma
            If lMatsJaAdicionadas.Contains(PK_Matricula) Then
            Else
                lMatsJaAdicionadas.Add(PK_Matricula)
                Dim fkSituacaoMatricula As Integer = dr.Try("IDSituacao", 0)
                Dim IDEE As Integer = dr.Try("Fk_EncarregadoEducacao", 0)
                ' A missing date becomes a sentinel in year 1900, and that sentinel is rendered as
                ' an empty DataSituacao below.
                Dim dataInicioMatricula As DateTime = dr.Try("DataSituacao", New DateTime(1900, 1, 1))
                ' For situation id 1 a real date is discarded and replaced by the sentinel, so
                ' those enrollments always show an empty date.
                If dataInicioMatricula.Year > 1900 AndAlso fkSituacaoMatricula = 1 Then
                    dataInicioMatricula = New DateTime(1900, 1, 1)
                End If

                Dim A As DALIDENT.IdentAluno = HashAluno(IDAluno)
                Dim AlunoMat As New AlunoMatricula
                AlunoMat.Grau = dr.Try("Grau", "")
                AlunoMat.IdAluno = IDAluno
                AlunoMat.IdEE = IDEE
                AlunoMat.IdMatricula = PK_Matricula
                AlunoMat.Nome = A.Nome
                AlunoMat.Processo = A.NumeroProcesso
                AlunoMat.DataSituacao = If(dataInicioMatricula.Year = 1900, "", dataInicioMatricula.To_ddmmyyyy_ZeroPadded)
                ' An unknown situation id falls back to a fresh SituacaoMatricula, so Situacao
                ' takes whatever Abreviatura a new instance has instead of failing.
                AlunoMat.Situacao = (HashSituacao.Try(fkSituacaoMatricula, New DALMISI.SituacaoMatricula)).Abreviatura
                Dim tipoEnsino As Integer = dr.Try("Fk_TipoEnsino", 0)
                AlunoMat.Regime = ""
                ' Fk_TipoEnsino 1, 2 and 3 become "A", "S" and "L". Any other value, including a
                ' missing one read as 0, leaves Regime empty.
                If tipoEnsino = 1 Then
                    AlunoMat.Regime = "A"
                ElseIf tipoEnsino = 2 Then
                    AlunoMat.Regime = "S"
                ElseIf tipoEnsino = 3 Then
                    AlunoMat.Regime = "L"
                End If
                AlunoMat.Curso = dr.Try("NomeCurso", "")
                lIds.Add(AlunoMat)
            End If
        Next
        Return lIds
    End Function

    ''' <summary>
    ''' Lista os ids dos alunos que um professor lecciona numa disciplina que foram anteriormente associados explicitamente ao docente. Esta é a lista usada na pauta por exemplo
    ''' </summary>
    Public Shared Function GetAlunosDisciplinaProfessor(anoLetivo As Integer, idDisciplina As Integer, idProfessor As Integer) As List(Of AlunoMatriculaDisciplina)
        Dim lCodsCursos As List(Of Integer) = GetCodigosCursosArtisticos()
        ' Code 710 is added to the artistic codes for this query only; the other methods do not
        ' add it.
        lCodsCursos.Add(710)
        Dim lResult As New List(Of AlunoMatriculaDisciplina)
        ' The join through OfertaProfessor on the student's turno offering keeps only the
        ' offerings this professor teaches. Filtering on MatrizCurricular.Fk_Disciplina narrows it
        ' to the requested discipline.
        Dim dt = DB.Select(
            "DISTINCT " & Matricula.Columns.Pk_Matricula,
            Matricula.Columns.Fk_EncarregadoEducacao,
            Matricula.Columns.Fk_Aluno,
            Matricula.Columns.NumeroOrdemTurma,
            Matricula.Columns.Fk_SituacaoDaMatricula,
            Matricula.Columns.DataSituacaoDaMatricula,
            LinhaMatricula.Columns.Grau,
            LinhaMatricula.Columns.Pk_LinhaMatricula,
            LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName,
            LinhaMatricula.Columns.Fk_SituacaoMatricula,
            LinhaMatricula.Columns.DataSituacao,
            OfertaTurno.Columns.Fk_OfertaCurricular,
            Curso.Columns.Pk_Curso,
            Curso.Columns.Nome & " NomeCurso"
         ).From(Matricula.Schema) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
            .And(Curso.Columns.Codigo_Interno).In(lCodsCursos) _
            .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
            .And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor) _
            .ExecuteDataSet().Tables(0)
        ''Só isto não basta... Pois pode haver várias matrículas na turma
        ''Numa versão anterior tentei resolver com só 1 matrícula por turma. Agora dei greve a isso. Tem de ser com uma matrícula para cada turma.
        ''Possibilidade de vários grupos com várias disciplinas pode originar isto. SO descobri em 2013, porque neste ano começou-se a usar.

        If dt.Rows.Count = 0 Then Return lResult

        ' After the empty-result return, both lookups are built from the distinct ids present. The
        ' situation lookup takes the union of the enrollment-level and line-level situation ids,
        ' so one dictionary serves both fields.
        Dim HashAluno = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct("Fk_Aluno"))
        Dim HashSituacao = EnsinoBasico.UtilService.HashSituacao(dt.Distinct("Fk_SituacaoDaMatricula").Union(dt.Distinct("Fk_SituacaoMatricula")))

        ''Deve ser pela disciplina que a matricula foi associada. 
        ''Quando falei com o professor do centro de formação para eu informar os alunos que um professor não deve lecionar tinha conseguido que ao separar por disciplinas
        ''Portanto se ele me fizesse este pedido era para ocorrer a nível de disciplina.
        Dim idsAlunosDoProfessorDisciplina = New HashSet(Of Integer)(GetIdsDosAlunosDeDisciplinaProfessor(idProfessor, idDisciplina, anoLetivo))
        ' Duplicate enrollments are skipped with Continue For. With no ORDER BY, which line's data
        ' (offering, line situation, grau) is kept for an enrollment with several matching lines
        ' depends on row order.
        Dim lMatsJaAdicionadas As New List(Of Integer)
        For Each dr As DataRow In dt.Rows
            Dim PK_Matricula As Integer = dr.Try("Pk_Matricula", 0)
            Dim IDAluno As Integer = dr.Try("Fk_Aluno", 0)
            If lMatsJaAdicionadas.Contains(PK_Matricula) Then
                Continue For
            Else
                lMatsJaAdicionadas.Add(PK_Matricula)
            End If

            Dim A As DALIDENT.IdentAluno = HashAluno(IDAluno)
            Dim AlunoMat As New AlunoMatriculaDisciplina
            AlunoMat.Grau = dr.Try("Grau", "")
            AlunoMat.IdAluno = IDAluno
            AlunoMat.IdEE = dr.Try("Fk_EncarregadoEducacao", 0)
            AlunoMat.IdMatricula = PK_Matricula
            AlunoMat.Nome = A.Nome
            AlunoMat.Processo = A.NumeroProcesso
            AlunoMat.Curso = dr.Try("NomeCurso", "")

            Dim fkSituacaoMatricula As Integer = dr.Try("Fk_SituacaoDaMatricula", 0)
            ' The enrollment-level date follows the same rule as in GetAlunosAnoLetivo: missing or
            ' situation 1 gives an empty DataSituacao.
            Dim dataInicioMatricula As DateTime = dr.Try("DataSituacaoDaMatricula", New DateTime(1900, 1, 1))
            If dataInicioMatricula.Year > 1900 AndAlso fkSituacaoMatricula = 1 Then
                dataInicioMatricula = New DateTime(1900, 1, 1)
            End If
            AlunoMat.DataSituacao = If(dataInicioMatricula.Year = 1900, "", dataInicioMatricula.To_ddmmyyyy_ZeroPadded)
            AlunoMat.Situacao = (HashSituacao.Try(fkSituacaoMatricula, New DALMISI.SituacaoMatricula)).Abreviatura
            AlunoMat.IdSituacao = fkSituacaoMatricula

            ' The line-level fields describe the discipline line itself, separate from the
            ' enrollment situation set above. Its date is blank only when missing; situation 1
            ' does not clear it.
            AlunoMat.IdLinhaMatricula = dr.Try("Pk_LinhaMatricula", 0)
            AlunoMat.IdOfertaCurricular = dr.Try("Fk_OfertaCurricular", 0)
            AlunoMat.IdOfertaTurno = dr.Try("Fk_OfertaTurno", 0)
            Dim situacaoDisciplina As Date = dr.Try(LinhaMatricula.Columns.DataSituacao, New DateTime(1900, 1, 1))
            AlunoMat.IdSituacaoDisciplina = dr.Try("Fk_SituacaoMatricula", 0)
            AlunoMat.DataSituacaoDisciplina = If(situacaoDisciplina.Year = 1900, "", situacaoDisciplina.To_ddmmyyyy_ZeroPadded)
            AlunoMat.SituacaoDisciplina = (HashSituacao.Try(AlunoMat.IdSituacaoDisciplina, New DALMISI.SituacaoMatricula)).Abreviatura

            ' The set is loaded once before the loop. An empty set, when the professor has no
            ' assignment record, marks every student False.
            AlunoMat.ProfessorLecionaIndividual = idsAlunosDoProfessorDisciplina.Contains(IDAluno)
            lResult.Add(AlunoMat)
        Next
        Return lResult
    End Function

    ''' <summary>
    ''' Groups the professor's offerings by discipline and collects, for each one, the distinct
    ''' course ids and class year ids it is taught in. Non-empty codsCursosExtra widens the course
    ''' filter.
    ''' </summary>
    Public Shared Function GetDisciplinasProfessor(anoLetivo As Integer, idProfessor As Integer, codsCursosExtra As List(Of Integer)) As List(Of DisciplinaCursosAnos)
        Dim lCodsCursos As List(Of Integer) = GetCodigosCursosArtisticos()
        If codsCursosExtra IsNot Nothing AndAlso codsCursosExtra.Any Then
            lCodsCursos.AddRange(codsCursosExtra)
        End If
        Dim lDisc = DB.Select(
            MatrizCurricular.Columns.Fk_Curso & " IdCurso",
            MatrizCurricular.Columns.Fk_Disciplina & " IdDisciplina",
            Turma.Columns.Fk_Ano & " IdAno"
            ).From(MatrizCurricular.Schema) _
            .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
            .Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor) _
                    .And(Curso.Columns.Codigo_Interno).In(lCodsCursos) _
                     .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteTypedList(Of DisciplinaCursoAno)
        Dim lRet As New List(Of DisciplinaCursosAnos)
        ' One DisciplinaCursosAnos per distinct IdDisciplina. For example, rows (curso 3, ano 9),
        ' (3, 10) and (4, 9) for one discipline give IdsCursos [3,4] and IdsAnos [9,10].
        For Each D In lDisc.GroupBy(Function(x) x.IdDisciplina)
            Dim DDTO As New DisciplinaCursosAnos
            DDTO.IdDisciplina = D.Key
            DDTO.IdsCursos = D.Select(Function(x) x.IdCurso).Distinct.ToList
            DDTO.IdsAnos = D.Select(Function(x) x.IdAno).Distinct.ToList
            lRet.Add(DDTO)
        Next
        Return lRet
    End Function
    ''' <summary>
    ''' Groups the professor's offerings in artistic courses by class, listing per class the
    ''' disciplines and turno offerings the professor teaches there.
    ''' </summary>
    Public Shared Function GetTurmasProfessor(anoLetivo As Integer, idProfessor As Integer) As List(Of CursoAnoDisciplinas)
        Dim lCodsCursos As List(Of Integer) = GetCodigosCursosArtisticos()
        Dim lDisc = DB.Select(
            MatrizCurricular.Columns.Fk_Curso & " IdCurso",
            MatrizCurricular.Columns.Fk_Disciplina & " IdDisciplina",
            OfertaTurno.Columns.Pk_OfertaTurno & " IdOfertaTurno",
            Turma.Columns.Fk_Ano & " IdAno",
            Turma.Columns.Pk_Turma & " IdTurma",
            Curso.Columns.Nome & " Curso").From(MatrizCurricular.Schema) _
            .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
            .Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor) _
            .And(Curso.Columns.Codigo_Interno).In(lCodsCursos) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteTypedList(Of DisciplinaCursoAno)
        Dim lRet As New List(Of CursoAnoDisciplinas)
        For Each TG In lDisc.GroupBy(Function(x) x.IdTurma)
            ' Year, course and course name are taken from the group's first row, because all rows
            ' of one class are expected to share them. Grau comes from GetGrauPeloIdAno, so a year
            ' outside 9–16 gives 0.
            Dim primeiro = TG.First
            Dim T As New CursoAnoDisciplinas
            T.IdTurma = TG.Key
            T.IdAno = primeiro.IdAno
            T.IdCurso = primeiro.IdCurso
            T.Grau = GetGrauPeloIdAno(T.IdAno)
            T.Curso = primeiro.Curso
            T.IdDisciplinas = TG.Select(Function(x) x.IdDisciplina).Distinct.ToList
            T.IdOfertasTurno = TG.Select(Function(x) x.IdOfertaTurno).Distinct.ToList
            lRet.Add(T)
        Next
        Return lRet
    End Function


#Region "AUXILIAR"
    ''' <summary>
    ''' The GroupBy aggregate on Fk_OfertaTurno yields each turno offering id once for the
    ''' professor, discipline and school year, with no course-code filter.
    ''' </summary>
    Private Shared Function GetIdsOfertasTurnoProfessor(idProfessor As Integer, idDisciplina As Integer, anoLetivo As Integer) As List(Of Integer)
        Dim dt As DataTable = DB.Select(New SubSonic.Aggregate(OfertaProfessor.Fk_OfertaTurnoColumn, "Fk_OfertaTurno", SubSonic.AggregateFunction.GroupBy)) _
         .From(MatrizCurricular.Schema) _
         .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
         .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
         .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
         .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
         .Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
         .And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor) _
         .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteDataSet.Tables(0)
        Return dt.ColumnAsList
    End Function

    ''' <summary>
    ''' Courses whose internal code is artistic, or in codsCursosExtra, and that are active in the
    ''' year: they start no later than it and their end is null, 0, or no earlier than it. For year
    ''' 2022, a course from 2018 with end 0 is listed; one ending 2020 is not.
    ''' </summary>
    Public Shared Function GetListaCursosAnoLetivo(anoLetivo As Integer, codsCursosExtra As List(Of Integer)) As List(Of DTO.Curso)
        Dim lRet As New List(Of DTO.Curso)
        Dim lCodsCursos As List(Of Integer) = GetCodigosCursosArtisticos()
        If codsCursosExtra IsNot Nothing AndAlso codsCursosExtra.Any Then
            lCodsCursos.AddRange(codsCursosExtra)
        End If

        Dim dt = DB.Select(
           Curso.Columns.Pk_Curso,
           Curso.Columns.Nome,
           Curso.Columns.Codigo_Interno,
           Curso.Columns.Fk_NivelEnsino).From(Curso.Schema) _
           .Where(Curso.Columns.Codigo_Interno).In(lCodsCursos) _
           .And(Curso.Columns.AnoLectivoInicio).IsLessThanOrEqualTo(anoLetivo) _
           .AndExpression(Curso.Columns.AnoLectivoFim).IsNull.Or(Curso.Columns.AnoLectivoFim).IsEqualTo(0).Or(Curso.Columns.AnoLectivoFim).IsGreaterThanOrEqualTo(anoLetivo).CloseExpression.ExecuteDataSet.Tables(0)

        For Each dr As DataRow In dt.Rows
            Dim c As New DTO.Curso
            c.IdCurso = dr.Try(Curso.Columns.Pk_Curso, 0)
            c.Nome = dr.Try(Curso.Columns.Nome)
            c.CodInterno = dr.Try(Curso.Columns.Codigo_Interno, 0)
            c.IdNivelEnsino = dr.Try(Curso.Columns.Fk_NivelEnsino, 0)
            lRet.Add(c)
        Next
        Return lRet
    End Function
    ''' <summary>
    ''' Returns the subset of the given course ids that have at least one class in the school year,
    ''' each id once.
    ''' </summary>
    Public Shared Function GetListaCursosComTurmas(idsCurso As List(Of Integer), anoLetivo As Integer) As List(Of Integer)
        Dim dt = DB.Select("Distinct " & MatrizCurricular.Columns.Fk_Curso) _
     .From(MatrizCurricular.Schema) _
     .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
     .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
     .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
     .And(MatrizCurricular.Columns.Fk_Curso).In(idsCurso).ExecuteDataSet.Tables(0)
        Return dt.ColumnAsList
    End Function

#Region "Novo Aulas"
    ''' <summary>
    ''' Disciplines of a course's curricular distribution for one year, active ones only, in matrix
    ''' order. The left join to the type table means a discipline without a type still appears, with
    ''' type 0.
    ''' </summary>
    Public Shared Function Get_ListaDisciplinasAnoCurso(pkCurso As Integer, pkAno As Integer) As List(Of DisciplinaAnoCurso)
        Dim lDisciplinas As New List(Of DisciplinaAnoCurso)
        Using dt As DataTable = DB.Select(
            Disciplina.Columns.Pk_Disciplina,
            Disciplina.Columns.NomeExtenso & " Nome",
            DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular,
            MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
            CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).From(Disciplina.Schema) _
            .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
            .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso) _
            .And(DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(pkAno) _
            .And(MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0) _
            .OrderAsc(MatrizCurricular.OrdemColumn.QualifiedName).ExecuteDataSet.Tables(0)

            ' A positive option-group id appends the group text from ConstroiGrupoOpcaoDisciplinar
            ' to the name, so disciplines in an option group are told apart in lists.
            For Each dr As DataRow In dt.Rows
                Dim nomeDisciplina = dr.Try("Nome")
                Dim GOD = dr.Try("Fk_GrupoOpcaoDisciplinar", 0)
                If GOD > 0 Then
                    nomeDisciplina &= EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(GOD, False)
                End If
                lDisciplinas.Add(New DisciplinaAnoCurso(dr.Try("Pk_Disciplina", 0), dr.Try("Pk_DistribuicaoCurricular", 0), nomeDisciplina, GOD, dr.Try("Fk_TipoDisciplina", 0)))
            Next
        End Using
        Return lDisciplinas
    End Function

    ''' <summary>
    ''' Lists an enrollment's lines with their discipline, turno, offering, situation and grade,
    ''' ordered by matrix order, using the same option-group naming as Get_ListaDisciplinasAnoCurso.
    ''' </summary>
    Public Shared Function GetDisciplinasMatricula(idMatricula As Integer) As List(Of AlunoDisciplina)
        Dim lDisciplinas As New List(Of AlunoDisciplina)
        Dim dt As DataTable = DB.Select("DISTINCT " & LinhaMatricula.Columns.Pk_LinhaMatricula,
            LinhaMatricula.Columns.Fk_SituacaoMatricula,
            MatrizCurricular.Columns.Fk_Disciplina,
            MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
            MatrizCurricular.Columns.Ordem,
            Disciplina.Columns.NomeExtenso,
            OfertaTurno.Columns.Numero,
            OfertaTurno.Columns.Pk_OfertaTurno,
            OfertaCurricular.Columns.Pk_OfertaCurricular,
            LinhaMatricula.Columns.Grau,
            CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).From(LinhaMatricula.Schema) _
         .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
         .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
         .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
         .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
         .OrderAsc(MatrizCurricular.Columns.Ordem).ExecuteDataSet.Tables(0)
        ' The situation lookup is built from the distinct line situations in the result and used
        ' below to get the description.
        Dim HashSituacao = EnsinoBasico.UtilService.HashSituacao(dt.Distinct("Fk_SituacaoMatricula"))
        For Each dr As DataRow In dt.Rows
            Dim AD As New AlunoDisciplina
            AD.IdDisciplina = dr.Try("Fk_Disciplina", 0)
            AD.IdLinhaMatricula = dr.Try("Pk_LinhaMatricula", 0)
            AD.IdOfertaTurno = dr.Try("Pk_OfertaTurno", 0)
            AD.NumeroTurno = dr.Try("Numero", 0)
            AD.IdOfertaCurricular = dr.Try("Pk_OfertaCurricular", 0)
            ' A null line situation is read as 1 before the description is looked up.
            AD.IdSituacao = dr.Try("Fk_SituacaoMatricula", 1)
            AD.Situacao = HashSituacao(AD.IdSituacao).Descricao
            AD.Grau = dr.Try(LinhaMatricula.Columns.Grau, 0)

            Dim discName As String = dr.Try("NomeExtenso")
            Dim GODVal As Integer = dr.Try("Fk_GrupoOpcaoDisciplinar", 0)
            AD.IdGrupoOpcaoDisciplinar = GODVal
            If GODVal > 0 Then
                discName &= EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(GODVal, False)
            End If
            AD.Disciplina = discName
            AD.IdTipoDisciplina = dr.Try("Fk_TipoDisciplina", 0)
            lDisciplinas.Add(AD)
        Next
        Return lDisciplinas
    End Function

#End Region

    ''' <summary>
    ''' Reads the professor/discipline/year record, parses its JSON list, removes the student and
    ''' saves the reserialized list with the audit string from BuildBySubSonic. A missing record and
    ''' a student not on the list both give the same not-valid message. Removing the last student
    ''' leaves the record in place with an empty list.
    ''' </summary>
    Public Shared Function RemoveAlunoFromProfessorIndividual(idProfessor As Integer, idDisciplina As Integer, anoletivo As Integer, idAluno As Integer, user As String, ip As String) As ValidationResult
        Dim aluProProf = GetAlunosDoProfessorDisciplinaBD(idProfessor, idDisciplina, anoletivo)
        If aluProProf Is Nothing Then
            Return ValidationResult.NotValidResult("O aluno não se encontra atribuído ao docente.")
        End If
        Dim lAlunosAtribuidos As New List(Of Integer)
        If Not String.IsNullOrWhiteSpace(aluProProf.Alunos) Then
            lAlunosAtribuidos = aluProProf.Alunos.FromJson(Of List(Of Integer))
        End If
        If Not lAlunosAtribuidos.Contains(idAluno) Then
            Return ValidationResult.NotValidResult("O aluno não se encontra atribuído ao docente.")
        End If
        lAlunosAtribuidos.Remove(idAluno)
        aluProProf.Alunos = lAlunosAtribuidos.ToJson()
        aluProProf.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
        Return ValidationResult.ValidResult()
    End Function

    ''' <summary>
    ''' Loads the record for the professor, discipline and year, creating it in memory when absent.
    ''' The student is appended to the JSON list and the record saved. A student already on the list
    ''' is rejected before anything is written.
    ''' </summary>
    Public Shared Function AddAlunoToProfessorIndividual(idProfessor As Integer, idDisciplina As Integer, anoletivo As Integer, idAluno As Integer, user As String, ip As String) As ValidationResult
        Dim lAlunosAtribuidos As New List(Of Integer)
        Dim aluProProf = GetAlunosDoProfessorDisciplinaBD(idProfessor, idDisciplina, anoletivo)
        If aluProProf Is Nothing Then
            aluProProf = New AlunosDisciplinaProfessor()
            aluProProf.Fk_Professor = idProfessor
            aluProProf.Fk_Disciplina = idDisciplina
            aluProProf.AnoLetivo = anoletivo
        End If
        If Not String.IsNullOrWhiteSpace(aluProProf.Alunos) Then
            lAlunosAtribuidos = aluProProf.Alunos.FromJson(Of List(Of Integer))
        End If
        If lAlunosAtribuidos.Contains(idAluno) Then
            Return ValidationResult.NotValidResult("O aluno já está atribuído ao docente.")
        End If
        lAlunosAtribuidos.Add(idAluno)
        aluProProf.Alunos = lAlunosAtribuidos.ToJson()
        aluProProf.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
        Return ValidationResult.ValidResult()
    End Function


    ''' <summary>
    ''' Marks each professor of the curricular offering as global or individual for the student. A
    ''' professor without an assignment record, or with an empty list, is global. Otherwise
    ''' IsDoAluno says whether the student is on the list, and IsGlobal is true when none of the
    ''' listed students are in this offering. For example, a list [4,9] and class students [1,2,3]
    ''' give IsGlobal True and IsDoAluno False for student 1.
    ''' </summary>
    Public Shared Function GetProfessoresDisciplinaAluno(idOfertaCurricular As Integer, idAluno As Integer, idDisciplina As Integer, anoLetivo As Integer) As List(Of DTOProfessoresDaDisciplina)
        Dim lProfessores As List(Of DTOProfessoresDaDisciplina) = New ProfessorService().DaListaProfessoresTurmaDisciplina(idOfertaCurricular)

        Dim lAlunosDaTurma As List(Of Integer) = New List(Of Integer)

        ' Students of the offering are only queried when there is a professor to evaluate.
        If lProfessores.Any Then
            lAlunosDaTurma = DB.Select("Distinct " & Matricula.Columns.Fk_Aluno).From(Matricula.Schema) _
                                      .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                      .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                                      .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(idOfertaCurricular).ExecuteDataSet.Tables(0).ColumnAsList
        End If

        For Each prof In lProfessores
            Dim resultado = GetIdsAlunosDoProfessorDisciplina(prof.FK_Professor, idDisciplina, anoLetivo)
            If resultado Is Nothing OrElse resultado.Item2 Is Nothing OrElse Not resultado.Item2.Any Then
                prof.IsGlobal = True
                Continue For
            End If
            Dim lAlunosDoProfessor As List(Of Integer) = resultado.Item2
            prof.IsDoAluno = lAlunosDoProfessor.Contains(idAluno)
            prof.IsGlobal = Not lAlunosDoProfessor.Any(Function(x) lAlunosDaTurma.Contains(x))
            ' Item1 is the primary key of the assignment record. It is set only for professors
            ' that reached this point, that is, those with a non-empty list.
            prof.IdAlunosDisciplinaProfessor = resultado.Item1 'Este Id só faz sentido quando o professor é individual.. pk do alunosdisciplinaProfesso
        Next
        Return lProfessores
    End Function

#Region "AUXILIAR"
    ''' <summary>
    ''' Turns "no record" into an empty list, so callers can build a set or test Contains without
    ''' null checks.
    ''' </summary>
    Private Shared Function GetIdsDosAlunosDeDisciplinaProfessor(idProfessor As Integer, idDisciplina As Integer, anoletivo As Integer) As List(Of Integer)
        Dim resultado = GetIdsAlunosDoProfessorDisciplina(idProfessor, idDisciplina, anoletivo)
        If resultado Is Nothing OrElse resultado.Item2 Is Nothing Then Return New List(Of Integer)
        Return resultado.Item2
    End Function
    ''' <summary>
    ''' Ver se o aluno está atribuído explicitamente ao professor
    ''' </summary>
    Private Shared Function GetIdAlunosDisciplinaProfessor(idAluno As Integer, idProfessor As Integer, idDisciplina As Integer, anoletivo As Integer) As Integer
        ' Returns the assignment record's key when the student is on the professor's list for the
        ' discipline and year, and 0 otherwise, including when no record exists.
        Dim resultado = GetIdsAlunosDoProfessorDisciplina(idProfessor, idDisciplina, anoletivo)
        If resultado Is Nothing OrElse resultado.Item2 Is Nothing Then Return 0
        Return If(resultado.Item2.Contains(idAluno), resultado.Item1, 0)
    End Function
    ''' <summary>
    ''' Loads the first AlunosDisciplinaProfessor for the professor, discipline and year, or
    ''' Nothing. Only the key and Alunos columns are selected. Both the add and remove methods save
    ''' the object returned here.
    ''' </summary>
    Private Shared Function GetAlunosDoProfessorDisciplinaBD(idProfessor As Integer, idDisciplina As Integer, anoletivo As Integer) As AlunosDisciplinaProfessor
        Dim aluProf As AlunosDisciplinaProfessor = DB.Select(
            AlunosDisciplinaProfessor.Columns.Pk_AlunosDisciplinaProfessor,
            AlunosDisciplinaProfessor.Columns.Alunos) _
            .From(AlunosDisciplinaProfessor.Schema) _
            .Where(AlunosDisciplinaProfessor.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
            .And(AlunosDisciplinaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor) _
            .And(AlunosDisciplinaProfessor.Columns.AnoLetivo).IsEqualTo(anoletivo) _
            .ExecuteAsCollection(Of AlunosDisciplinaProfessorCollection).FirstOrDefault
        Return aluProf
    End Function
    ''' <summary>
    ''' Returns Nothing when there is no record. Otherwise it returns the record key with the parsed
    ''' student list, empty when Alunos is blank. Only the first row is used if several match.
    ''' </summary>
    Private Shared Function GetIdsAlunosDoProfessorDisciplina(idProfessor As Integer, idDisciplina As Integer, anoletivo As Integer) As Tuple(Of Integer, List(Of Integer))
        Dim dt As DataTable = DB.Select(
            AlunosDisciplinaProfessor.Columns.Pk_AlunosDisciplinaProfessor,
            AlunosDisciplinaProfessor.Columns.Alunos) _
            .From(AlunosDisciplinaProfessor.Schema) _
            .Where(AlunosDisciplinaProfessor.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
            .And(AlunosDisciplinaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor) _
            .And(AlunosDisciplinaProfessor.Columns.AnoLetivo).IsEqualTo(anoletivo) _
            .ExecuteDataSet.Tables(0)
        If dt.Rows.Count = 0 Then Return Nothing
        Dim idAlunoProfessorDisciplina As Integer = dt.Rows(0).Try("Pk_AlunosDisciplinaProfessor", 0)
        Dim alunosJson = dt.Rows(0).Try("Alunos")
        If String.IsNullOrWhiteSpace(alunosJson) Then
            Return Tuple.Create(idAlunoProfessorDisciplina, New List(Of Integer))
        End If
        Dim lAlunosIds As List(Of Integer) = alunosJson.FromJson(Of List(Of Integer))
        Return Tuple.Create(idAlunoProfessorDisciplina, lAlunosIds)
    End Function
    ''' <summary>
    ''' Concatenates the explicit lists of every professor for the discipline and year. A student
    ''' assigned to two professors appears twice, and blank lists are skipped.
    ''' </summary>
    Private Shared Function GetIdsAlunosDaDisciplina(idDisciplina As Integer, anoletivo As Integer) As List(Of Integer)
        Dim lRet As New List(Of Integer)
        Dim dt As DataTable = DB.Select(
            AlunosDisciplinaProfessor.Columns.Alunos) _
            .From(AlunosDisciplinaProfessor.Schema) _
            .Where(AlunosDisciplinaProfessor.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
            .And(AlunosDisciplinaProfessor.Columns.AnoLetivo).IsEqualTo(anoletivo) _
            .ExecuteDataSet.Tables(0)
        If dt.Rows.Count = 0 Then Return New List(Of Integer)
        For Each dr As DataRow In dt.Rows
            Dim alunosJson = dr.Try("Alunos")
            If String.IsNullOrWhiteSpace(alunosJson) Then
                Continue For
            End If
            Dim lAlunosIds = alunosJson.FromJson(Of List(Of Integer))
            lRet.AddRange(lAlunosIds)
        Next
        Return lRet
    End Function

    ''' <summary>
    ''' A professor with a non-empty explicit list gets exactly that list. Otherwise the students
    ''' come from the professor's active offerings in the discipline and year, minus every student
    ''' explicitly assigned to any professor of that discipline. For example, if the professor's
    ''' offerings hold students 1, 2 and 3 and student 2 is on a colleague's list, the result is
    ''' [1,3].
    ''' </summary>
    Public Shared Function GetIdsAlunosDoProfessorDisciplinaOUDisciplina(idProfessor As Integer, idDisciplina As Integer, anoletivo As Integer) As List(Of Integer)
        Dim aluProfDis = GetIdsAlunosDoProfessorDisciplina(idProfessor, idDisciplina, anoletivo)
        If aluProfDis IsNot Nothing AndAlso aluProfDis.Item2 IsNot Nothing AndAlso aluProfDis.Item2.Any Then
            Return aluProfDis.Item2
        ElseIf aluProfDis Is Nothing OrElse aluProfDis.Item2 Is Nothing OrElse Not aluProfDis.Item2.Any Then
            Dim alunosNaDisciplina = GetIdsAlunosDaDisciplina(idDisciplina, anoletivo)
            Dim q = DB.Select(Matricula.Fk_AlunoColumn.Group("IDAluno")) _
                .From(OfertaProfessor.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                .Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor) _
                .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                .And(Turma.Columns.AnoLectivo).IsEqualTo(anoletivo) _
                .And(OfertaProfessor.Columns.Activo).IsEqualTo(1)
            ' The NotIn filter is added only for a non-empty list, so the query never gets an
            ' empty NOT IN.
            If alunosNaDisciplina.Any Then
                q.And(Matricula.Columns.Fk_Aluno).NotIn(alunosNaDisciplina)
            End If
            Return q.ExecuteDataSet.Tables(0).ColumnAsList
        Else
            Return New List(Of Integer)
        End If
    End Function

    ''' <summary>
    ''' Distinct class year ids of classes that offer the discipline in the artistic courses, plus
    ''' any codsCursosExtra, for the school year.
    ''' </summary>
    Public Shared Function GetIdAnosLecionados(idProfessor As Integer, idDisciplina As Integer, anoLetivo As Integer, codsCursosExtra As List(Of Integer)) As List(Of Integer)
        Dim lCodsCursos As List(Of Integer) = GetCodigosCursosArtisticos()
        If codsCursosExtra IsNot Nothing AndAlso codsCursosExtra.Any Then
            lCodsCursos.AddRange(codsCursosExtra)
        End If
        Dim dt As DataTable = DB.Select("DISTINCT " & Turma.Columns.Fk_Ano) _
         .From(OfertaProfessor.Schema) _
         .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
         .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
         .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                    .And(Curso.Columns.Codigo_Interno).In(lCodsCursos) _
                    .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                    .ExecuteDataSet.Tables(0)
        Return dt.Distinct(Turma.Columns.Fk_Ano)
    End Function
    ''' <summary>
    ''' Ids of the professor's teaching assignments (OfertaProfessor) for the discipline and year,
    ''' restricted to the given course ids and to artistic or extra course codes.
    ''' </summary>
    Public Shared Function GetIdOPByIdCursos(lIdCursos As List(Of Integer), idProfessor As Integer, idDisciplina As Integer, anoLetivo As Integer, codsCursosExtra As List(Of Integer)) As List(Of Integer)
        Dim lCodsCursos As List(Of Integer) = GetCodigosCursosArtisticos()
        If codsCursosExtra IsNot Nothing AndAlso codsCursosExtra.Any Then
            lCodsCursos.AddRange(codsCursosExtra)
        End If
        Dim dt As DataTable = DB.Select("DISTINCT " & OfertaProfessor.Columns.Pk_OfertaProfessor) _
         .From(OfertaProfessor.Schema) _
         .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
         .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
         .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                    .And(Curso.Columns.Codigo_Interno).In(lCodsCursos) _
                    .And(Curso.Columns.Pk_Curso).In(lIdCursos) _
                    .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                    .And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor) _
                    .ExecuteDataSet.Tables(0)
        Return dt.Distinct(OfertaProfessor.Columns.Pk_OfertaProfessor)
    End Function

    ''' <summary>
    ''' Same as GetIdOPByIdCursos, but restricted by class year ids instead of course ids.
    ''' </summary>
    Public Shared Function GetIdOPByIdAnos(lIdAnos As List(Of Integer), idProfessor As Integer, idDisciplina As Integer, anoLetivo As Integer, codsCursosExtra As List(Of Integer)) As List(Of Integer)
        Dim lCodsCursos As List(Of Integer) = GetCodigosCursosArtisticos()
        If codsCursosExtra IsNot Nothing AndAlso codsCursosExtra.Any Then
            lCodsCursos.AddRange(codsCursosExtra)
        End If
        Dim dt As DataTable = DB.Select("DISTINCT " & OfertaProfessor.Columns.Pk_OfertaProfessor) _
         .From(OfertaProfessor.Schema) _
         .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
         .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
         .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                    .And(Curso.Columns.Codigo_Interno).In(lCodsCursos) _
                    .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                    .And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor) _
                    .And(Turma.Columns.Fk_Ano).In(lIdAnos) _
                    .ExecuteDataSet.Tables(0)
        Return dt.Distinct(OfertaProfessor.Columns.Pk_OfertaProfessor)
    End Function

    ''' <summary>
    ''' Distinct course ids, among artistic or extra codes, whose classes in the school year offer
    ''' the discipline.
    ''' </summary>
    Public Shared Function GetIdCursosLecionados(idProfessor As Integer, idDisciplina As Integer, anoLetivo As Integer, codsCursosExtra As List(Of Integer)) As List(Of Integer)
        Dim lCodsCursos As List(Of Integer) = GetCodigosCursosArtisticos()
        If codsCursosExtra IsNot Nothing AndAlso codsCursosExtra.Any Then
            lCodsCursos.AddRange(codsCursosExtra)
        End If
        Dim dt As DataTable = DB.Select("DISTINCT " & Curso.Columns.Pk_Curso) _
         .From(OfertaProfessor.Schema) _
         .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
         .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
         .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                .And(Curso.Columns.Codigo_Interno).In(lCodsCursos) _
                .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                .ExecuteDataSet.Tables(0)
        Return dt.Distinct(Curso.Columns.Pk_Curso)
    End Function
#End Region

#End Region

#End Region
#Region "PROFESSORES DISCIPLINAS"

    ''' <summary>
    ''' One entry per distinct combination of professor, start, end, active flag and discipline in
    ''' the artistic courses for the year. A professor taught in several classes with identical
    ''' dates and flag therefore appears once per discipline.
    ''' </summary>
    Public Shared Function GetProfessoresDisciplinasAnoLetivo(anoLetivo As Integer) As List(Of ProfessorDisciplina)
        Dim lRet As New List(Of ProfessorDisciplina)
        Dim lCodsCursos As List(Of Integer) = GetCodigosCursosArtisticos()
        Dim dt = DB.Select(
            "DISTINCT " & OfertaProfessor.Columns.Fk_Professor,
            OfertaProfessor.Columns.Inicio,
            OfertaProfessor.Columns.Fim,
            OfertaProfessor.Columns.Activo,
            Disciplina.Columns.Pk_Disciplina,
            Disciplina.Columns.NomeExtenso).From(OfertaProfessor.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
            .And(Curso.Columns.Codigo_Interno).In(lCodsCursos).ExecuteDataSet.Tables(0)
        ' Professor identities are loaded in one call. Rows with professor id 0, or with no
        ' identity in the lookup, are skipped rather than added with an empty name.
        Dim hashProfessores = EnsinoBasico.UtilService.DaIdentProfs(dt.Distinct(OfertaProfessor.Columns.Fk_Professor))
        For Each dr As DataRow In dt.Rows
            Dim idProf As Integer = dr.Try(OfertaProfessor.Columns.Fk_Professor, 0)
            If idProf = 0 OrElse Not hashProfessores.ContainsKey(idProf) Then Continue For
            Dim PD As New ProfessorDisciplina
            PD.Disciplina = dr.Try(Disciplina.Columns.NomeExtenso)
            PD.IdDisciplina = dr.Try(Disciplina.Columns.Pk_Disciplina, 0)
            PD.IdProfessor = idProf
            PD.Professor = hashProfessores(idProf).Nome
            ' Missing start and end dates become the year-1900 sentinel, and a missing active flag
            ' becomes False.
            PD.Inicio = dr.Try(OfertaProfessor.Columns.Inicio, New Date(1900, 1, 1))
            PD.Fim = dr.Try(OfertaProfessor.Columns.Fim, New Date(1900, 1, 1))
            PD.Ativo = dr.Try(OfertaProfessor.Columns.Activo, False)
            lRet.Add(PD)
        Next
        Return lRet
    End Function
#End Region


#Region "GRAUS"
    ''' <summary>
    ''' Name lookup for year ids 5 to 16, shared by both grade-list builders so each name comes from
    ''' one query per call.
    ''' </summary>
    Private Shared Function HashNomeAnoEscolarGraus() As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar)
        Return EnsinoBasico.UtilService.HashNomeAnoEscolar({5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16})
    End Function
    ''' <summary>
    ''' Course level 3 yields years 9–10, level 4 yields 11–13 and level 5 yields 14–16, each with
    ''' its grade number and short class name. Any other level returns an empty list.
    ''' </summary>
    Private Shared Function GetGrausCurso(idNivelEnsino As Integer) As List(Of Grau)
        Dim lGraus As New List(Of Grau)
        Dim hashNomeAnoEscolar = HashNomeAnoEscolarGraus()
        Select Case idNivelEnsino
            Case 3
                lGraus.Add(New Grau(9, GetGrauPeloIdAno(9), hashNomeAnoEscolar(9).NomeAbreviadoParaTurma))
                lGraus.Add(New Grau(10, GetGrauPeloIdAno(10), hashNomeAnoEscolar(10).NomeAbreviadoParaTurma))
            Case 4
                lGraus.Add(New Grau(11, GetGrauPeloIdAno(11), hashNomeAnoEscolar(11).NomeAbreviadoParaTurma))
                lGraus.Add(New Grau(12, GetGrauPeloIdAno(12), hashNomeAnoEscolar(12).NomeAbreviadoParaTurma))
                lGraus.Add(New Grau(13, GetGrauPeloIdAno(13), hashNomeAnoEscolar(13).NomeAbreviadoParaTurma))
            Case 5
                lGraus.Add(New Grau(14, GetGrauPeloIdAno(14), hashNomeAnoEscolar(14).NomeAbreviadoParaTurma))
                lGraus.Add(New Grau(15, GetGrauPeloIdAno(15), hashNomeAnoEscolar(15).NomeAbreviadoParaTurma))
                lGraus.Add(New Grau(16, GetGrauPeloIdAno(16), hashNomeAnoEscolar(16).NomeAbreviadoParaTurma))
        End Select
        Return lGraus
    End Function

    ''' <summary>
    ''' All years 5 to 16. Years 5–8 get grade 0 from GetGrauPeloIdAno, since that mapping only
    ''' covers 9–16.
    ''' </summary>
    Public Shared Function GetGraus() As List(Of Grau)
        Dim lGraus As New List(Of Grau)
        Dim hashNomeAnoEscolar = HashNomeAnoEscolarGraus()
        lGraus.Add(New Grau(5, GetGrauPeloIdAno(5), hashNomeAnoEscolar(5).NomeAbreviadoParaTurma))
        lGraus.Add(New Grau(6, GetGrauPeloIdAno(6), hashNomeAnoEscolar(6).NomeAbreviadoParaTurma))
        lGraus.Add(New Grau(7, GetGrauPeloIdAno(7), hashNomeAnoEscolar(7).NomeAbreviadoParaTurma))
        lGraus.Add(New Grau(8, GetGrauPeloIdAno(8), hashNomeAnoEscolar(8).NomeAbreviadoParaTurma))
        lGraus.Add(New Grau(9, GetGrauPeloIdAno(9), hashNomeAnoEscolar(9).NomeAbreviadoParaTurma))
        lGraus.Add(New Grau(10, GetGrauPeloIdAno(10), hashNomeAnoEscolar(10).NomeAbreviadoParaTurma))
        lGraus.Add(New Grau(11, GetGrauPeloIdAno(11), hashNomeAnoEscolar(11).NomeAbreviadoParaTurma))
        lGraus.Add(New Grau(12, GetGrauPeloIdAno(12), hashNomeAnoEscolar(12).NomeAbreviadoParaTurma))
        lGraus.Add(New Grau(13, GetGrauPeloIdAno(13), hashNomeAnoEscolar(13).NomeAbreviadoParaTurma))
        lGraus.Add(New Grau(14, GetGrauPeloIdAno(14), hashNomeAnoEscolar(14).NomeAbreviadoParaTurma))
        lGraus.Add(New Grau(15, GetGrauPeloIdAno(15), hashNomeAnoEscolar(15).NomeAbreviadoParaTurma))
        lGraus.Add(New Grau(16, GetGrauPeloIdAno(16), hashNomeAnoEscolar(16).NomeAbreviadoParaTurma))
        Return lGraus
    End Function
    ''' <summary>
    ''' Supletivo course codes get the full 5–16 list. Any other course gets only the years of its
    ''' teaching level.
    ''' </summary>
    Public Shared Function GetGraus(codigoInterno As Integer, idNivelEnsino As Integer) As List(Of Grau)
        If CursoArtisticoHelper.IsCursoArtisticoSupletivo(codigoInterno) Then
            Return GetGraus()
        Else
            Return GetGrausCurso(idNivelEnsino)
        End If
    End Function
    ''' <summary>
    ''' The student's current year id for the enrollment is mapped with the same table, so an
    ''' enrollment outside years 9–16 gives 0.
    ''' </summary>
    Public Shared Function GetGrauPeloIdMatricula(idmatricula As Integer) As Integer
        Dim idAno = MatriculasNovoLayoutService.GetIdAnoAluno(idmatricula)
        Return GetGrauPeloIdAno(idAno)
    End Function
    ''' <summary>
    ''' Years 9 to 16 map to grades 1 to 8 (idAno − 8); for example year 12 gives 4. Every other id
    ''' returns 0.
    ''' </summary>
    Public Shared Function GetGrauPeloIdAno(idAno As Integer) As Integer
        If idAno = 9 Then Return 1
        If idAno = 10 Then Return 2
        If idAno = 11 Then Return 3
        If idAno = 12 Then Return 4
        If idAno = 13 Then Return 5
        If idAno = 14 Then Return 6
        If idAno = 15 Then Return 7
        If idAno = 16 Then Return 8
        Return 0
    End Function
    ''' <summary>
    ''' Returns a class of the course for that year and school year through ExecuteScalar. Its
    ''' caller treats anything not above 0 as no class.
    ''' </summary>
    Public Shared Function GetIdTurmaDoCursoAno(anoLetivo As Integer, idCurso As Integer, idAno As Integer) As Integer
        Return DB.Select(Turma.Columns.Pk_Turma) _
            .From(MatrizCurricular.Schema) _
            .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
            .And(Turma.Columns.Fk_Ano).IsEqualTo(idAno).ExecuteScalar(Of Integer)
    End Function
    ''' <summary>
    ''' Reuses an existing class for the course and year; otherwise it creates a regular class with
    ''' the course's teaching level and the grade number as text. A failed creation is passed back
    ''' in the ValidationResult.
    ''' </summary>
    Private Shared Function GetOrCreateIdTurmaCursoAno(idEscola As Integer, idEscolaAgrupamento As Integer, anoLetivo As Integer, idCurso As Integer, idAno As Integer, user As String, ip As String) As ValidationResult(Of Integer)
        Dim id = GetIdTurmaDoCursoAno(anoLetivo, idCurso, idAno)
        If id > 0 Then
            Return ValidationResult(Of Integer).ValidResult(id)
        End If
        Dim idNivelEnsino = New TalroZo.EnsinoBasico.CurriculosService().DaIDNivelEnsinoPeloCurso(idCurso)
        Dim grau As String = GetGrauPeloIdAno(idAno).ToString
        Return GLOBAL_.TurmaService.CriarTurmaRegular(idEscola, idEscolaAgrupamento, anoLetivo, idCurso, idAno, idNivelEnsino, grau, 0, user, ip)
    End Function

#End Region
#Region "ALUNOS"

    ''' <summary>
    ''' Creates or updates a student's enrollment for the school year. When idTurma is 0 the class
    ''' is found or created first, and the method returns without saving if that fails. A new
    ''' enrollment gets defaults and one line per discipline. An existing one has its regime,
    ''' school, year and instrument updated, and its lines reconciled against the two discipline
    ''' lists.
    ''' </summary>
    Public Shared Sub SaveMatricula(listaDisciplinas As List(Of DisciplinaAnoCurso), listaDisciplinasRemover As List(Of DisciplinaAnoCurso), idAluno As Integer, anoLectivo As Integer, user As String, ip As String, idEscolaDoEnsinoArticulado As Integer, idAno As Integer, idGrau As Integer, idInstrumento As Integer, varMisi As Boolean, varAlunoComNEE As Boolean, idCurso As Integer, idRegime As Integer, idTurma As Integer)
        If idAluno = 0 Then Exit Sub
        ' Uses the first enrollment of the student in the school year whose situation is not 7, so
        ' an enrollment in situation 7 is ignored and a new one may be created beside it.
        Dim matArt As GalmelioDal.DALENSINOBASICO.Matricula = DB.Select() _
            .From(Matricula.Schema) _
            .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
            .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7) _
            .ExecuteAsCollection(Of MatriculaCollection).FirstOrDefault


        If idTurma = 0 Then
            ' School and school-group ids are passed as 1 for any class created here.
            Dim res = GetOrCreateIdTurmaCursoAno(1, 1, anoLectivo, idCurso, idAno, user, ip)
            If Not res.IsValid Then Exit Sub
            idTurma = res.ResultObject
        End If
        Dim st As String = UtilService.BuildBySubSonic(user, ip, 50)
        ' New enrollments start in situation 1 with today's date. Fk_AnoNaTurma is read from the
        ' class record, while Fk_Nivel and Fk_AnoRegular take idAno.
        If matArt Is Nothing OrElse matArt.IsNew Then
            matArt = New Matricula
            matArt.Fk_Aluno = idAluno
            matArt.Fk_Turma = idTurma
            matArt.NumeroOrdemTurma = 0
            matArt.Fk_EncarregadoEducacao = 0
            matArt.Observacoes = ""
            matArt.AutorizaSairLivre = False
            matArt.AutorizaSairAlmoco = False
            matArt.AutorizaSairTempo = False
            matArt.TrabalhadorEstudante = False
            matArt.EscalaoAse = ""
            matArt.UsaTransporte = False
            matArt.Zona = 0
            matArt.TemComputador = False
            matArt.TemInternet = False
            matArt.HorasApoio = 0
            matArt.AbandonouApoio = False
            matArt.ActividadeOrientacao = False
            matArt.HorasActividade = 0
            matArt.Fk_Nivel = idAno
            matArt.AlunoComNEE = varAlunoComNEE
            matArt.Fk_AnoNaTurma = New DALENSINOBASICO.Turma(idTurma).Fk_Ano
            matArt.HorasSPO = 0
            matArt.NaoSujeitoAvaliacao = False
            matArt.Fk_MotivoNaoSujeitoAvaliacao = 0
            matArt.RepresentanteDosPais = False
            matArt.Fk_SituacaoDaMatricula = 1
            matArt.DataMatricula = Now.Date
            matArt.AlunoPIEF = False
            matArt.TransitaExtenso = ""
            matArt.Fk_TipoContratoME = 0
            matArt.ExportaAlunoMISI = varMisi
            matArt.Fk_TipoEnsino = idRegime
            matArt.Fk_EscolaRegular = idEscolaDoEnsinoArticulado
            matArt.Fk_AnoRegular = idAno
            matArt.TurmaRegular = ""
            matArt.Fk_Instrumento = idInstrumento
            ' The enrollment is saved first so Pk_Matricula exists before lines referencing it are
            ' added.
            matArt.Save(st)

            Dim z = 0
            ' Each discipline gets a line only if the class offers it; AdicionarDisciplinaBasico
            ' skips disciplines without a turno offering.
            For Each disc In listaDisciplinas
                AdicionarDisciplinaBasico(idTurma, disc.PK_Disciplina, matArt.Pk_Matricula, disc.GrauToSave, user, ip)
                z = z + 1
            Next
            If listaDisciplinas.Count <> z Then
                Dim idProfessorArt As String = ""
            End If

            Dim HM As New MatriculaArtisticoServiceNew
            ' After the lines, the enrollment and student ids are passed to
            ' RecuperaEncEduMatricula together with the previous school year (anoLectivo − 1).
            HM.RecuperaEncEduMatricula(matArt.Pk_Matricula, matArt.Fk_Aluno, anoLectivo - 1)


        Else
            ' On an existing enrollment Fk_Turma is left unchanged, even when idTurma was resolved
            ' or created above.
            matArt.Fk_TipoEnsino = idRegime
            matArt.Fk_EscolaRegular = idEscolaDoEnsinoArticulado
            matArt.Fk_AnoRegular = idAno
            matArt.TurmaRegular = ""
            matArt.Fk_Instrumento = idInstrumento

            matArt.Save(st)

            ' The enrollment's current lines with their discipline ids serve as an in-memory
            ' lookup for the add/update/remove pass.
            Dim linhasMatArtistico As DataTable = DB.Select(
                LinhaMatricula.Columns.Pk_LinhaMatricula,
                MatrizCurricular.Columns.Fk_Disciplina) _
                .From(Matricula.Schema) _
                .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .Where(Matricula.Columns.Pk_Matricula).IsEqualTo(matArt.Pk_Matricula).ExecuteDataSet.Tables(0)

            ' When the existing enrollment has no lines at all, neither the add nor the remove
            ' list is applied.
            If linhasMatArtistico.Rows.Count > 0 Then
                For Each disc In listaDisciplinas
                    ' DataTable.Select finds the line for the discipline. A missing line is added
                    ' through the class's offering; an existing one keeps its row and only has its
                    ' Grau updated, using the first match if there are several.
                    Dim drs() = linhasMatArtistico.Select("fk_disciplina=" & disc.PK_Disciplina)
                    If drs.Length = 0 Then
                        AdicionarDisciplinaBasico(idTurma, disc.PK_Disciplina, matArt.Pk_Matricula, disc.GrauToSave, user, ip)
                    Else
                        Dim l = New LinhaMatricula("pk_linhaMatricula", CType(drs(0)("pk_linhaMatricula"), Integer))
                        l.Grau = disc.GrauToSave
                        l.Save(user)
                    End If
                Next
                ' Removal deletes only the first line found per discipline, and disciplines
                ' without a line are ignored.
                For Each disc In listaDisciplinasRemover
                    Dim drs2() = linhasMatArtistico.Select("fk_disciplina=" & disc.PK_Disciplina)
                    If drs2.Length > 0 Then
                        LinhaMatricula.Delete(CType(drs2(0)("pk_linhaMatricula"), Integer))
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a line in situation 1, with no situation date and the given grade, to the class's turno
    ''' offering for the discipline. When the class has no offering for it, nothing is saved and the
    ''' caller is not told.
    ''' </summary>
    Public Shared Sub AdicionarDisciplinaBasico(idTurma As Integer, idDisciplina As Integer, idMatricula As Integer, grau As Integer, user As String, ip As String)
        Dim st As String = UtilService.BuildBySubSonic(user, ip, 50)
        Dim idOferta = DaOfertaTurnoDaDisciplinaTurmaBasico(idTurma, idDisciplina)
        If idOferta <> 0 Then
            Dim linhaMat = New LinhaMatricula
            linhaMat.Fk_Matricula = idMatricula
            linhaMat.Fk_SituacaoMatricula = 1
            linhaMat.DataSituacaoHasValue = False
            linhaMat.Fk_OfertaTurno = idOferta
            linhaMat.TransitaAno = False
            linhaMat.Grau = grau
            linhaMat.Save(st)
        End If
    End Sub
    ''' <summary>
    ''' Returns the first turno offering found for the discipline in the class. Nothing in an
    ''' Integer function yields 0, which is the "not found" value its caller checks.
    ''' </summary>
    Private Shared Function DaOfertaTurnoDaDisciplinaTurmaBasico(idTurma As Integer, idDisciplina As Integer) As Integer
        Dim Q As SubSonic.SqlQuery = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno) _
    .From(MatrizCurricular.Schema) _
     .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
    .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
    .Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
    .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma)
        Dim dt As DataTable = Q.ExecuteDataSet.Tables(0)

        If dt.Rows.Count = 0 Then
            Return Nothing
        Else
            Return CInt(dt.Rows(0)(0))
        End If
    End Function

#End Region


#Region "PROFESSORES"


    ''' <summary>
    ''' Loads the Disciplina records whose keys are in the list, in one IN query.
    ''' </summary>
    Public Shared Function GetDisciplinasByIds(lId As List(Of Integer)) As List(Of Disciplina)
        Return (New DisciplinaCollection).Where(Disciplina.Columns.Pk_Disciplina, SubSonic.Comparison.In, lId).Load.ToList
    End Function

    ''' <summary>
    ''' Assigns the professor to the discipline in every class of each given course and year. A
    ''' missing class is created first with empty user and ip. The professor is then recorded on the
    ''' class's turno offering number 1 through GravaProfessorDisciplina. DaIDOfertaProfessor
    ''' supplies any existing assignment id, so an existing assignment is passed along with its id
    ''' instead of 0.
    ''' </summary>
    Public Shared Sub SaveProfessor(idProfessor As Integer, idDisciplina As Integer, cursos As List(Of Integer), idsAno As List(Of Integer), anoLetivo As Integer, inicio As Date, fim As Date, ativo As Boolean)
        Dim pserv = New ProfessorServiceNovoLayout()
        For Each idCurso In cursos
            For Each ano In idsAno
                Dim turmas As TurmaCollection = DB.Select() _
            .From(Turma.Schema) _
            .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
            .And(Turma.Columns.Fk_Ano).IsEqualTo(ano) _
            .ExecuteAsCollection(Of TurmaCollection)
                'Evitar o erro de inserir os cursos ou os anos que não existem
                Dim lTurmas As New List(Of Integer)
                If turmas.Any Then
                    lTurmas.AddRange(turmas.Select(Function(x) x.Pk_Turma).Distinct)
                Else
                    ' A failed class creation drops that course/year silently and continues with
                    ' the others.
                    Dim res = GetOrCreateIdTurmaCursoAno(1, 1, anoLetivo, idCurso, ano, "", "")
                    If res.IsValid Then
                        lTurmas.Add(res.ResultObject)
                    End If
                End If
                For Each idTurma In lTurmas
                    Dim idOfertaTurno As Integer = (New TurmaService).Get_PKOfertaTurno(idTurma, idDisciplina, 1)
                    Dim OT = New OfertaTurno(idOfertaTurno)
                    ' Classes where the discipline has no turno offering 1 are skipped.
                    If idOfertaTurno <> 0 Then
                        Dim idOfertaProfessor As Integer = pserv.DaIDOfertaProfessor(idProfessor, idOfertaTurno)
                        Dim lProfEDs As New List(Of DTOProfessoresDaDisciplina)
                        lProfEDs.Add(New DTOProfessoresDaDisciplina(idOfertaProfessor, OT.Fk_OfertaCurricular, idProfessor, "", inicio, fim, ativo, idOfertaTurno, 1, Nothing, Nothing, Nothing))
                        pserv.GravaProfessorDisciplina(idTurma, lProfEDs, False, idDisciplina, "")
                    End If
                Next
            Next
        Next

    End Sub
    ''' <summary>
    ''' Decides whether a student passes, from the discipline grades of the given course years
    ''' (14–16). Disciplines outside the course's curriculum for those years are dropped. Each
    ''' remaining discipline adds at most one to the count of missing grades. Including year 16
    ''' requires a count of 0; otherwise up to 2 is allowed, but a course with no disciplines for
    ''' those years fails.
    ''' </summary>
    Public Shared Function CalculaTransicaoDeAno(listaDeDisciplinas As List(Of DTOHabilitacoesSecundarioNotasArt), fkCurso As Integer, fksAnos As List(Of Integer)) As Boolean
        Dim dtDisciplina As DataTable = DB.Select("DISTINCT " & MatrizCurricular.Columns.Fk_Disciplina) _
                .From(MatrizCurricular.Schema) _
                .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(fkCurso) _
                .And(DistribuicaoCurricular.Columns.Fk_Ano).In(fksAnos) _
                .ExecuteDataSet.Tables(0)
        Dim numeroDisciplinasDeAno As Integer = 0
        Dim numeroDisciplinasNaoTransitadas As Integer = 0
        Dim lApuradas As New List(Of DTOHabilitacoesSecundarioNotasArt)
        lApuradas.AddRange(listaDeDisciplinas)
        'APURAR AS DISCIPLINAS QUE NAO ESTAO NO CURRICULO
        Dim lDisciplinas As New List(Of DTOHabilitacoesSecundarioNotasArt)
        ' Input disciplines not found in the course's distribution for the given years are
        ' collected and removed, so they never count against the student.
        For Each dTO As DTOHabilitacoesSecundarioNotasArt In listaDeDisciplinas
            Dim row = dtDisciplina.Select(MatrizCurricular.Columns.Fk_Disciplina & " = " & dTO.FK_Disciplina)
            If row.Length = 0 Then
                lDisciplinas.Add(dTO)
            End If
        Next
        For Each remVal In lDisciplinas
            lApuradas.Remove(remVal)
        Next
        For Each dTO As DTOHabilitacoesSecundarioNotasArt In lApuradas
            'Codigo para esquivar as algumas situaçoes de notas infernais dos exames afetados por pandemia
            If dTO.FK_Disciplina = 11 Or dTO.FK_Disciplina = 12 Or dTO.FK_Disciplina = 1006 Then Continue For
            If dTO.Fk_TipoDisciplina = 0 Then Continue For
            ' The number of years among 14–16 in which the discipline is missing for its type
            ' picks the rule. 1 means a two-year discipline, 2 a one-year discipline and 0 a
            ' three-year one; 3 matches no case and counts nothing.
            Dim lAnos = DaListaAnosQueDisciplinaNaoTem(fkCurso, dTO.FK_Disciplina, dTO.Fk_TipoDisciplina)
            Select Case lAnos.Count
                Case 1
                    ' Two-year discipline: a grade of "E" or "E)" in the first year with one year
                    ' requested counts as fine. Otherwise a missing first-year grade with no final
                    ' grade counts one. With two or more years requested, the second-year grade is
                    ' checked the same way, and an "E"/"E)" there with exactly two years is
                    ' accepted.
                    If {"E", "E)"}.Contains(dTO.Nota10_Ano) And fksAnos.Count = 1 Then
                    Else
                        If dTO.Nota10_Ano = "" And dTO.NotaFinal = "" Then
                            numeroDisciplinasNaoTransitadas += 1
                        Else
                            If fksAnos.Count = 1 Then
                            Else
                                If {"E", "E)"}.Contains(dTO.Nota11_Ano) And fksAnos.Count = 2 Then
                                Else
                                    If dTO.Nota11_Ano = "" And dTO.NotaFinal = "" Then
                                        numeroDisciplinasNaoTransitadas = numeroDisciplinasNaoTransitadas + 1
                                    Else
                                    End If
                                End If
                            End If
                        End If
                    End If
                Case 2
                    ' One-year discipline: only checked when three years are requested, looking at
                    ' the third-year grade. For example, an empty Nota12_Ano and empty NotaFinal
                    ' with years {14,15,16} counts one.
                    If fksAnos.Count = 3 Then
                        If {"E", "E)"}.Contains(dTO.Nota12_Ano) Then
                        Else
                            If dTO.Nota12_Ano = "" And dTO.NotaFinal = "" Then
                                numeroDisciplinasNaoTransitadas = numeroDisciplinasNaoTransitadas + 1
                            Else
                            End If
                        End If
                    End If
                ' Three-year discipline: an "E"/"E)" third-year grade exempts it. Otherwise the
                ' grades are checked year by year, only as far as the number of requested years,
                ' and the first year missing both its grade and the final grade counts one.
                Case 0

                    'Mudança p/ disciplinas de formação com 12 Anos
                    If {"E", "E)"}.Contains(dTO.Nota12_Ano) Then
                        'Esta disciplina é específica para disciplinas formação que tem apenas 10 anos
                    Else
                        If dTO.Nota10_Ano = "" And dTO.NotaFinal = "" Then
                            numeroDisciplinasNaoTransitadas += 1
                        Else
                            If fksAnos.Count = 1 Then
                            Else
                                If dTO.Nota11_Ano = "" And dTO.NotaFinal = "" Then
                                    numeroDisciplinasNaoTransitadas = numeroDisciplinasNaoTransitadas + 1
                                Else
                                    If fksAnos.Count = 2 Then
                                    Else
                                        If dTO.Nota12_Ano = "" And dTO.NotaFinal = "" Then
                                            numeroDisciplinasNaoTransitadas = numeroDisciplinasNaoTransitadas + 1
                                        Else
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
            End Select
        Next
        ' With year 16 present, any counted discipline fails. For example, years {14,15} with
        ' three disciplines missing Nota11_Ano and NotaFinal give 3, which exceeds 2, so the
        ' result is False.
        If fksAnos.Contains(16) And numeroDisciplinasNaoTransitadas > 0 Then
            Return False
        ElseIf fksAnos.Contains(16) And numeroDisciplinasNaoTransitadas = 0 Then
            Return True
        Else
            If dtDisciplina.Rows.Count = 0 Then
                Return False
            Else
                If numeroDisciplinasNaoTransitadas <= 2 Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Starts from years 14, 15 and 16 and removes each year in which the discipline is distributed
    ''' in the course with the given type. For example, a discipline present in 14 and 15 returns
    ''' [16]. All three inputs are passed as SQL parameters.
    ''' </summary>
    Public Shared Function DaListaAnosQueDisciplinaNaoTem(fkCurso As Integer, fkDisciplina As Integer, idTipo As Integer) As List(Of Integer)
        Dim Str As String
        Str = "SELECT " & DistribuicaoCurricular.Columns.Fk_Ano & ", " & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " "
        Str = Str & "FROM " & Tables.MatrizCurricular & " "
        Str = Str & "INNER JOIN " & Tables.DistribuicaoCurricular & " "
        Str = Str & "ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " "
        Str = Str & "INNER JOIN " & Tables.CorrespondenciaTipoDisciplinasSecundario & " c "
        Str = Str & "ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = c." & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular & " "
        Str = Str & "WHERE " & MatrizCurricular.Columns.Fk_Curso & " = @fkCurso AND "
        Str = Str & MatrizCurricular.Columns.Fk_Disciplina & " = @fkDisciplina AND "
        Str = Str & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = @idTipo"
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, Str, SQL.Parameter("fkCurso", fkCurso), SQL.Parameter("fkDisciplina", fkDisciplina), SQL.Parameter("idTipo", idTipo))
        Dim listaDeAnos As New List(Of Integer)
        listaDeAnos.Add(14)
        listaDeAnos.Add(15)
        listaDeAnos.Add(16)
        For Each R As DataRow In dt.Rows
            ' Years outside 14–16 returned by the query do nothing, because List.Remove of an
            ' absent value leaves the list unchanged.
            listaDeAnos.Remove(CInt(R(DistribuicaoCurricular.Columns.Fk_Ano)))
        Next
        Return listaDeAnos
    End Function
#End Region
#Region "DISCIPLINA ARTISTICO"
    ''' <summary>
    ''' Builds a new dictionary on each call, mapping type ids 1, 2 and 7 to one-element id lists,
    ''' so callers can change the result without affecting later calls.
    ''' </summary>
    Public Shared Function CorrespondenciaTipoDisciplinaArtistico() As Dictionary(Of Integer, List(Of Integer))
        Dim dic As New Dictionary(Of Integer, List(Of Integer))
        Dim listaDeProjeto As New List(Of Integer)
        listaDeProjeto.Add(21)
        dic.Add(1, listaDeProjeto)

        Dim listaDeApoio As New List(Of Integer)
        listaDeApoio.Add(22)
        dic.Add(2, listaDeApoio)

        Dim listaDeOpcao As New List(Of Integer)
        listaDeOpcao.Add(27)
        dic.Add(7, listaDeOpcao)

        Return dic
    End Function
#End Region

End Class
End Namespace
