' Reads the curriculum tree of domains, contents, descriptors and their per-year assignments, plus
' school-year names and goals, and maps the rows into DTOs for the student record's development
' and planning views. Each method builds its own query with the DB.Select().From().Where() builder
' and keeps no state between calls, so they can be called in any order.
' FetchListOfDtoDescritivosByConteudo runs one query for the descriptors, then one more query and
' one count for each descriptor. The planning methods join Dominio to Conteudo to Descritore to
' AnosDescritore in a single query. The monthly variants then call DaListaMesesDescritores once
' per returned row.
Imports System.Linq
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports System.Collections.Generic
Namespace CadernetaDoAluno

    Partial Public Class CadernetaService

#Region " Desenvolvimento "
        ''' <summary>
        ''' Builds one DTO per descriptor of the given content, each carrying its year assignments
        ''' and the content's descriptor count; returns an empty list when the content has no
        ''' descriptors.
        ''' </summary>
        Public Function FetchListOfDtoDescritivosByConteudo(ByVal idConteudo As Integer) As List(Of DtoDescritoresPorConteudo)

            ' Only the key, content key and description columns are selected, so those are the
            ' only Descritore properties read further down.
            Dim descritores = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, _
                                DALENSINOBASICO.Descritore.Columns.Fk_Conteudo, _
                                DALENSINOBASICO.Descritore.Columns.Descricao) _
            .From(DALENSINOBASICO.Descritore.Schema) _
            .Where(DALENSINOBASICO.Descritore.Columns.Fk_Conteudo).IsEqualTo(idConteudo) _
            .ExecuteAsCollection(Of DescritoreCollection)()

            Dim lresultado As New List(Of DtoDescritoresPorConteudo)

            For Each item As DALENSINOBASICO.Descritore In descritores

                Dim sql As String = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.AnosDescritore.Schema) _
                        .Where(DALENSINOBASICO.AnosDescritore.Columns.Fk_Descritivo).IsEqualTo(item.Pk_Descritor) _
                        .BuildSqlStatement()

                ' A fresh list for each descriptor, so year assignments never leak from one
                ' descriptor into the next DTO.
                Dim ldt As New List(Of DtoAnosDescritores)

                ' One query per descriptor, with every state kept, because there is no Estado
                ' filter here, unlike the planning queries below.
                For Each d As DALENSINOBASICO.AnosDescritore In DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.AnosDescritore.Schema) _
                        .Where(DALENSINOBASICO.AnosDescritore.Columns.Fk_Descritivo).IsEqualTo(item.Pk_Descritor) _
                        .ExecuteAsCollection(Of AnosDescritoreCollection)()

                    ldt.Add(New DtoAnosDescritores(d.Pk_AnosDescritor, d.Estado, d.Fk_AnoNome, d.Fk_Descritivo))
                Next
                ' All descriptors here share the same Fk_Conteudo, so every DTO gets the same
                ' count, equal to the number of descriptors loaded above. For a content with 3
                ' descriptors the method issues 1 + 3 + 3 = 7 queries, and each DTO carries 3.
                lresultado.Add(New DtoDescritoresPorConteudo(item.Pk_Descritor, item.Descricao, item.Fk_Conteudo, ldt, GetNumberOfDescritoresByIdConteudo(item.Fk_Conteudo)))
            Next

            Return lresultado

        End Function

        ''' <summary>
        ''' Counts the Conteudo rows that point at the domain; COUNT(*) yields 0 rather than no row
        ''' when nothing matches.
        ''' </summary>
        Public Function GetNumberOfConteudosByIdDominio(ByVal idDominio As Integer) As Integer
            Return DALENSINOBASICO.DB.Select("COUNT(*)").From(DALENSINOBASICO.Conteudo.Schema) _
                                                           .Where(DALENSINOBASICO.Conteudo.Columns.Fk_Dominio).IsEqualTo(idDominio) _
                                                           .ExecuteScalar(Of Int32)()
        End Function

        ''' <summary>
        ''' Counts Descritore rows for one content with COUNT(*), so an unknown content gives 0;
        ''' FetchListOfDtoDescritivosByConteudo calls this once per descriptor.
        ''' </summary>
        Public Function GetNumberOfDescritoresByIdConteudo(ByVal idConteudo As Integer) As Integer
            Return DALENSINOBASICO.DB.Select("COUNT(*)").From(DALENSINOBASICO.Descritore.Schema) _
                                                           .Where(DALENSINOBASICO.Descritore.Columns.Fk_Conteudo).IsEqualTo(idConteudo) _
                                                           .ExecuteScalar(Of Int32)()
        End Function

        ''' <summary>
        ''' Resolves the teaching level through the parent domain, because Conteudo reaches a level
        ''' only by joining to Dominio on its Fk_Dominio.
        ''' </summary>
        Public Function CetNivelByIdConteudo(ByVal idConteudo As Integer) As Integer
            Return DALENSINOBASICO.DB.Select(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino) _
                .From(DALENSINOBASICO.Conteudo.Schema) _
                .InnerJoin(DALENSINOBASICO.Dominio.Pk_DominioColumn, DALENSINOBASICO.Conteudo.Fk_DominioColumn) _
                .Where(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo).IsEqualTo(idConteudo).ExecuteScalar(Of Int32)()
        End Function

        ''' <summary>
        ''' Lists the school-year names that belong to one teaching level, in whatever order the
        ''' database returns them, since no ordering is requested; an empty list comes back for an
        ''' unknown level.
        ''' </summary>
        Public Function FetchListOfAnosByIdNivelEnsinoy(ByVal idNivel As Integer) As List(Of DtoAnosPorNivelEnsino)
            Dim result As New List(Of DtoAnosPorNivelEnsino)
            For Each item As DALIDENT.NomeAnoEscolar In DALIDENT.DB.Select().From(DALIDENT.NomeAnoEscolar.Schema) _
                .Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(idNivel) _
                .ExecuteAsCollection(Of NomeAnoEscolarCollection)()

                result.Add(New DtoAnosPorNivelEnsino(item.Pk_NomeAnoEscolar, item.Fk_NivelEnsino, item.Designacao))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Note the parameter order, discipline first and then year. The idAno value is matched
        ''' against the Meta column Fk_NivelEnsino, and idDisciplina against Fk_Disciplina, with
        ''' both conditions required.
        ''' </summary>
        Public Function FetchListOfMetasByIdAnoIdDisciplina(ByVal idDisciplina As Integer, ByVal idAno As Integer) As List(Of DtoMetas)

            Dim result As New List(Of DtoMetas)

            For Each item As DALENSINOBASICO.Meta In DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.Meta.Schema) _
                .Where(DALENSINOBASICO.Meta.Columns.Fk_NivelEnsino).IsEqualTo(idAno) _
                .And(DALENSINOBASICO.Meta.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                .ExecuteAsCollection(Of MetaCollection)()
                result.Add(New DtoMetas(item.Pk_Meta, item.Fk_NivelEnsino, item.Fk_Disciplina, item.Descricao))
            Next

            Return result

        End Function

        ''' <summary>
        ''' Same mapping as FetchListOfMetasByIdAnoIdDisciplina, but the query filters on
        ''' Fk_NivelEnsino alone, so goals of every discipline that share that value are returned
        ''' together.
        ''' </summary>
        Public Function FetchListOfMetasByIdAno(ByVal idDisciplina As Integer, ByVal idAno As Integer) As List(Of DtoMetas)

            Dim result As New List(Of DtoMetas)

            For Each item As DALENSINOBASICO.Meta In DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.Meta.Schema) _
                .Where(DALENSINOBASICO.Meta.Columns.Fk_NivelEnsino).IsEqualTo(idAno) _
                .ExecuteAsCollection(Of MetaCollection)()
                result.Add(New DtoMetas(item.Pk_Meta, item.Fk_NivelEnsino, item.Fk_Disciplina, item.Descricao))
            Next

            Return result

        End Function

        ''' <summary>
        ''' Produces one row per active year assignment (Estado = 1) of a descriptor, for one
        ''' discipline, level, year name and school year. Because all joins are inner joins, a
        ''' domain without contents, or a descriptor without a matching assignment, yields no row at
        ''' all. A domain therefore repeats once for each of its descriptors.
        ''' </summary>
        Public Function FetchListOfDtoPlanificacaoAnualByNivelAndDisciplina(ByVal idNivel As Integer, ByVal idDisciplinas As Integer, ByVal idAno As Integer, ByVal anoLectivo As Integer) As List(Of DtoPlanificacaoAnual)

            Dim result As New List(Of DtoPlanificacaoAnual)

            ' Dominio, Conteudo and Descritore each have a Descricao column, so each is selected
            ' by its qualified name under its own alias. The row mapping below reads them back by
            ' those aliases.
            Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, DALENSINOBASICO.Descritore.Columns.Pk_Descritor, DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino, DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, _
                                            DALENSINOBASICO.Conteudo.DescricaoColumn.QualifiedName & " AS nomeConteudo", DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS nomeDescritor", DALENSINOBASICO.Dominio.DescricaoColumn.QualifiedName & " AS nomeDominio", _
                                            DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome, DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor) _
            .From(DALENSINOBASICO.Dominio.Schema) _
            .InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn) _
            .InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn) _
            .InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn) _
            .Where(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplinas) _
            .And(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
            .And(DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno) _
            .And(DALENSINOBASICO.AnosDescritore.Columns.Estado).IsEqualTo(1) _
            .And(DALENSINOBASICO.Dominio.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .ExecuteDataSet().Tables(0)
            ' DataRows.Try falls back to 0 for a missing or null integer column, so a 0 key in the
            ' DTO means the value could not be read rather than a real record. The strings are
            ' read by alias with no explicit fallback.
            For Each row As DataRow In dt.Rows
                result.Add(New DtoPlanificacaoAnual(DataRows.Try(Of Integer)(row, DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), _
                                                     DataRows.Try(Of Integer)(row, DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), _
                                                    DataRows.Try(Of Integer)(row, DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), _
                                                    DataRows.Try(Of Integer)(row, DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino, 0), _
                                                    DataRows.Try(Of Integer)(row, DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, 0), _
                                                    DataRows.Try(Of String)(row, "nomeDominio"), _
                                                    DataRows.Try(Of String)(row, "nomeDescritor"), DataRows.Try(Of String)(row, "nomeConteudo"), _
                                                     DataRows.Try(Of Integer)(row, DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor, 0)))
            Next

            ' Rows are returned in the order the query produced them; an empty list means no
            ' active assignment matched all five filters.
            Return result
        End Function

        ''' <summary>
        ''' Monthly planning for creche periods. The filters match the annual query except that
        ''' there is no school-year (AnoLectivo) condition, so domains from every school year are
        ''' included. The extra join to Disciplina supplies the discipline's full name for each row.
        ''' </summary>
        Public Function FetchListOfDtoPlanificacaoMesalByNivelAndDisciplinaPeriodosCreche(ByVal idNivel As Integer, ByVal idAno As Integer, ByVal lMeses As List(Of Integer), ByVal idDisciplina As Integer) As List(Of DtoPlanificacaoMensal)

            Dim serviceGlobal As New UtilService()

            Dim result As New List(Of DtoPlanificacaoMensal)

            Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, DALENSINOBASICO.Descritore.Columns.Pk_Descritor, DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino, DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, DALENSINOBASICO.Disciplina.Columns.NomeExtenso, _
                                            DALENSINOBASICO.Conteudo.DescricaoColumn.QualifiedName & " AS nomeConteudo", DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS nomeDescritor", DALENSINOBASICO.Dominio.DescricaoColumn.QualifiedName & " AS nomeDominio", _
                                            DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor, DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor) _
            .From(DALENSINOBASICO.Dominio.Schema) _
            .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.Dominio.Fk_DisciplinaColumn) _
            .InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn) _
            .InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn) _
            .InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn) _
            .Where(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
            .And(DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno) _
            .And(DALENSINOBASICO.AnosDescritore.Columns.Estado).IsEqualTo(1) _
            .And(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
            .ExecuteDataSet().Tables(0)
            For Each row As DataRow In dt.Rows

                ' Each row's assignment key, together with the month list, is handed to
                ' DaListaMesesDescritores, which adds one extra lookup per row. A row whose key
                ' cannot be read passes 0.
                Dim lDescritorMes As List(Of DtoMesesDescritores) = DaListaMesesDescritores(lMeses, DataRows.Try(Of Integer)(row, DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor, 0))
                ' The last argument is the caller's idAno, not a value read from the row; the
                ' query already restricts AnosDescritore.Fk_AnoNome to it.
                Dim item As DtoPlanificacaoMensal = New DtoPlanificacaoMensal(DataRows.Try(Of Integer)(row, DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), _
                                                     DataRows.Try(Of Integer)(row, DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), _
                                                    DataRows.Try(Of Integer)(row, DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), _
                                                    DataRows.Try(Of Integer)(row, DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino, 0), _
                                                    DataRows.Try(Of Integer)(row, DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, 0), _
                                                    DataRows.Try(Of String)(row, "nomeDominio"), _
                                                    DataRows.Try(Of String)(row, "nomeDescritor"), _
                                                    DataRows.Try(Of String)(row, "nomeConteudo"), _
                                                     DataRows.Try(Of Integer)(row, DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor, 0), _
                                                     lDescritorMes, DataRows.Try(Of String)(row, DALENSINOBASICO.Disciplina.Columns.NomeExtenso), idAno)

                ' Items are appended in query order, each with its own month list attached.
                result.Add(item)

            Next

            Return result

        End Function
        ''' <summary>
        ''' Same shape as the creche variant, but it also restricts Dominio.AnoLectivo to anoLetivo,
        ''' so only domains of that school year appear. The month list is passed through unchanged
        ''' to DaListaMesesDescritores for every row.
        ''' </summary>
        Public Function FetchListOfDtoPlanificacaoMesalByNivelAndDisciplinaPeriodos(ByVal idNivel As Integer, ByVal idAno As Integer, ByVal anoLetivo As Integer, ByVal lmeses As List(Of Integer), ByVal idDisciplina As Integer) As List(Of DtoPlanificacaoMensal)

            Dim serviceGlobal As New UtilService()

            Dim result As New List(Of DtoPlanificacaoMensal)

            ' Selects the assignment key once and the discipline's NomeExtenso, which the joined
            ' Disciplina table provides for the DTO's discipline name.
            Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, DALENSINOBASICO.Descritore.Columns.Pk_Descritor, DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino, DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, _
                                            DALENSINOBASICO.Conteudo.DescricaoColumn.QualifiedName & " AS nomeConteudo", DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS nomeDescritor", DALENSINOBASICO.Dominio.DescricaoColumn.QualifiedName & " AS nomeDominio", _
                                            DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor, DALENSINOBASICO.Disciplina.Columns.NomeExtenso) _
            .From(DALENSINOBASICO.Dominio.Schema) _
            .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.Dominio.Fk_DisciplinaColumn) _
            .InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn) _
            .InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn) _
            .InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn) _
            .Where(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
            .And(DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno) _
            .And(DALENSINOBASICO.AnosDescritore.Columns.Estado).IsEqualTo(1) _
            .And(DALENSINOBASICO.Dominio.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
            .And(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
            .ExecuteDataSet().Tables(0)
            For Each row As DataRow In dt.Rows

                ' Called once per returned row, so a plan with 40 active descriptor assignments
                ' triggers 40 month lookups after the main query.
                Dim lDescritorMes As List(Of DtoMesesDescritores) = DaListaMesesDescritores(lmeses, DataRows.Try(Of Integer)(row, DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor, 0))
                ' Arguments follow the same order as in the creche variant: the five keys, the
                ' three aliased names, the assignment key, the month list, the discipline name and
                ' finally the caller's idAno.
                Dim item As DtoPlanificacaoMensal = New DtoPlanificacaoMensal(DataRows.Try(Of Integer)(row, DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), _
                                                     DataRows.Try(Of Integer)(row, DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), _
                                                    DataRows.Try(Of Integer)(row, DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), _
                                                    DataRows.Try(Of Integer)(row, DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino, 0), _
                                                    DataRows.Try(Of Integer)(row, DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, 0), _
                                                    DataRows.Try(Of String)(row, "nomeDominio"), _
                                                    DataRows.Try(Of String)(row, "nomeDescritor"), DataRows.Try(Of String)(row, "nomeConteudo"), _
                                                     DataRows.Try(Of Integer)(row, DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor, 0), lDescritorMes, DataRows.Try(Of String)(row, DALENSINOBASICO.Disciplina.Columns.NomeExtenso), idAno)

                result.Add(item)

            Next

            ' An empty list comes back when no descriptor assignment is active for that level,
            ' year name, school year and discipline.
            Return result

        End Function

#End Region

    End Class

End Namespace
