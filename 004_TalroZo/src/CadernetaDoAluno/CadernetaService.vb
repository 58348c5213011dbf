' Reads lesson-record reference data for the student record book: evaluations, timetable subjects,
' curricular subjects, domains, contents, descriptors and expected results. Each method builds one
' SubSonic query and, for the list methods, maps every returned row or entity into a DTO. Three
' queries append hand-written WHERE clauses to a SubSonic-built SELECT and run it through SQL.Q
' with named parameters on a chosen provider. The domain and content list methods also call
' GetNumberOfConteudosByIdDominio or GetNumberOfDescritoresByIdConteudo once per item, so each
' child count costs one further call per row. No state is shared between calls.
Imports System.Linq
Imports InovarDal
Imports MilaLia.Core
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_.UtilService
Imports SubSonic.Sugar
Imports SubSonic
Imports InovarDal.SubSonicHelper.ConnString

Namespace CadernetaDoAluno
    Partial Public Class CadernetaService

        ''' <summary>
        ''' The inner joins produce rows only when the evaluation has items and monitoring records
        ''' are joined to those items by the item key; the scalar is read from the first column of
        ''' the first such row and converted to Boolean.
        ''' </summary>
        Public Shared Function CanRemoveAvaliacao(idAvaliacao As Integer) As Boolean
            Return DB.Select.From(Avaliaco.Schema) _
                .InnerJoin(ItemsAvaliacao.Fk_AvaliacaoColumn, Avaliaco.Pk_AvaliacaoColumn) _
                .InnerJoin(MonitorizacaoDium.Fk_AvaliacaoColumn, ItemsAvaliacao.Pk_ItemAvaliacaoColumn) _
                .Where(Avaliaco.Columns.Pk_Avaliacao).IsEqualTo(idAvaliacao) _
                .ExecuteScalar(Of Boolean)()
        End Function

        ''' <summary>
        ''' Returns the distinct (discipline id, optional-subject group id) pairs scheduled for a
        ''' class on a given day at a given start time, read through the Ident provider.
        ''' </summary>
        Public Function FetchDisciplinasCadernetaHoriario(idTurma As Integer, data As Date, horaInicio As String) As List(Of Tuple(Of Integer, Integer))
            Dim _joinService = New TalroZo.GLOBAL_.UtilService()
            ' The "distinct " prefix sits on the first selected column, so the distinct applies to
            ' the whole pair. Both bounds of the between clause use the same @data parameter, and
            ' data.Date drops the time part before it is bound.
            Dim result = SQL.Q(
                SubsonicProviderHelpers.Ident,
                DALIDENT.DB.Select("distinct " + DALIDENT.Horario.Columns.Fk_Disciplina, DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar).From(DALIDENT.Horario.Schema).BuildSqlStatement + " Where " + _joinService.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "data", "data") + " And " + DALIDENT.Horario.Columns.HoraInicio + " = @horaInicio And " + DALIDENT.Horario.Columns.Fk_Turma + " = @idTurma",
                SQL.Parameter("data", data.Date),
                SQL.Parameter("horaInicio", horaInicio),
                SQL.Parameter("idTurma", idTurma))
            Dim d As New List(Of Tuple(Of Integer, Integer))
            For Each row As DataRow In result.Rows
                ' A missing or null column value yields the default 0 passed to Try, so a
                ' timetable slot with no option group becomes (disciplineId, 0).
                d.Add(Tuple.Create(row.Try(DALIDENT.Horario.Columns.Fk_Disciplina, 0), row.Try(DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar, 0)))
            Next
            Return d
        End Function
        Public Function TemDominios(idNivel As Integer, anoLetivo As Integer) As Boolean
            ' Counts the domains defined for the teaching level in the given school year.
            Dim qtdDom As Integer = DB.Select(" Count ( " & Dominio.Columns.Pk_Dominio & " ) ").From(Dominio.Schema) _
                .Where(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).And(Dominio.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteScalar(Of Integer)()
            ' Only zero counts as "no domains"; any positive count returns True.
            Return qtdDom <> 0
        End Function
        ''' <summary>
        ''' Counts descriptors by walking descriptor to content to domain, then filtering on the
        ''' domain's discipline and level. No school-year filter is applied, so descriptors from
        ''' every year are included.
        ''' </summary>
        Public Shared Function GetNumOfDescritoresByNivelAndDisciplina(idDisciplina As Integer, idNivelDeEnsino As Integer) As Integer
            Dim qtdDesc As Integer = DB.Select(" Count(*) ").From(Descritore.Schema) _
                .InnerJoin(Conteudo.Pk_ConteudoColumn, Descritore.Fk_ConteudoColumn) _
                .InnerJoin(Dominio.Pk_DominioColumn, Conteudo.Fk_DominioColumn) _
                .Where(Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                .And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivelDeEnsino) _
                .ExecuteScalar(Of Integer)()
            Return qtdDesc

        End Function

        Public Function FetchListOfDtoDisciplinasByNivelDeEnsinoCurso(anoLectivo As Integer, idCurso As Integer) As List(Of DtoDisciplinasPorNivelEnsino)
            ' Lists the active subjects in one course's curricular matrix, for courses where
            ' CursoOficial is 0. The year test keeps a course whose start year is at or before
            ' anoLectivo and whose end year is 0 (open-ended) or at or after it: a course running
            ' 2019 to 0 is kept for 2023, while one running 2015 to 2020 is not.
            Dim query = DB.Select(Disciplina.Columns.Pk_Disciplina, MatrizCurricular.Columns.Fk_Disciplina, Disciplina.Columns.NomeExtenso, Disciplina.Columns.Sigla, Curso.Columns.Fk_NivelEnsino).From(Curso.Schema) _
                .InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).BuildSqlStatement() + " WHERE " + MatrizCurricular.Columns.DisciplinaActiva + " =  1  AND " + Curso.Columns.Pk_Curso + " = @idCurso AND " + Curso.Columns.CursoOficial + " = 0 AND " + Curso.Columns.AnoLectivoInicio + " <= @anoLectivo AND (" + Curso.Columns.AnoLectivoFim + " = 0 OR " + Curso.Columns.AnoLectivoFim + " >= @anoLectivo) ORDER BY " + MatrizCurricular.Columns.Ordem + " ASC "
            ' The query goes through the Basico provider. Rows come back in matrix Ordem order,
            ' and that order is preserved in the list.
            Dim dt = SQL.Q(SubsonicProviderHelpers.Basico, query, SQL.Parameter("idCurso", idCurso), SQL.Parameter("anoLectivo", anoLectivo))
            Dim lst = New List(Of DtoDisciplinasPorNivelEnsino)
            For Each row As DataRow In dt.Rows
                ' The DTO takes the discipline primary key and the course's teaching level; names
                ' are read with Try and no default value.
                lst.Add(New DtoDisciplinasPorNivelEnsino(row.Try(Disciplina.Columns.Pk_Disciplina, 0), row.Try(Curso.Columns.Fk_NivelEnsino, 0), row.Try(Disciplina.Columns.NomeExtenso), row.Try(Disciplina.Columns.Sigla)))
            Next
            Return lst
        End Function

        ''' <summary>
        ''' Applies the same filters as FetchListOfDtoDisciplinasByNivelDeEnsinoCurso, but selects
        ''' every matching course of a teaching level instead of a single course. There is no
        ''' distinct, so a subject that appears in several courses of the level is returned once per
        ''' course.
        ''' </summary>
        Public Function FetchListOfDtoDisciplinasByNivelDeEnsino(idNivelEnsino As Integer, anoLectivo As Integer) As List(Of DtoDisciplinasPorNivelEnsino)

            Dim query = DB.Select(Disciplina.Columns.Pk_Disciplina, MatrizCurricular.Columns.Fk_Disciplina, Disciplina.Columns.NomeExtenso, Disciplina.Columns.Sigla, Curso.Columns.Fk_NivelEnsino).From(Curso.Schema) _
                .InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).BuildSqlStatement() + " WHERE " + Curso.Columns.Fk_NivelEnsino + " = @idNivelEnsino AND " + MatrizCurricular.Columns.DisciplinaActiva + " =  1  AND " + Curso.Columns.CursoOficial + " = 0 AND " + Curso.Columns.AnoLectivoInicio + " <= @anoLectivo AND (" + Curso.Columns.AnoLectivoFim + " = 0 OR " + Curso.Columns.AnoLectivoFim + " >= @anoLectivo) ORDER BY " + MatrizCurricular.Columns.Ordem + " ASC "
            Dim dt = SQL.Q(SubsonicProviderHelpers.Basico, query, SQL.Parameter("idNivelEnsino", idNivelEnsino), SQL.Parameter("anoLectivo", anoLectivo))
            Dim lstD = New List(Of DtoDisciplinasPorNivelEnsino)
            For Each row As DataRow In dt.Rows
                lstD.Add(New DtoDisciplinasPorNivelEnsino(row.Try(Disciplina.Columns.Pk_Disciplina, 0), row.Try(Curso.Columns.Fk_NivelEnsino, 0), row.Try(Disciplina.Columns.NomeExtenso), row.Try(Disciplina.Columns.Sigla)))
            Next
            Return lstD

        End Function

        Public Function FetchListOfDtoDominiosByDisciplinaNivel(idNivel As Integer, idDisciplina As Integer, anoLectivo As Integer) As List(Of DtoDominiosPorDisciplinasNivelEnsino)
            ' Domains for one discipline and level, restricted to the given school year.
            Dim dt = DB.Select.From(Dominio.schema).Where(Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).And(Dominio.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).ExecuteAsCollection(Of DominioCollection)()

            ' For level 22 the query is run again without the year filter, and the year-filtered
            ' result is discarded, so domains from every year are returned.
            If idNivel = 22 Then
                dt = DB.Select.From(Dominio.schema).Where(Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).ExecuteAsCollection(Of DominioCollection)()
            End If
            Dim lst = New List(Of DtoDominiosPorDisciplinasNivelEnsino)
            For Each v In dt
                ' Each domain triggers a separate content count, so n domains cost n + 1 or n + 2
                ' calls.
                lst.Add(New DtoDominiosPorDisciplinasNivelEnsino(v.Pk_Dominio, v.Descricao, v.Fk_Disciplina, v.Fk_NivelDeEnsino, GetNumberOfConteudosByIdDominio(v.Pk_Dominio)))
            Next
            Return lst
        End Function
        ''' <summary>
        ''' Same as FetchListOfDtoDominiosByDisciplinaNivel, but never filters by school year,
        ''' whatever the level.
        ''' </summary>
        Public Function FetchListOfDtoDominiosByDisciplinaNivelSemAno(idNivel As Integer, idDisciplina As Integer) As List(Of DtoDominiosPorDisciplinasNivelEnsino)
            Dim dt = DB.Select.From(Dominio.schema).Where(Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).ExecuteAsCollection(Of DominioCollection)()
            Dim lst = New List(Of DtoDominiosPorDisciplinasNivelEnsino)
            For Each v In dt
                lst.Add(New DtoDominiosPorDisciplinasNivelEnsino(v.Pk_Dominio, v.Descricao, v.Fk_Disciplina, v.Fk_NivelDeEnsino, GetNumberOfConteudosByIdDominio(v.Pk_Dominio)))
            Next
            Return lst
        End Function
        ''' <summary>
        ''' Filters on discipline and level only; anoLectivo does not take part in the query. Each
        ''' DTO also carries the domain's minimum and maximum ages.
        ''' </summary>
        Public Function FetchListOfDtoDominiosByDisciplinaNivelCreche(idNivel As Integer, idDisciplina As Integer, anoLectivo As Integer) As List(Of DtoDominiosPorDisciplinasNivelEnsinoCreche)
            Dim dt = DB.Select.From(Dominio.schema).Where(Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).ExecuteAsCollection(Of DominioCollection)()
            Dim lst = New List(Of DtoDominiosPorDisciplinasNivelEnsinoCreche)
            For Each v In dt
                lst.Add(New DtoDominiosPorDisciplinasNivelEnsinoCreche(v.Pk_Dominio, v.Descricao, v.Fk_Disciplina, v.Fk_NivelDeEnsino, GetNumberOfConteudosByIdDominio(v.Pk_Dominio), v.IdadeMinima, v.IdadeMaxima))
            Next
            Return lst
        End Function
        ''' <summary>
        ''' List-of-disciplines form of FetchListOfDtoDominiosByDisciplinaNivel: the discipline test
        ''' becomes an IN over LIdDisciplina.
        ''' </summary>
        Public Function FetchListOfDtoDominiosByLDisciplinaNivel(idNivel As Integer,
                                                                  LIdDisciplina As List(Of Integer),
                                                                  anoLectivo As Integer) As List(Of DtoDominiosPorDisciplinasNivelEnsino)
            Dim dt = DB.Select.From(Dominio.schema) _
                 .Where(Dominio.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                 .And(Dominio.Columns.Fk_Disciplina).In(LIdDisciplina) _
                 .And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
                 .ExecuteAsCollection(Of DominioCollection)()
            ' As in the single-discipline version, level 22 replaces the year-filtered result with
            ' an all-years query over the same disciplines.
            If idNivel = 22 Then
                dt = DB.Select.From(Dominio.schema) _
                     .Where(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
                     .And(Dominio.Columns.Fk_Disciplina).In(LIdDisciplina) _
                     .ExecuteAsCollection(Of DominioCollection)()
            End If
            Dim lst = New List(Of DtoDominiosPorDisciplinasNivelEnsino)
            For Each v In dt
                lst.Add(New DtoDominiosPorDisciplinasNivelEnsino(v.Pk_Dominio, v.Descricao, v.Fk_Disciplina, v.Fk_NivelDeEnsino, GetNumberOfConteudosByIdDominio(v.Pk_Dominio)))
            Next
            Return lst
        End Function
        ''' <summary>
        ''' Matches the first query of FetchListOfDtoDominiosByLDisciplinaNivel but has no level-22
        ''' branch, so the year filter applies at every level.
        ''' </summary>
        Public Function FetchListOfDtoDominiosByDisciplinasProfessorNivel(idNivel As Integer, idDisciplina As List(Of Integer), anoLectivo As Integer) As List(Of DtoDominiosPorDisciplinasNivelEnsino)
            Dim dt = DB.Select.From(Dominio.schema).Where(Dominio.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Dominio.Columns.Fk_Disciplina).In(idDisciplina).And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).ExecuteAsCollection(Of DominioCollection)()
            Dim lst = New List(Of DtoDominiosPorDisciplinasNivelEnsino)
            For Each v In dt
                lst.Add(New DtoDominiosPorDisciplinasNivelEnsino(v.Pk_Dominio, v.Descricao, v.Fk_Disciplina, v.Fk_NivelDeEnsino, GetNumberOfConteudosByIdDominio(v.Pk_Dominio)))
            Next
            Return lst
        End Function

        Public Function FetchListOfDtoResultadosEsperadoByDisciplinaNivel(idNivel As Integer, idDisciplina As Integer, anoLectivo As Integer) As List(Of DtoResultadosEsperadosDisciplina)
            ' Expected results for a discipline and level; anoLectivo is not used in the filter.
            ' No child count is computed, so this costs a single query.
            Dim dt = DB.Select.From(ResultadosEsperado.schema).Where(ResultadosEsperado.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).And(ResultadosEsperado.Columns.Fk_NivelEnsino).IsEqualTo(idNivel).ExecuteAsCollection(Of ResultadosEsperadoCollection)()
            Dim lst = New List(Of DtoResultadosEsperadosDisciplina)
            For Each v In dt
                lst.Add(New DtoResultadosEsperadosDisciplina(v.Pk_ResultadoEsperado, v.Descricao, v.Fk_Disciplina, v.Fk_NivelEnsino))
            Next
            Return lst
        End Function

        Public Function FetchListOfDtoResultadosEsperadoByNivel(idNivel As Integer, anoLectivo As Integer) As List(Of DtoResultadosEsperadosDisciplina)
            ' Returns every expected result of the level across all disciplines; anoLectivo is not
            ' used in the filter.
            Dim dt = DB.Select.From(ResultadosEsperado.schema).Where(ResultadosEsperado.Columns.Fk_NivelEnsino).IsEqualTo(idNivel).ExecuteAsCollection(Of ResultadosEsperadoCollection)()
            Dim lst = New List(Of DtoResultadosEsperadosDisciplina)
            For Each v In dt
                lst.Add(New DtoResultadosEsperadosDisciplina(v.Pk_ResultadoEsperado, v.Descricao, v.Fk_Disciplina, v.Fk_NivelEnsino))
            Next
            Return lst
        End Function
        ''' <summary>
        ''' Contents of one domain, each paired with its descriptor count through one extra call per
        ''' content.
        ''' </summary>
        Public Function FetchListOfDtoConteudosByDominio(idDominio As Integer) As List(Of DtoConteudosPorDominio)
            Dim dt = DB.Select.From(Conteudo.schema).Where(Conteudo.Columns.Fk_Dominio).IsEqualTo(idDominio).ExecuteAsCollection(Of ConteudoCollection)()
            Dim lst = New List(Of DtoConteudosPorDominio)
            For Each v In dt
                lst.Add(New DtoConteudosPorDominio(v.Pk_Conteudo, v.Descricao, v.Fk_Dominio, GetNumberOfDescritoresByIdConteudo(v.Pk_Conteudo)))
            Next
            Return lst
        End Function

        ''' <summary>
        ''' Joins content to its domain so it can filter on the domain's discipline (IN over the
        ''' list) and level. No year filter is applied, and the results come from every domain that
        ''' matches.
        ''' </summary>
        Public Function FetchListOfDtoConteudos(idDiciplinas As List(Of Integer), idNivelEnsino As Integer) As List(Of DtoConteudosPorDominio)
            Dim dt = DB.Select.From(Conteudo.schema) _
                .InnerJoin(Dominio.Pk_DominioColumn, Conteudo.Fk_DominioColumn) _
                .Where(Dominio.Columns.Fk_Disciplina).In(idDiciplinas) _
                .And(Dominio.Columns.Fk_NivelDeEnsino) _
                .IsEqualTo(idNivelEnsino) _
                .ExecuteAsCollection(Of ConteudoCollection)()
            Dim lst = New List(Of DtoConteudosPorDominio)
            For Each v In dt
                lst.Add(New DtoConteudosPorDominio(v.Pk_Conteudo, v.Descricao, v.Fk_Dominio, GetNumberOfDescritoresByIdConteudo(v.Pk_Conteudo)))
            Next
            Return lst
        End Function
        ''' <summary>
        ''' Single-discipline form of FetchListOfDtoConteudos: the one id is passed to In, which
        ''' matches like an equality test.
        ''' </summary>
        Public Function FetchListOfDtoConteudosByDisciplina(idDisciplina As Integer, idNivelEnsino As Integer) As List(Of DtoConteudosPorDominio)
            Dim dt = DB.Select.From(Conteudo.schema) _
                 .InnerJoin(Dominio.Pk_DominioColumn, Conteudo.Fk_DominioColumn) _
                 .Where(Dominio.Columns.Fk_Disciplina).In(idDisciplina) _
                 .And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivelEnsino) _
                 .ExecuteAsCollection(Of ConteudoCollection)()
            Dim lst = New List(Of DtoConteudosPorDominio)
            For Each v In dt
                ' One descriptor-count call is made per content row, as in
                ' FetchListOfDtoConteudosByDominio.
                lst.Add(New DtoConteudosPorDominio(v.Pk_Conteudo, v.Descricao, v.Fk_Dominio, GetNumberOfDescritoresByIdConteudo(v.Pk_Conteudo)))
            Next
            Return lst
        End Function

    End Class
End Namespace
