' Reads goal and monitoring data for the student record book and turns each result into a DTO;
' nothing here writes to the database. Several queries walk the same join chain, Dominio to
' Conteudo to Descritore to AnosDescritore, to list or resolve descriptors by level, discipline,
' year or id. The configuration getters read one row per level (and sometimes per school year) and
' fall back to fixed default DTOs when no row exists. The percentage and monthly-planning methods
' first gather their rows (years of the level, or planning rows grouped per descriptor) and then
' run a second lookup for each gathered item.
Imports SubSonic
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports System.Data.SqlClient
Imports TalroZo.CadernetaDoAluno
Imports galnevex.endpoint.api


Namespace CadernetaDoAluno

    Partial Public Class CadernetaService

        ''' <summary>
        ''' Builds one DTO per distinct descriptor for the given level and disciplines, restricted
        ''' to the given school year through the AnosDescritore link.
        ''' </summary>
        Public Function FetchListOfDtoDescritoresPorNivelDisciplinas(ByVal idNivel As Integer,
                                                              ByVal idAno As Integer,
                                                              ByVal lDisciplinas As List(Of Integer)) As List(Of DtoDescritoresPorNivelDisciplina)

            Dim lDtos As New List(Of DtoDescritoresPorNivelDisciplina)
            Dim Util As New UtilService


            ' The " DISTINCT " prefix is glued onto the first column name, so the whole select
            ' list is de-duplicated. The inner join to AnosDescritore drops descriptors with no
            ' year link, and the filter on Fk_AnoNome keeps only those linked to idAno.
            Dim qr As SqlQuery = DB.Select(" DISTINCT " & Dominio.Columns.Pk_Dominio, Conteudo.Columns.Pk_Conteudo,
                                           Dominio.Columns.Fk_Disciplina & " AS PK_Disciplina",
                                           Descritore.Columns.Pk_Descritor, Descritore.DescricaoColumn.QualifiedName + " AS Descritor ") _
                                             .From(Dominio.Schema) _
                                             .InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn) _
                                             .InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn) _
                                             .InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn) _
                                             .And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
                                             .And(Dominio.Columns.Fk_Disciplina).In(lDisciplinas) _
                                             .And(AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno)
            ' Only the first table of the returned DataSet is used.
            Dim dt As DataTable = qr.ExecuteDataSet().Tables(0)

            ' For level 22 the year-filtered result is discarded and replaced by this second
            ' query. It has the same joins and filters but no year condition, so every linked
            ' descriptor of the level and disciplines is returned. The first query still runs
            ' before being overwritten.
            If idNivel = 22 Then
                Dim qr2 As SqlQuery = DB.Select(" DISTINCT " & Dominio.Columns.Pk_Dominio, Conteudo.Columns.Pk_Conteudo,
                                            Dominio.Columns.Fk_Disciplina & " AS PK_Disciplina",
                                            Descritore.Columns.Pk_Descritor, Descritore.DescricaoColumn.QualifiedName + " AS Descritor ") _
                                              .From(Dominio.Schema) _
                                              .InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn) _
                                              .InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn) _
                                              .InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn) _
                                             .And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
                                             .And(Dominio.Columns.Fk_Disciplina).In(lDisciplinas)

                dt = qr2.ExecuteDataSet().Tables(0)
            End If

            ' Rows map one to one to DTOs in the order the table returns them; an empty table
            ' yields an empty list.
            For Each dr As DataRow In dt.Rows
                ' Each value is read with Try and a fallback argument of 0, and the aliases
                ' "PK_Disciplina" and "Descritor" match the names given in the select list. The
                ' level comes from idNivel, not from the row. Pk_Dominio is passed to two
                ' consecutive parameters, and the remaining text arguments are empty strings.
                lDtos.Add(New DtoDescritoresPorNivelDisciplina(dr.Try(Descritore.Columns.Pk_Descritor, 0), idNivel,
                                                               dr.Try("PK_Disciplina", 0), dr.Try(Conteudo.Columns.Pk_Conteudo, 0),
                                                               dr.Try(Dominio.Columns.Pk_Dominio, 0), dr.Try(Dominio.Columns.Pk_Dominio, 0), "",
                                                               dr.Try("Descritor"), "", "", ""))
            Next

            Return lDtos



        End Function

        ''' <summary>
        ''' Returns the goal settings for a level and school year, with defaults when no row exists.
        ''' </summary>
        Public Function GetConfigMetasByIdNivelDeEnsinoAndYear(idNivel As Integer, year As Integer) As DtoConfiguracoesMetas
            Dim config = DB.Select().From(ConfiguracoesMeta.Schema) _
                    .Where(ConfiguracoesMeta.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
                    .And(ConfiguracoesMeta.Columns.AnoLectivo).IsEqualTo(year) _
                    .ExecuteSingle(Of ConfiguracoesMeta)()

            ' These defaults describe a level with no stored row: evaluation by goals on, scale
            ' saving off, and id 0. The requested level and year are echoed back either way.
            Dim AvaliaPorMetas As Boolean = True
            Dim saveEscala As Boolean = False
            Dim idConfigMetas As Integer = 0
            Dim idNivelEnsino As Integer = idNivel
            Dim anoLectivo As Integer = year

            If config IsNot Nothing Then
                AvaliaPorMetas = config.AvaliaPorMetas
                ' saveEscala is always the negation of AvaliaPorMetas, both for a stored row and
                ' for the defaults (True/False). For example, a row with AvaliaPorMetas = False
                ' gives saveEscala = True.
                saveEscala = Not (config.AvaliaPorMetas)
                idConfigMetas = config.Pk_CofiguracoesMetas
            End If

            Return New DtoConfiguracoesMetas(idConfigMetas, idNivelEnsino, AvaliaPorMetas, saveEscala, anoLectivo)

        End Function

        ''' <summary>
        ''' Returns the monitoring-observation settings for a level and school year, with defaults
        ''' when no row exists.
        ''' </summary>
        Public Function GetConfigObsByIdNivelDeEnsinoAndYear(idNivel As Integer, year As Integer) As DtoConfiguracoesMonitorizacao
            Dim config = DB.Select().From(ConfiguracoesObsMonitorizacao.Schema) _
                        .Where(ConfiguracoesObsMonitorizacao.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
                        .And(ConfiguracoesObsMonitorizacao.Columns.AnoLectivo).IsEqualTo(year) _
                        .ExecuteSingle(Of ConfiguracoesObsMonitorizacao)()

            ' Defaults: general observations only, with no relation to domain or content, and id
            ' 0.
            Dim OnlyGeral As Boolean = True
            Dim relacionaComDominio As Boolean = False
            Dim relacionacimaComConteudo As Boolean = False
            Dim idConfigMonitorizacao As Integer = 0
            Dim idNivelEnsino As Integer = idNivel
            Dim anoLectivo As Integer = year

            If config IsNot Nothing Then
                ' OnlyGeral is true only when neither relation flag is set. For example,
                ' RelacionaComDominio = True and RelacionaComConteudo = False give OnlyGeral =
                ' False, so the default (True, False, False) keeps the same rule.
                OnlyGeral = Not (config.RelacionaComDominio) AndAlso Not (config.RelacionaComConteudo)
                relacionaComDominio = config.RelacionaComDominio
                relacionacimaComConteudo = config.RelacionaComConteudo
                idConfigMonitorizacao = config.Pk_ConfiguracoesObsMonitorizacao
            End If

            Return New DtoConfiguracoesMonitorizacao(idConfigMonitorizacao, idNivelEnsino, OnlyGeral, anoLectivo, relacionaComDominio, relacionacimaComConteudo)
        End Function

        ''' <summary>
        ''' Returns one percentage target per school year of the level for a single discipline, in
        ''' the order FetchListOfAnosByIdNivelEnsino lists the years.
        ''' </summary>
        Public Function FetchListOfMetasPercentagensByIdAnoIdDisciplina(idDisciplina As Integer, ByVal idNivel As Integer) As List(Of DtoMetasPercentagem)

            Dim lDtos As List(Of DtoMetasPercentagem) = New List(Of DtoMetasPercentagem)

            ' Runs one database query per year. A level with three years therefore costs one year
            ' lookup plus three percentage lookups.
            For Each anos In FetchListOfAnosByIdNivelEnsino(idNivel)
                ' The match is by level, year and discipline. ExecuteSingle yields one object, or
                ' Nothing when no row matches.
                Dim metaPercentagem = DB.Select() _
                             .From(MetasPercentagen.Schema) _
                             .Where(MetasPercentagen.Columns.Fk_NivelEnsino).IsEqualTo(idNivel) _
                             .And(MetasPercentagen.Columns.Fk_Ano).IsEqualTo(anos.IdAno) _
                             .And(MetasPercentagen.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                             .ExecuteSingle(Of MetasPercentagen)()

                Dim percentagem As Integer = 0
                Dim idMetaPercentagem As Integer = 0

                ' A year with no stored target still produces a DTO, with percentage 0 and id 0.
                ' So if only the second of three years has a row, the list has three entries and
                ' two of them are zeros.
                If metaPercentagem IsNot Nothing Then
                    percentagem = metaPercentagem.Percentagem
                    idMetaPercentagem = metaPercentagem.Pk_MetaPercentagem
                Else
                    percentagem = 0
                    idMetaPercentagem = 0
                End If


                ' Level, year id and year name come from the year DTO, and the discipline comes
                ' from the argument.
                lDtos.Add(New DtoMetasPercentagem(idMetaPercentagem, anos.IdNivelEnsino, anos.IdAno, idDisciplina, percentagem, anos.NomeAno))

            Next

            Return lDtos

        End Function

        ''' <summary>
        ''' Same shape and output as the previous method, one DTO per year of the level, but with a
        ''' different lookup.
        ''' </summary>
        Public Function FetchListOfMetasPercentagensByIdAno(idDisciplina As Integer, ByVal idNivel As Integer) As List(Of DtoMetasPercentagem)

            Dim lDtos As List(Of DtoMetasPercentagem) = New List(Of DtoMetasPercentagem)


            For Each anos In FetchListOfAnosByIdNivelEnsino(idNivel)
                ' This query filters only by level and year. The row picked does not depend on
                ' idDisciplina, which is only copied into each resulting DTO.
                Dim metaPercentagem = DB.Select() _
                                .From(MetasPercentagen.Schema) _
                                .Where(MetasPercentagen.Columns.Fk_NivelEnsino).IsEqualTo(idNivel) _
                                .And(MetasPercentagen.Columns.Fk_Ano).IsEqualTo(anos.IdAno) _
                                .ExecuteSingle(Of MetasPercentagen)()

                Dim percentagem As Integer = 0
                Dim idMetaPercentagem As Integer = 0

                If metaPercentagem IsNot Nothing Then
                    percentagem = metaPercentagem.Percentagem
                    idMetaPercentagem = metaPercentagem.Pk_MetaPercentagem
                Else
                    percentagem = 0
                    idMetaPercentagem = 0
                End If


                lDtos.Add(New DtoMetasPercentagem(idMetaPercentagem, anos.IdNivelEnsino, anos.IdAno, idDisciplina, percentagem, anos.NomeAno))

            Next

            Return lDtos

        End Function

        ''' <summary>
        ''' Lists the school years of a level as DTOs holding year id, level id and designation.
        ''' </summary>
        Public Function FetchListOfAnosByIdNivelEnsino(idNivel As Integer) As List(Of DtoAnosPorNivelEnsino)
            '
            ' Get List of ANOS By Id Nivel Ensino 
            '


            Dim lDtos As List(Of DtoAnosPorNivelEnsino) = New List(Of DtoAnosPorNivelEnsino)

            ' This query goes through DALIDENT.DB rather than the DB used by the other queries
            ' here, and returns a typed collection instead of a DataTable.
            Dim anosRaw As INOVARDAL.DALIDENT.NomeAnoEscolarCollection = DALIDENT.DB.Select() _
                                .From(DALIDENT.NomeAnoEscolar.Schema) _
                                .Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(idNivel).ExecuteAsCollection(Of DALIDENT.NomeAnoEscolarCollection)()

            ' Years come back in the order the collection holds them. A level with no years gives
            ' an empty list, so both percentage methods then return empty lists too.
            For Each row In anosRaw
                lDtos.Add(New DtoAnosPorNivelEnsino(row.Pk_NomeAnoEscolar, row.Fk_NivelEnsino, row.Designacao))
            Next
            Return lDtos

        End Function


        ''' <summary>
        ''' Maps each student id in a class to the student's name, using the class listing service.
        ''' </summary>
        Public Function GetHashMapAlunos(ByVal idTurmas As Integer) As Dictionary(Of Integer, String)
            ' Get alunos da Turma
            Dim serviceTurmas = New TurmaServiceNovoLayout()


            Dim listadetalhes = serviceTurmas.DaListaAlunosTurma(idTurmas, False)

            Dim Hashmap = New Dictionary(Of Integer, String)
            For Each aluno In listadetalhes
                ' Dictionary.Add throws if the same PK_Aluno appears twice in the listing, so the
                ' listing must not repeat a student.
                Hashmap.Add(aluno.PK_Aluno, aluno.NomeAluno)
            Next

            Return Hashmap

        End Function

        ''' <summary>
        ''' Resolves a descriptor id to its level, discipline, content and domain.
        ''' </summary>
        Public Function GetDominioConteudoNivelDisciplinaByIdDescritor(ByVal idDescritor As Integer) As DtoDescritoresPorNivelDisciplina
            ' The inner join to PlanificacaoMensal means a descriptor is found only if at least
            ' one of its year links has a monthly planning row. Otherwise the all-zero DTO below
            ' is returned.
            Dim dt As DataTable = DB.Select(" DISTINCT " & Dominio.Columns.Pk_Dominio, Conteudo.Columns.Pk_Conteudo,
                                            Descritore.Columns.Pk_Descritor,
                                            Descritore.DescricaoColumn.QualifiedName + " AS Descritor ",
                                            Dominio.Columns.Fk_NivelDeEnsino,
                                            Dominio.Columns.Fk_Disciplina
                                            ) _
                                             .From(Dominio.Schema) _
                                             .InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn) _
                                             .InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn) _
                                             .InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn) _
                                             .InnerJoin(PlanificacaoMensal.Fk_AnoDescritivoColumn, AnosDescritore.Pk_AnosDescritorColumn) _
                                             .Where(Descritore.Columns.Pk_Descritor).IsEqualTo(idDescritor) _
                                             .ExecuteDataSet() _
                                             .Tables(0)

            ' Only the first row is used. If the descriptor has several year or planning links,
            ' DISTINCT still collapses them because the selected columns do not include those
            ' links.
            If dt.Rows.Count <> 0 Then
                ' Unlike FetchListOfDtoDescritoresPorNivelDisciplinas, the sixth argument here is
                ' 0 and the descriptor text is left empty. Only the ids are filled.
                Return New DtoDescritoresPorNivelDisciplina(idDescritor, _
                                                           dt.Rows(0).Try(Dominio.Columns.Fk_NivelDeEnsino, 0), _
                                                           dt.Rows(0).Try(Dominio.Columns.Fk_Disciplina, 0), _
                                                           dt.Rows(0).Try(Conteudo.Columns.Pk_Conteudo, 0), _
                                                           dt.Rows(0).Try(Dominio.Columns.Pk_Dominio, 0), 0, "", "", "", _
                                                           "", "")

            Else
                ' The not-found result uses 0 for every id, including the descriptor id passed in.
                Return New DtoDescritoresPorNivelDisciplina(0, 0, 0, 0, 0, _
                                                           0, "", "", "", _
                                                           "", "")


            End If

        End Function

        ''' <summary>
        ''' Returns how expected results relate to a level, with a default when the level has no
        ''' row.
        ''' </summary>
        Public Function GetRealacoesResultadosMetasByNivel(ByVal idNivelDeEnsino As Integer) As DtoRelacionamentosResultadosMetas

            Dim configuracao As RelacionamentosResultado = DB.Select() _
                                            .From(RelacionamentosResultado.Schema) _
                                            .Where(RelacionamentosResultado.Columns.Fk_NivelEnsino).IsEqualTo(idNivelDeEnsino).ExecuteSingle(Of RelacionamentosResultado)()

            If configuracao Is Nothing Then
                ' Default: id 0, the requested level, 0 for Fk_Disciplinas, and SoUsaNivelDeEnsino
                ' = True, so callers treat the level as using the level only.
                Return New DtoRelacionamentosResultadosMetas(0, idNivelDeEnsino, 0, True)
            Else
                Return New DtoRelacionamentosResultadosMetas(configuracao.Pk_RelacionamentosResultados, configuracao.Fk_NivelEnsino,
                                                             configuracao.Fk_Disciplinas, configuracao.SoUsaNivelDeEnsino)
            End If

        End Function

        ''' <summary>
        ''' Returns the planning configuration of a level. With no row, planning by day and time
        ''' slot defaults to True and the id is 0.
        ''' </summary>
        Public Function GetConfPlanificacoesByNivel(ByVal idNivelDeEnsino As Integer) As DtoConfiguracoesPlanificacao


            Dim configuracao As ConfiguracoesPlanificaco = DB.Select() _
                           .From(ConfiguracoesPlanificaco.Schema) _
                           .Where(ConfiguracoesPlanificaco.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivelDeEnsino).ExecuteSingle(Of ConfiguracoesPlanificaco)()
            If configuracao Is Nothing Then
                Return New DtoConfiguracoesPlanificacao(0, idNivelDeEnsino, True)
            Else
                Return New DtoConfiguracoesPlanificacao(configuracao.Pk_ConfiguracoesPlanificacoes, configuracao.Fk_NivelDeEnsino, configuracao.PlanificaPorDiaETempo)
            End If

        End Function

        ''' <summary>
        ''' Builds, for one student, one date entry per expected result of the level, or of the
        ''' level and discipline.
        ''' </summary>
        Public Function FetchMonitorizacaoResultadosByAluno(ByVal idNivel As Integer, ByVal idAluno As Integer,
                                                           ByVal idDisciplina As Integer, ByVal anoLectivo As Integer, ByVal usaSoNivel As Boolean) As List(Of DtoResultadosEsperadosDataAluno)

            ' When usaSoNivel is False and a discipline id is given, expected results are fetched
            ' for that discipline. Otherwise, including idDisciplina = 0, they are fetched for the
            ' whole level. Both lists are for the given school year.
            Dim listaResultadosEsperados As List(Of DtoResultadosEsperadosDisciplina) = New List(Of DtoResultadosEsperadosDisciplina)
            Dim listaResultadosEsperadosPorAlunos As List(Of DtoResultadosEsperadosDataAluno) = New List(Of DtoResultadosEsperadosDataAluno)
            Dim data As DtoResultadosEsperadosDataAluno

            'Se a relacao usar nivel e disciplina entao como é que vai aceder a resultados de uma disciplina orfã?
            If usaSoNivel = False And idDisciplina <> 0 Then
                '
                'CASO TENHAM DISCIPLINAS 
                '
                'Pedir Resultados Esperados
                listaResultadosEsperados = FetchListOfDtoResultadosEsperadoByDisciplinaNivel(idNivel, idDisciplina, anoLectivo)
            Else
                '
                ' NAO TENHAM DISCIPLINAS 
                '
                'Pedir Resultados Esperados
                listaResultadosEsperados = FetchListOfDtoResultadosEsperadoByNivel(idNivel, anoLectivo)
            End If

            'List( Of ResultadosEsperados)
            For Each resultadoEsperado As DtoResultadosEsperadosDisciplina In listaResultadosEsperados ' Cada resultados Esperado tem um Dto Resultados Data Aluno 

                ' Runs one query per expected result to find the student's stored date for it.
                ' Results with no stored date still appear, carrying id 0 and an empty date.
                data = GetDatasAlunoMonitorizacao(idAluno, resultadoEsperado.IdResultadoEsperado, anoLectivo)
                ' The DTO built by GetDatasAlunoMonitorizacao has no result name, so the name is
                ' copied from the expected result here.
                data.NomeResultadoEsperado = resultadoEsperado.NomeResultado

                ' Aqui preenchemos a view Vs Ja Tem Data
                listaResultadosEsperadosPorAlunos.Add(data)
            Next

            ' Output order follows the expected-results list; if that list is empty, so is the
            ' result.
            Return listaResultadosEsperadosPorAlunos


        End Function


        ''' <summary>
        ''' Finds the date stored for a student, expected result and school year.
        ''' </summary>
        Private Function GetDatasAlunoMonitorizacao(ByVal idAluno As Integer, ByVal IdResultado As Integer, ByVal anoLectivo As Integer) As DtoResultadosEsperadosDataAluno

            Dim data As ResultadosData = DB.Select() _
                                    .From(ResultadosData.Schema) _
                                    .Where(ResultadosData.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                                    .And(ResultadosData.Columns.Fk_ResultadosEsperados).IsEqualTo(IdResultado) _
                                    .And(ResultadosData.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                    .ExecuteSingle(Of ResultadosData)()

            ' With no match, the DTO has id 0 and an empty date string, so callers can tell a
            ' missing date by id 0.
            If data Is Nothing Then
                'nao foi encontrada data 
                Return New DtoResultadosEsperadosDataAluno(0, idAluno, IdResultado, anoLectivo, "")
            Else
                Return New DtoResultadosEsperadosDataAluno(data.Pk_ResultadosDatas, idAluno, IdResultado, anoLectivo, data.Data)
            End If

        End Function

        ''' <summary>
        ''' Follows descriptor to content to domain and returns the domain's discipline id as a
        ''' scalar. No year or planning tables are joined, so unplanned descriptors resolve too.
        ''' </summary>
        Public Function GetIdDisciplinaByIdDescritor(ByVal idDescritor As Integer) As Integer

            'idDominios
            Dim idDisciplina As Integer = DB.Select(Dominio.Columns.Fk_Disciplina) _
                                   .From(Dominio.Schema) _
                                   .InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn) _
                                   .InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn) _
                                   .Where(Descritore.Columns.Pk_Descritor).IsEqualTo(idDescritor).ExecuteScalar(Of Integer)()


            Return idDisciplina
        End Function


        ''' <summary>
        ''' Groups the level's active monthly planning rows by descriptor, with optional domain and
        ''' content filters. It then attaches each descriptor's list of days for the given days and
        ''' class.
        ''' </summary>
        Public Function FetchListOfDtoPlanificacaoSemanalByNivelAndDisciplinaPeriodosComCrecheComFiltrosConteudoEDominio(ByVal idNivel As Integer,
                                                                                                          ByVal idDisciplinas As List(Of Integer),
                                                                                                          ByVal mes As List(Of Integer),
                                                                                                          ByVal listaDias As List(Of DateTime),
                                                                                                          ByVal periodo As Integer,
                                                                                                          ByVal idAnoEscolar As List(Of Integer),
                                                                                                          ByVal idDominio As Integer,
                                                                                                          ByVal idConteudo As Integer,
                                                                                                          ByVal idTurma As Integer,
                                                                                                          ByVal anoLetivo As Integer) _
                                                                       As List(Of DtoPlanificacaoSemanalNew)

            Dim Util As New UtilService

            Dim resultados As New List(Of DtoPlanificacaoSemanalNew)
            ' Keyed by descriptor id, so the several planning rows of one descriptor merge into a
            ' single DTO.
            Dim resultadosDico As New Dictionary(Of Integer, DtoPlanificacaoSemanalNew)

            ' The select is rendered to SQL text and a hand-written WHERE clause is appended.
            ' Disciplines are inlined through BuildIN, Estado and MesActivo are compared to the
            ' literal 1, and level and school year are bound as parameters. Although
            ' PlanificacaoMensal is left-joined, the MesActivo = 1 condition drops rows with no
            ' planning, since a NULL never equals 1.
            Dim query As String = DB.Select(Dominio.Columns.Pk_Dominio, Conteudo.Columns.Pk_Conteudo,
                                            Descritore.Columns.Pk_Descritor, Dominio.Columns.Fk_NivelDeEnsino,
                                            Dominio.Columns.Fk_Disciplina,
                                            Conteudo.DescricaoColumn.QualifiedName + " AS nomeConteudo",
                                            Descritore.DescricaoColumn.QualifiedName + " AS nomeDescritor",
                                            Dominio.DescricaoColumn.QualifiedName + " AS nomeDominio",
                                            AnosDescritore.Columns.Pk_AnosDescritor, PlanificacaoMensal.Columns.Mes,
                                            PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, PlanificacaoMensal.Columns.MesActivo,
                                            AnosDescritore.Columns.Pk_AnosDescritor) _
                                              .From(Dominio.Schema) _
                                              .InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn) _
                                              .InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn) _
                                              .InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn) _
                                              .LeftOuterJoin(PlanificacaoMensal.Fk_AnoDescritivoColumn, AnosDescritore.Pk_AnosDescritorColumn) _
                                              .BuildSqlStatement() _
                                              & " Where " & Dominio.Columns.Fk_Disciplina & " in " & Util.BuildIN(idDisciplinas, "") _
                                              & " AND " & Dominio.Columns.Fk_NivelDeEnsino & " = @idNivel" _
                                              & " AND " & AnosDescritore.Columns.Estado & " = " & 1 _
                                              & " AND " & PlanificacaoMensal.Columns.MesActivo & " = " & 1 _
                                              & " AND " & Dominio.Columns.AnoLectivo & " = @anoLetivo"

            ' A domain or content id of 0 means no filter, and the clause is added only when it is
            ' non-zero.
            If idDominio <> 0 Then
                query &= " AND " & Dominio.Columns.Pk_Dominio & " = @idDominio"
            End If
            If idConteudo <> 0 Then
                query &= " AND " & Conteudo.Columns.Pk_Conteudo & " = @idConteudo"
            End If
            ' All four parameters are always supplied; when a filter clause was not appended, its
            ' parameter is not referenced by the query text.
            Dim dt As DataTable _
                = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query,
                        SQL.Parameter(Of Integer)("idNivel", idNivel),
                        SQL.Parameter(Of Integer)("anoLetivo", anoLetivo),
                        SQL.Parameter(Of Integer)("idDominio", idDominio),
                        SQL.Parameter(Of Integer)("idConteudo", idConteudo))


            ' Each row is one planning month of one descriptor's year link.
            For Each dr As DataRow In dt.Rows
                Dim pk_descritor = dr.Try(Descritore.Columns.Pk_Descritor, 0)
                Dim pk_planificacao = dr.Try(PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0)

                ' Holds a one-entry map from month to planning id, for example month 9 to planning
                ' 31. It becomes the DTO's map only when this row is the first one for the
                ' descriptor.
                Dim dicio As New Dictionary(Of Integer, Integer)
                dicio(dr.Try(PlanificacaoMensal.Columns.Mes, 0)) = pk_planificacao
                ' The first row for a descriptor creates the DTO, and its planning id also becomes
                ' the DTO's Pk_PlanificacaoMesal. Later rows only add to the month map.
                If Not resultadosDico.ContainsKey(pk_descritor) Then
                    resultadosDico(pk_descritor) = New DtoPlanificacaoSemanalNew(
                        dr.Try(Dominio.Columns.Pk_Dominio, 0),
                        dr.Try(Conteudo.Columns.Pk_Conteudo, 0),
                        dr.Try(Descritore.Columns.Pk_Descritor, 0),
                        dr.Try(Dominio.Columns.Fk_NivelDeEnsino, 0),
                        dr.Try(Dominio.Columns.Fk_Disciplina, 0),
                        dr.Try("nomeDominio"),
                        dr.Try("nomeDescritor"),
                        dr.Try("nomeConteudo"),
                        dr.Try(PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0),
                        Nothing,
                        dr.Try(AnosDescritore.Columns.Pk_AnosDescritor, 0), dicio)
                Else
                    ' A later row adds its month, or overwrites it if already present. Rows (7,
                    ' month 9, plan 31) and (7, month 10, plan 32) therefore give descriptor 7 the
                    ' map {9:31, 10:32}.
                    resultadosDico(pk_descritor).DicionarioMesIDPlanificacao(dr.Try(PlanificacaoMensal.Columns.Mes, 0)) _
                        = pk_planificacao
                End If
            Next

            ' The day lists are built only after all rows are grouped, so
            ' GetListOfPlanifcacaoSemanal is called once per descriptor with its complete month
            ' map.
            For Each kp As KeyValuePair(Of Integer, DtoPlanificacaoSemanalNew) In resultadosDico
                Dim o As DtoPlanificacaoSemanalNew = kp.Value
                o.ListaDias = GetListOfPlanifcacaoSemanal(o.DicionarioMesIDPlanificacao, listaDias, idTurma)
            Next

            Return resultadosDico.Values.ToList


        End Function

    End Class
End Namespace
