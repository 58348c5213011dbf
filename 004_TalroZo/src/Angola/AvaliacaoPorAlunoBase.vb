' Abstract base for loading and saving one student's assessments. Subclasses supply the
' student-list, single-student and save operations, while this class holds shared queries built
' with the DB query builder. GetIdMatriz and Oficial resolve curriculum-matrix keys by joining
' class, curricular offer and matrix tables, treating a scalar result of 0 as "not found".
' GetAluno2021 reads a student's enrolment rows for one class and year and fetches assessments per
' discipline from the V3 API. It then counts absences for three periods and hands each discipline
' row to an IAvaliacao implementation chosen by year.
Imports System.Collections.Generic
Imports System.Linq
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace Angola
    Public MustInherit Class AvaliacaoPorAlunoBase
        Public MustOverride Function GetAlunosDaTurma(idTurma As Integer, idProf As Integer) As List(Of AlunoAvaliar)
        Public MustOverride Function GetAluno(idAluno As Integer, ano As Integer) As AlunoAvaliar
        Public MustOverride Function GetAluno(idAluno As Integer, ano As Integer, idTurma As Integer) As AlunoAvaliar
        ''' <summary>
        ''' Friend overload that works from an already-queried DataTable, so only code in this
        ''' assembly can call it.
        ''' </summary>
        Friend MustOverride Function GetAluno(dt As DataTable, idAluno As Integer, idTurma As Integer) As AlunoAvaliar
        Public MustOverride Sub SaveAvaliacaoAluno(aval As AlunoAvaliar, user As String, ip As String)

        ''' <summary>
        ''' Resolves the matrix key for a discipline offered to a class. The join through
        ''' DistribuicaoCurricular means a matrix with no distribution row for idAno gives no match.
        ''' </summary>
        Public Function GetIdMatriz(idDisciplina As Integer, idTurma As Integer, idAno As Integer) As Integer
            Return DB.Select(MatrizCurricular.Columns.Pk_MatrizCurricular) _
            .From(Turma.Schema) _
            .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .Where(Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
            .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
            .And(DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(idAno).ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>
        ''' Checks whether the discipline and group as offered to this class correspond to an
        ''' official course. Example: the class offers discipline 5, group 2, under course 10 with
        ''' internal code 300. If course 12 also has code 300, has CursoOficial = 1 and has a matrix
        ''' for 5/2, the result is True.
        ''' </summary>
        Public Function Oficial(idTurma As Integer, idDisciplina As Integer, idGrupo As Integer) As Boolean
            Dim idCurso = DB.Select(MatrizCurricular.Columns.Fk_Curso) _
                .From(MatrizCurricular.Schema) _
                .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                .And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrupo) _
                .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .ExecuteScalar(Of Integer)()

            ' Zero means no offered matrix matched. Returning here keeps the next query from
            ' looking up course 0.
            If idCurso = 0 Then Return False

            Dim codidoCurso = DB.Select(Curso.Columns.Codigo_Interno) _
                .From(Curso.Schema).Where(Curso.Columns.Pk_Curso).IsEqualTo(idCurso).ExecuteScalar(Of Integer)()
            ' A course whose internal code reads as 0 has nothing to match official courses
            ' against.
            If codidoCurso = 0 Then Return False

            Dim idMatriz = DB.Select(MatrizCurricular.Columns.Pk_MatrizCurricular) _
            .From(Curso.Schema) _
            .InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn) _
            .Where(Curso.Columns.Codigo_Interno).IsEqualTo(codidoCurso) _
            .And(Curso.Columns.CursoOficial).IsEqualTo(1) _
            .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
            .And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrupo) _
            .ExecuteScalar(Of Integer)()

            Return idMatriz > 0

        End Function

        Public Overridable Function GetAluno2021(idAluno As Integer, ano As Integer, idTurma As Integer) As AlunoAvaliar
            ' DISTINCT is prefixed to the first column so duplicate rows collapse. Such rows come
            ' from several LinhaMatricula/OfertaTurno rows reaching the same discipline. Each
            ' remaining row is one enrolment, discipline and group combination.
            Dim dt = DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula,
                    Matricula.Columns.Fk_Aluno,
                    Matricula.Columns.NumeroOrdemTurma,
                    Matricula.Columns.Fk_SituacaoDaMatricula,
                    Matricula.Columns.DataSituacaoDaMatricula,
                    Disciplina.Columns.Pk_Disciplina,
                    Disciplina.Columns.NomeExtenso,
                    MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                    MatrizCurricular.Columns.Categoria,
                    Turma.Columns.Pk_Turma,
                    Matricula.Columns.Cei,
                    Matricula.Columns.AlunoComNEE) _
                .From(Turma.Schema) _
                .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .Where(Turma.Columns.AnoLectivo).IsEqualTo(ano) _
                .And(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .And(Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
                .ExecuteDataSet().Tables(0)

            ' With no enrolment rows, an empty AlunoAvaliar is returned and no API or absence
            ' calls are made.
            If dt.Rows.Count = 0 Then Return New AlunoAvaliar()

            ' Lookup keyed by situation id, built from the distinct situation values in the
            ' result. It is indexed below to get the abbreviation for the first row's situation.
            Dim situacoes = EnsinoBasico.UtilService.HashSituacao(DataTables.Distinct(dt, Matricula.Columns.Fk_SituacaoDaMatricula))
            Dim ia As DALIDENT.IdentAluno = New DALIDENT.IdentAluno(idAluno)
            Dim t As Turma = New Turma(idTurma)

            Dim lstDisc = DataTables.Distinct(dt, Disciplina.Columns.Pk_Disciplina)

            ' Assessments are fetched once per distinct discipline and merged into a single list,
            ' which is later searched by discipline, student and moment.
            Dim api = New MilaLia.Avaliacoes.V3.API("", MilaLia.Core.[Shared].AppItem.Alunos)
            Dim avals As New List(Of MilaLia.Avaliacoes.V3.Avaliacao)

            For Each idDisciplina In lstDisc
                avals.AddRange(api.ListarAvaliacoesDaTurmaEDisciplina(CStr(idTurma), CStr(idDisciplina)))
            Next

            Dim newAval As IAvaliacao

            ' The school-year record for the class's year supplies the start and end dates of the
            ' three periods used for absence counting.
            Dim anoLetivo = New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, t.AnoLectivo)
            ' Student-level fields come from the first row only. If the student has more than one
            ' enrolment in the class, the first row's values are used.
            Dim idMatricula = dt.Rows(0).Try(Matricula.Columns.Pk_Matricula, 0)
            Dim noOrdem = dt.Rows(0).Try(Matricula.Columns.NumeroOrdemTurma, 0)
            Dim situacao = dt.Rows(0).Try(Matricula.Columns.Fk_SituacaoDaMatricula, 0)
            Dim dataSituacao = dt.Rows(0).Try(Matricula.Columns.DataSituacaoDaMatricula, New Date(1900, 1, 1))
            Dim idProcesso = ia.NumeroProcesso
            Dim nome = ia.Nome
            ' CEIOuNEE is set when either the Cei flag or the AlunoComNEE flag is true; missing
            ' values count as False.
            Dim ceiounee As Boolean = dt.Rows(0).Try(Matricula.Columns.Cei, False) OrElse dt.Rows(0).Try(Matricula.Columns.AlunoComNEE, False)


            Dim resultado = New AlunoAvaliar() With {
        .AlunoId = idAluno,
        .CEIOuNEE = ceiounee,
        .DataSituacao = dataSituacao,
        .Nome = nome,
        .NumOrdem = noOrdem,
        .Processo = idProcesso,
        .SituacaoId = situacao,
        .SituacaoTexto = situacoes(situacao).Abreviatura,
        .TurmaId = t.Pk_Turma,
        .AnoLetivo = t.AnoLectivo,
        .NivelId = t.Fk_Ano,
        .ProfessorId = 0,
        .MatriculaId = idMatricula
        }

            ' Year picks the implementation. For example, 2023 uses Avaliacao2021, 2025 or later
            ' uses Avaliacao2025, and years before 2021 use the base Avaliacao.
            If ano >= 2025 Then
                newAval = New Avaliacao2025()
            ElseIf ano >= 2021 Then
                newAval = New Avaliacao2021()
            Else
                newAval = New Avaliacao()
            End If


            ' One discipline entry is added per row, so a discipline that appears under two groups
            ' produces two entries.
            For Each aluno As DataRow In dt.Rows
                Dim disciplinaId = aluno.Try(Disciplina.Columns.Pk_Disciplina, 0)
                Dim disciplinaNome = aluno.Try(Disciplina.Columns.NomeExtenso)
                Dim grupoId = aluno.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim categoriaid = aluno.Try(MatrizCurricular.Columns.Categoria)
                ' Only the discipline id and group id are meaningful here; the remaining
                ' constructor arguments are zero, empty or False.
                Dim dtd = New DALDTOs.DTODisciplinasTurma(disciplinaId, 0, 0, 0, grupoId, "", "", 0, "", 0, 0, 0.0, False, String.Empty, 0, False, 0, 0.0)

                ' Absences are counted separately for periods 1, 2 and 3. Each count is limited to
                ' this enrolment and this discipline and uses that period's date range.
                Dim dtFaltasP1 = (New EnsinoSecundario.FaltasService).DaListaNumeroFaltasPorPeriodoSecundario(New List(Of Integer) From {idMatricula}, anoLetivo.P1DataInicio, anoLetivo.P1DataFim, New List(Of DALDTOs.DTODisciplinasTurma) From {dtd}, 1, idTurma, False)
                Dim dtFaltasP2 = (New EnsinoSecundario.FaltasService).DaListaNumeroFaltasPorPeriodoSecundario(New List(Of Integer) From {idMatricula}, anoLetivo.P2DataInicio, anoLetivo.P2DataFim, New List(Of DALDTOs.DTODisciplinasTurma) From {dtd}, 2, idTurma, False)
                Dim dtFaltasP3 = (New EnsinoSecundario.FaltasService).DaListaNumeroFaltasPorPeriodoSecundario(New List(Of Integer) From {idMatricula}, anoLetivo.P3DataInicio, anoLetivo.P3DataFim, New List(Of DALDTOs.DTODisciplinasTurma) From {dtd}, 3, idTurma, False)

                ' Find returns Nothing when no assessment exists for a moment, and those Nothing
                ' values are passed on to GetDisciplinaAvaliar.
                Dim avalP1 = avals.Find(Function(x) x.Disciplina = disciplinaId And x.Aluno = idAluno And x.Momento = "1")
                Dim avalP2 = avals.Find(Function(x) x.Disciplina = disciplinaId And x.Aluno = idAluno And x.Momento = "2")
                Dim avalP3 = avals.Find(Function(x) x.Disciplina = disciplinaId And x.Aluno = idAluno And x.Momento = "3")

                ' The chosen IAvaliacao combines the three assessments and absence tables into the
                ' discipline entry.
                Dim disciplinaAvaliar = newAval.GetDisciplinaAvaliar(avalP1, avalP2, avalP3, dtFaltasP1, dtFaltasP2, dtFaltasP3, idMatricula, disciplinaId, grupoId, disciplinaNome, categoriaid)

                resultado.Disciplinas.Add(disciplinaAvaliar)
            Next


            ' TurmaId, AnoLetivo and NivelId come from the class record, not the query rows, and
            ' ProfessorId stays 0.
            Return resultado

        End Function

    End Class
End Namespace
