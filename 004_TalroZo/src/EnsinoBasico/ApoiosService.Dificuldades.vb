' Turns support-record rows into DTOs for proposal and report lists, loads difficulty categories
' with their difficulties for a discipline, course and school year, copies categories and
' difficulties forward into a new school year, and answers two yes/no checks. Both DTO builders
' follow one pattern: they collect the distinct student and year ids, look up identities and year
' names once, and then drop rows whose lookups fail. The migration finds or creates each
' target-year category before re-pointing difficulties, so every category key exists before the
' single batch save at the end.
Imports InovarDal
Imports SubSonic
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
Partial Public Class ApoiosService

    ''' <summary>
    ''' Returns SQL text with no WHERE clause and runs nothing. The MatrizCurricular join is
    ''' appended as raw text after BuildSqlStatement and carries two conditions: the curricular
    ''' matrix key, and the matrix discipline equal to the ficha's own discipline, so enrolments in
    ''' other disciplines add no rows. The selected Fk_Curso column comes from that appended join.
    ''' </summary>
    Private Function DaQueryBaseParaFazerDtoProposta() As String
        ' DISTINCT is prefixed to the first column. The left join on OfertaProfessor can yield one
        ' row per teacher of a shift, and because none of its columns are selected, DISTINCT
        ' collapses those copies. The school column is aliased as idEscola.
        Return DB.Select(
            " DISTINCT " & FichaApoio.Columns.Pk_FichaApoio,
            FichaApoio.Columns.Fk_Aluno,
            FichaApoio.Columns.PropostoEm,
            FichaApoio.Columns.AvaliadoEm,
            FichaApoio.Columns.TerminadoEm,
            FichaApoio.Columns.AceiteEm,
            FichaApoio.Columns.IniciadoEm,
            Disciplina.Columns.Pk_Disciplina,
            Turma.Columns.Fk_Ano,
            Disciplina.Columns.NomeExtenso,
            Turma.Columns.Pk_Turma,
            FichaApoio.Columns.Grupo,
            TipoApoio.Columns.Pk_TipoApoio,
            MatrizCurricular.Columns.Fk_Curso,
            Turma.Fk_EscolaColumn.QualifiedName & " AS idEscola",
            Turma.Columns.Designacao).From(FichaApoio.Schema).
           InnerJoin(Matricula.Fk_AlunoColumn, FichaApoio.Fk_AlunoColumn).
           InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
           InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
           InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
           LeftOuterJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
           InnerJoin(Disciplina.Pk_DisciplinaColumn, FichaApoio.Fk_DisciplinaColumn).
           InnerJoin(TipoApoio.Pk_TipoApoioColumn, FichaApoio.Fk_TipoApoioColumn).
           InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).BuildSqlStatement() &
        " INNER JOIN " & Tables.MatrizCurricular &
        " ON " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular &
        " AND " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & "=" & FichaApoio.Fk_DisciplinaColumn.QualifiedName
    End Function

    ''' <summary>
    ''' Builds proposal DTOs from rows shaped like the base query. Distinct student and year ids are
    ''' gathered first, so identities and year names come from one lookup each instead of one per
    ''' row. The output keeps the table's row order.
    ''' </summary>
    Private Function FazerDtoProposta(tabela As DataTable) As List(Of dtoAlunosPropostaApoio)

        Dim retorno = New List(Of dtoAlunosPropostaApoio)
        Dim alunos = DataTables.Distinct(Of Integer)(tabela, FichaApoio.Columns.Fk_Aluno)
        Dim anosEscolares = DataTables.Distinct(Of Integer)(tabela, Turma.Columns.Fk_Ano)

        Dim identAlunosDictionary = UtilService.DaIdentAlunos(alunos)
        Dim dboNomeAnosEscolaresDictionary = UtilService.HashNomeAnoEscolar(anosEscolares)

        For Each row As DataRow In tabela.Rows

            Dim idDisciplina As Integer = DataRows.Try(row, Disciplina.Columns.Pk_Disciplina, 0)
            Dim idAluno As Integer = DataRows.Try(row, FichaApoio.Columns.Fk_Aluno, 0)
            Dim anoEscolarDoAluno As Integer = DataRows.Try(row, Turma.Columns.Fk_Ano, 0)

            ' Rows whose year or student is missing from the lookups are dropped silently, so the
            ' result can be shorter than the table. For example, a row with no Fk_Ano falls back
            ' to 0 and is kept only if year 0 has a name.
            If Not dboNomeAnosEscolaresDictionary.ContainsKey(anoEscolarDoAluno) OrElse Not identAlunosDictionary.ContainsKey(idAluno) Then
                Continue For
            End If

            Dim nomeAnoEscolar = dboNomeAnosEscolaresDictionary(anoEscolarDoAluno)
            Dim identAluno = identAlunosDictionary(idAluno)

            Dim propostoEm As DateTime? = DataRows.Try(Of DateTime?)(row, FichaApoio.Columns.PropostoEm, Nothing)
            Dim avaliadoEm As DateTime? = DataRows.Try(Of DateTime?)(row, FichaApoio.Columns.AvaliadoEm, Nothing)
            Dim aceiteEm As DateTime? = DataRows.Try(Of DateTime?)(row, FichaApoio.Columns.AceiteEm, Nothing)
            Dim iniciadoEm As DateTime? = DataRows.Try(Of DateTime?)(row, FichaApoio.Columns.IniciadoEm, Nothing)
            Dim TerminadoEm As DateTime? = DataRows.Try(Of DateTime?)(row, FichaApoio.Columns.TerminadoEm, Nothing)

            ' The constructor arguments are positional, so any change to the DTO's parameter order
            ' must be mirrored here. Missing text columns become "" and missing keys become 0.
            retorno.Add(New dtoAlunosPropostaApoio(nomeAnoEscolar.NomeAbreviadoParaTurma, identAluno.Nome, DataRows.Try(Of String)(row, Disciplina.Columns.NomeExtenso, ""), DataRows.Try(Of String)(row, Turma.Columns.Designacao, ""), propostoEm, avaliadoEm, aceiteEm, DataRows.Try(row, FichaApoio.Columns.Pk_FichaApoio, 0), idDisciplina, DataRows.Try(row, FichaApoio.Columns.Fk_Aluno, 0), DataRows.Try(row, Turma.Columns.Pk_Turma, 0), DataRows.Try(row, MatrizCurricular.Columns.Fk_Curso, 0), anoEscolarDoAluno, DataRows.Try(Of String)(row, FichaApoio.Columns.Grupo, ""), DataRows.Try(row, TipoApoio.Columns.Pk_TipoApoio, 0), iniciadoEm, TerminadoEm, identAluno.NumeroProcesso))
        Next

        Return retorno

    End Function
    ''' <summary>
    ''' Builds one report DTO per ficha. The joined rows can repeat a ficha once per matching
    ''' enrolment line, and listaTabela holds the ids already emitted.
    ''' </summary>
    Private Function FazerDtosRelatorios(tabela As DataTable) As List(Of dtoAlunosRelatorios)

        Dim retorno = New List(Of dtoAlunosRelatorios)
        Dim alunos = DataTables.Distinct(Of Integer)(tabela, FichaApoio.Columns.Fk_Aluno)
        Dim anosEscolares = DataTables.Distinct(Of Integer)(tabela, Turma.Columns.Fk_Ano)

        Dim identAlunosDictionary = UtilService.DaIdentAlunos(alunos)
        Dim dboNomeAnosEscolaresDictionary = UtilService.HashNomeAnoEscolar(anosEscolares)
        Dim listaTabela As New List(Of Integer)
        For Each row As DataRow In tabela.Rows
            Dim idFichaApoio As Integer = DataRows.Try(row, FichaApoio.Columns.Pk_FichaApoio, 0)
            ' List.Contains scans linearly, so the cost grows with the square of the number of
            ' distinct fichas.
            If listaTabela.Contains(idFichaApoio) = True Then
                Continue For
            End If

            Dim nomeExtensoDisciplina = row(Disciplina.Columns.NomeExtenso)
            Dim idAluno As Integer = DataRows.Try(row, FichaApoio.Columns.Fk_Aluno, 0)
            Dim anoEscolarDoAluno As Integer = DataRows.Try(row, Turma.Columns.Fk_Ano, 0)

            If Not dboNomeAnosEscolaresDictionary.ContainsKey(anoEscolarDoAluno) OrElse Not identAlunosDictionary.ContainsKey(idAluno) Then
                Continue For
            End If


            Dim nomeAnoEscolar = dboNomeAnosEscolaresDictionary(anoEscolarDoAluno)
            Dim identAluno = identAlunosDictionary(idAluno)

            retorno.Add(New dtoAlunosRelatorios(nomeAnoEscolar.NomeAbreviadoParaTurma, identAluno.Nome, DataRows.Try(Of String)(row, Disciplina.Columns.NomeExtenso, ""), DataRows.Try(row, Turma.Columns.Pk_Turma, 0), DataRows.Try(Of String)(row, Turma.Columns.Designacao, ""), idFichaApoio, idAluno, DataRows.Try(Of String)(row, FichaApoio.Columns.Grupo, ""), DataRows.Try(Of DateTime?)(row, FichaApoio.Columns.IniciadoEm, Nothing), DataRows.Try(Of DateTime?)(row, FichaApoio.Columns.TerminadoEm, Nothing)))
            ' An id is recorded only after its DTO is added. A ficha whose first row fails the
            ' lookups can therefore still come from a later row, and the first row that passes
            ' wins. For example, rows for ficha 7 in turma A and then turma B, both passing,
            ' produce only the A entry.
            listaTabela.Add(idFichaApoio)
        Next

        Return retorno

    End Function


    ''' <summary>
    ''' Loads the categories for a discipline, course and year, leaving out the one described
    ''' exactly "Outras". Each category's difficulties come from a separate
    ''' DaDificuldadesDaCategoria query, so N categories cost N+1 queries plus the Disciplina load.
    ''' NomeReduzido is read once and shared by every DTO.
    ''' </summary>
    Public Function CarregarCategoriasDificuldadesPorDisciplina(
                                                               idDisciplina As Integer,
                                                               idCurso As Integer, anoLectivo As Integer) As List(Of DtoCategoriasDificuldadesDisciplinaCurso)
        Dim lista As List(Of DtoCategoriasDificuldadesDisciplinaCurso) = New List(Of DtoCategoriasDificuldadesDisciplinaCurso)
        Dim disciplinaRegisto As Disciplina = New Disciplina(idDisciplina)
        Dim nomeDisciplina As String = disciplinaRegisto.NomeReduzido


        Dim tabela = DB.Select(CategoriasDificuldade.Columns.Pk_CategoriaDificuldade, CategoriasDificuldade.Columns.Descricao, CategoriasDificuldade.Columns.Fk_Disciplina, CategoriasDificuldade.Columns.AnoLectivo) _
         .From(CategoriasDificuldade.Schema) _
         .Where(CategoriasDificuldade.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
         .And(CategoriasDificuldade.Columns.Fk_Curso).IsEqualTo(idCurso) _
         .And(CategoriasDificuldade.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
         .And(CategoriasDificuldade.Columns.Descricao).IsNotEqualTo("Outras") _
         .ExecuteDataSet().Tables(0)

        For Each row As DataRow In tabela.Rows
            Dim idCategoria As Integer = DataRows.Try(row, CategoriasDificuldade.Columns.Pk_CategoriaDificuldade, 0)
            Dim descricaoCategoria As String = DataRows.Try(row, CategoriasDificuldade.Columns.Descricao)

            ' The idCurso parameter equals the row's course because of the filter. The category
            ' key is read twice from the row.
            lista.Add(New DtoCategoriasDificuldadesDisciplinaCurso(idCategoria, descricaoCategoria, DataRows.Try(row, CategoriasDificuldade.Columns.Fk_Disciplina, 0), idCurso, nomeDisciplina, DaDificuldadesDaCategoria(DataRows.Try(row, CategoriasDificuldade.Columns.Pk_CategoriaDificuldade, 0))))

        Next


        Return lista
    End Function
    ''' <summary>
    ''' Matches on the exact description, year, course and discipline. When several rows match,
    ''' ExecuteScalar takes the first row's value. MigraDificuldades uses this to test whether a
    ''' category already exists in the target year.
    ''' </summary>
    Public Function DaIDCategoria(categoria As String, anoLetivo As Integer, fkCurso As Integer, fkDisciplina As Integer) As Integer
        Dim resultado As Integer = DB.Select(CategoriasDificuldade.Columns.Pk_CategoriaDificuldade) _
                             .From(CategoriasDificuldade.Schema) _
                             .Where(CategoriasDificuldade.Columns.Descricao).IsEqualTo(categoria) _
                             .And(CategoriasDificuldade.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                             .And(CategoriasDificuldade.Columns.Fk_Curso).IsEqualTo(fkCurso) _
                             .And(CategoriasDificuldade.Columns.Fk_Disciplina).IsEqualTo(fkDisciplina) _
                             .ExecuteScalar(Of Integer)()

        Return resultado
    End Function
    ''' <summary>
    ''' Copies categories and difficulties into anoLetivoAtual. Each tuple pairs a previous-year
    ''' category key (Item1) with a key in Item2 that is matched against Pk_Dificuldade. The method
    ''' returns True whenever it finishes, and an empty list returns True before any query runs.
    ''' </summary>
    Public Function MigraDificuldades(categoriasDificuldadeAnoLetivoAnterior As List(Of Tuple(Of Int32, Int32)), anoLetivoAtual As Int32, user As String, ip As String) As Boolean
        If Not categoriasDificuldadeAnoLetivoAnterior.HasItems() Then
            Return True
        End If

        Dim sb = UtilService.BuildBySubSonic(user, ip, 50)
        Dim u = New GLOBAL_.UtilService

        Dim tabelaRecordsCategorias As DataTable = DB.Select(CategoriasDificuldade.Columns.Descricao, CategoriasDificuldade.Columns.Fk_Curso, CategoriasDificuldade.Columns.Fk_Disciplina, CategoriasDificuldade.Columns.Pk_CategoriaDificuldade) _
                                                     .From(CategoriasDificuldade.Schema) _
                                                     .Where(CategoriasDificuldade.Columns.Pk_CategoriaDificuldade) _
                                                     .In(categoriasDificuldadeAnoLetivoAnterior.Select(Function(x) x.Item1)).ExecuteDataSet().Tables(0)

        Dim old As New DificuldadeCollection
        ' Difficulty keys are sent in groups of 2000 so each IN list stays bounded. The category
        ' query above sends all Item1 values in a single IN.
        For Each pks In u.GetSplittedList(categoriasDificuldadeAnoLetivoAnterior.Select(Function(x) x.Item2), 2000)
            old.AddRange(DB.SelectAllColumnsFrom(Of Dificuldade).Where(Dificuldade.Columns.Pk_Dificuldade).In(pks).ExecuteAsCollection(Of DificuldadeCollection))
        Next

        Dim nova As New DificuldadeCollection
        For Each row As DataRow In tabelaRecordsCategorias.Rows
            Dim descricao As String = DataRows.Try(Of String)(row, CategoriasDificuldade.Columns.Descricao, "")
            Dim pkAno As Integer = DataRows.Try(row, CategoriasDificuldade.Columns.Pk_CategoriaDificuldade, 0)
            Dim fkCurso As Integer = DataRows.Try(row, CategoriasDificuldade.Columns.Fk_Curso, 0)
            Dim fkDisciplina As Integer = DataRows.Try(row, CategoriasDificuldade.Columns.Fk_Disciplina, 0)

            ' The target-year category is looked up by description, course and discipline. If the
            ' loaded record IsNew, no such category exists. The previous-year record is then
            ' reloaded and given the new year, and MarkNew makes Save insert it as a new row
            ' rather than update the original. Its key after Save is what the difficulties below
            ' are pointed at.
            Dim categoriaAtual As New CategoriasDificuldade(DaIDCategoria(descricao, anoLetivoAtual, fkCurso, fkDisciplina))
            If categoriaAtual.IsNew Then
                categoriaAtual = New CategoriasDificuldade(pkAno)
                categoriaAtual.AnoLectivo = anoLetivoAtual
                categoriaAtual.MarkNew()
                categoriaAtual.Save(sb)
            End If


            ' For example, with tuples (10,100), (10,101) and (11,200), the row for category 10
            ' re-points difficulties 100 and 101 to category 10's target-year key, while 200 waits
            ' for category 11's row. Keys not found in old are skipped.
            For Each item In categoriasDificuldadeAnoLetivoAnterior.Where(Function(p) p.Item1 = pkAno)
                Dim idCategoriaAnterior As Integer = item.Item2

                Dim dific = old.FirstOrDefault(Function(d) d.Pk_Dificuldade = idCategoriaAnterior)
                If dific Is Nothing Then
                    Continue For
                End If

                dific.Fk_CategoriaDificuldade = categoriaAtual.Pk_CategoriaDificuldade
                ' MarkNew makes BatchSave insert a copy under the new category, leaving the
                ' previous-year difficulty row unchanged.
                dific.MarkNew()
                nova.Add(dific)
            Next
        Next

        ' All difficulty inserts go in one batch, after every category they reference has a key.
        ' The categories were saved one at a time above as they were created.
        nova.BatchSave(sb)

        Return True
    End Function

    ''' <summary>
    ''' Returns the difficulties whose category key matches, mapping missing columns to 0 or "".
    ''' </summary>
    Public Function DaDificuldadesDaCategoria(idCategoriaDificuldade As Integer) As List(Of DtoDificuldadesCursos)
        Dim lista As List(Of DtoDificuldadesCursos) = New List(Of DtoDificuldadesCursos)
        Dim tabela = DB.Select(Dificuldade.Columns.Pk_Dificuldade, Dificuldade.Columns.Descricao, Dificuldade.Columns.Fk_CategoriaDificuldade) _
                  .From(Dificuldade.Schema) _
                  .Where(Dificuldade.Columns.Fk_CategoriaDificuldade).IsEqualTo(idCategoriaDificuldade) _
                  .ExecuteDataSet().Tables(0)

        For Each row As DataRow In tabela.Rows
            lista.Add(New DtoDificuldadesCursos(DataRows.Try(row, Dificuldade.Columns.Pk_Dificuldade, 0), DataRows.Try(Of String)(row, Dificuldade.Columns.Descricao, ""), DataRows.Try(row, Dificuldade.Columns.Fk_CategoriaDificuldade, 0)))
        Next

        Return lista
    End Function


    ''' <summary>
    ''' Zero ids return False without a query. Otherwise the answer is the first value of the row
    ''' matching both the ficha key and Fk_ProfessorApoio, converted to Boolean.
    ''' </summary>
    Public Function verificaSeProfessorApoio(idFicha As Integer, idProfessor As Integer) As Boolean
        If (idFicha = 0 OrElse idProfessor = 0) Then Return False

        Dim professorNestaFicha = DB.Select() _
            .From(FichaApoio.Schema) _
            .Where(FichaApoio.Columns.Pk_FichaApoio).IsEqualTo(idFicha) _
            .And(FichaApoio.Columns.Fk_ProfessorApoio).IsEqualTo(idProfessor) _
            .ExecuteScalar(Of Boolean)

        Return professorNestaFicha
    End Function

    ''' <summary>
    ''' Returns True when the period is not editable (its Editavel flag is off). An id of 0 returns
    ''' False without loading anything.
    ''' </summary>
    Public Function verificaSeEpocaEstaBloqueada(idEpoca As Integer) As Boolean
        If (idEpoca = 0) Then Return False

        Dim epoca = New EpocasLectiva(idEpoca)
        Return Not epoca.Editavel
    End Function

End Class
End Namespace
