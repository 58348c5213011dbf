' Reads lesson-planning data for a class diary from the database and turns the rows into DTOs.
' Most methods use the fluent DB.Select builder with typed column constants, and two build raw SQL
' with named parameters where the builder's conditions are not used. The resource methods share
' one pattern: they load link rows that tie a lesson slot to resource keys, then look up each
' resource's description in a dictionary keyed by Pk_Recurso. The methods share no state besides
' the database and can be called in any order.
Imports System.Linq
Imports TalroZo.GLOBAL_
Imports System.Data.SqlClient
Imports System.Dynamic
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports InovarDal.Extensions.Planos
Imports InovarDal.DALENSINOBASICO
Imports ServiceStack.OrmLite
Imports ServiceStack.DataAnnotations
Imports TalroZo.DALDTOs
Namespace CadernetaDoAluno
    Partial Public Class CadernetaService

        ''' <summary>
        ''' Returns the descriptors planned for one class on one day, together with their content
        ''' and domain names. The join runs from domain to content to descriptor to year-descriptor,
        ''' then to the monthly plan and on to the weekly plan. idTempo is not used in the query and
        ''' is only copied into each DTO.
        ''' </summary>
        Function GetListDescritoresParaDia(idNivel As Integer, diaDoAno As String, idDisciplinas As List(Of Integer), periodo As Integer, idTempo As Integer, idAno As Integer, idTurma As Integer) As List(Of DtoDescritoreDiaTempo)
            Dim lstBackFinal As New List(Of DtoDescritoreDiaTempo)
            ' The month is taken from the same day string, so a row must match both the weekly day
            ' and the monthly month. For example, if CDateMinha parses diaDoAno as a date in
            ' March, numMes is 3, and only monthly plans with Mes = 3 qualify.
            Dim numMes As Integer = DatePart(DateInterval.Month, UtilService.CDateMinha(diaDoAno))

            ' DISTINCT applies to the whole selected column list, so one descriptor can still
            ' appear more than once if it is linked to several weekly or monthly plans for the
            ' day. Only active year-descriptors (Estado = 1) and active months (MesActivo = 1) for
            ' the given year name, subjects and level are kept.
            Dim dados As DataTable = DB.Select(" DISTINCT " + Dominio.Columns.Pk_Dominio _
                                                    , PlanificacaoSemanal.Columns.Pk_PlanificacaoSemanal _
                                                    , Conteudo.Columns.Pk_Conteudo _
                                                    , Descritore.Columns.Pk_Descritor _
                                                    , Dominio.Columns.Fk_NivelDeEnsino _
                                                    , Dominio.Columns.Fk_Disciplina _
                                                    , Conteudo.DescricaoColumn.QualifiedName + " AS nomeConteudo" _
                                                    , Descritore.DescricaoColumn.QualifiedName + " AS nomeDescritor" _
                                                    , Dominio.DescricaoColumn.QualifiedName + " AS nomeDominio" _
                                                    , AnosDescritore.Columns.Pk_AnosDescritor _
                                                    , PlanificacaoMensal.Columns.Mes _
                                                    , PlanificacaoMensal.Columns.Pk_PlanificacaoMesal _
                                                    , PlanificacaoMensal.Columns.MesActivo _
                                                    , AnosDescritore.Columns.Pk_AnosDescritor
                                                  ).
                                              From(Dominio.Schema).
                                              InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn).
                                              InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn).
                                              InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn).
                                              InnerJoin(PlanificacaoMensal.Fk_AnoDescritivoColumn, AnosDescritore.Pk_AnosDescritorColumn).
                                              InnerJoin(PlanificacaoSemanal.Fk_PlanificacaoMensalColumn, PlanificacaoMensal.Pk_PlanificacaoMesalColumn).
                                              Where(Dominio.Columns.Fk_Disciplina).In(idDisciplinas).
                                              And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
                                              And(AnosDescritore.Columns.Estado).IsEqualTo(1).
                                              And(PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1).
                                              And(PlanificacaoSemanal.Columns.DiaDoAno).IsEqualTo(diaDoAno).
                                              And(AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno).
                                              And(PlanificacaoMensal.Columns.Mes).IsEqualTo(numMes).
                                              And(PlanificacaoSemanal.Columns.Fk_Turma).IsEqualTo(idTurma).
                                              ExecuteDataSet().Tables(0)

            ' The second argument of row.Try is the fallback value. Integer keys missing from a
            ' row therefore become 0, and the constructor's last argument is always 0 here.
            For Each row As DataRow In dados.Rows
                Dim objTempo As DtoDescritoreDiaTempo = New DtoDescritoreDiaTempo(row.Try(Of Integer)(Descritore.Columns.Pk_Descritor, 0),
                                                                                  row.Try(Of Integer)(Dominio.Columns.Pk_Dominio, 0),
                                                                                  row.Try(Of Integer)(Conteudo.Columns.Pk_Conteudo, 0),
                                                                                  row.Try(Of String)("nomeDescritor"),
                                                                                  row.Try(Of String)("nomeDominio"),
                                                                                  row.Try(Of String)("nomeConteudo"),
                                                                                  idTempo,
                                                                                  row.Try(Of Integer)(PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0),
                                                                                  0)
                ' The weekly plan key is not a constructor parameter, so it is set on the DTO
                ' afterwards.
                objTempo.IdPlanificacaoSemanal = row.Try(Of Integer)(PlanificacaoSemanal.Columns.Pk_PlanificacaoSemanal, 0)
                lstBackFinal.Add(objTempo)
            Next
            Return lstBackFinal
        End Function

        ''' <summary>
        ''' A lesson slot is identified by its start time, end time, class and day together.
        ''' ExecuteScalar returns the first column of the first matching row, so if several rows
        ''' match only one key comes back.
        ''' </summary>
        Public Function DaPkDiasTempoLectivos(horaInicio As String, horaTermo As String, fkTurma As Integer, diaDoAno As String) As Integer
            Return DB.Select(DiasTemposLectivo.Columns.Pk_DiasTemposLectivos).From(DiasTemposLectivo.Schema) _
            .Where(DiasTemposLectivo.Columns.HoraInicio).IsEqualTo(horaInicio) _
            .And(DiasTemposLectivo.Columns.HoraTermo).IsEqualTo(horaTermo) _
            .And(DiasTemposLectivo.Columns.Fk_Turma).IsEqualTo(fkTurma) _
            .And(DiasTemposLectivo.Columns.DiaDoAno).IsEqualTo(diaDoAno).ExecuteScalar(Of Integer)
        End Function
        ''' <summary>
        ''' Finds the activities and goals row for a slot by its times, class and date. When several
        ''' rows match, only the first is used. When none match, the method returns a DTO with key
        ''' 0, the given slot values, empty activities and summary key 0, so callers can tell a new
        ''' record from a stored one by its key.
        ''' </summary>
        Public Function DaAtividadesLectivosMeta(horaInicio As String, horaTermo As String, diaDoAno As Date, idTurma As Integer) As DTOAtividadesMetas

            Dim AtividadeCol As AtividadesMetaCollection = DB.Select() _
                .From(AtividadesMeta.Schema) _
                .Where(AtividadesMeta.Columns.HoraInicio).IsEqualTo(horaInicio) _
                .And(AtividadesMeta.Columns.HoraTermo).IsEqualTo(horaTermo) _
                .And(AtividadesMeta.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .And(AtividadesMeta.Columns.DiaDoAno).IsEqualTo(diaDoAno) _
                .ExecuteAsCollection(Of AtividadesMetaCollection)()

            If AtividadeCol.Count <> 0 Then
                Return New DTOAtividadesMetas(AtividadeCol(0).Pk_AtividadesMetas, AtividadeCol(0).HoraInicio, AtividadeCol(0).HoraTermo, AtividadeCol(0).DiaDoAno, AtividadeCol(0).Fk_Turma, AtividadeCol(0).Actividades, AtividadeCol(0).Fk_Sumario)
            Else
                Return New DTOAtividadesMetas(0, horaInicio, horaTermo, diaDoAno, idTurma, "", 0)
            End If
        End Function
        ''' <summary>
        ''' Builds a map from resource key to description over the whole resource table.
        ''' Dictionary.Add throws if a Pk_Recurso value repeats.
        ''' </summary>
        Public Function DaHashMapDeRecursos() As Dictionary(Of Integer, String)
            Dim listaDeRecursos As New Dictionary(Of Integer, String)
            Dim colRecursos As RecursoCollection = DB.Select().From(Recurso.Schema).ExecuteAsCollection(Of RecursoCollection)()
            For Each recursoAct As Recurso In colRecursos
                listaDeRecursos.Add(recursoAct.Pk_Recurso, recursoAct.DescricaoRecurso)
            Next
            Return listaDeRecursos
        End Function
        ''' <summary>
        ''' Maps each resource linked to the slot pkDiaTempo to its description. A link to a
        ''' resource that is not in the full map throws KeyNotFoundException. The same resource
        ''' linked twice to one slot makes Add throw.
        ''' </summary>
        Public Function DaHashMapDeRecursosUsados(pkDiaTempo As Integer) As Dictionary(Of Integer, String)
            Dim todosRecursosMap = DaHashMapDeRecursos()
            Dim listaDeRecursos As New Dictionary(Of Integer, String)
            Dim recursoCollection As RecursosDiasTempoCollection = DB.Select().From(RecursosDiasTempo.Schema).Where(RecursosDiasTempo.Columns.Fk_DiasTemposLectivos).IsEqualTo(pkDiaTempo).ExecuteAsCollection(Of RecursosDiasTempoCollection)()
            For Each recursoAct As RecursosDiasTempo In recursoCollection
                listaDeRecursos.Add(recursoAct.Fk_Recurso, todosRecursosMap(recursoAct.Fk_Recurso))
            Next
            Return listaDeRecursos
        End Function
        ''' <summary>
        ''' Loads the slot row by its key through the entity constructor and returns only its
        ''' activities text.
        ''' </summary>
        Private Function GetActivadesText(pkDiaTempo As Integer) As String
            Dim objDiaTempo As New DiasTemposLectivo(pkDiaTempo)
            Return objDiaTempo.Actividades
        End Function
        ''' <summary>
        ''' Loads the slot by key in the same way as GetActivadesText and returns the summary
        ''' foreign key on it.
        ''' </summary>
        Private Function DaPkSumarioDoTempoSeExistir(pkDiaTempo As Integer) As Integer
            Dim objDiaTempo As New DiasTemposLectivo(pkDiaTempo)
            Return objDiaTempo.Fk_Sumario
        End Function
        ''' <summary>
        ''' Unlike DaHashMapDeRecursosUsados, this returns one DTO per link row, including the
        ''' link's own key. It also fetches only the resources that the links reference, rather than
        ''' the whole resource table.
        ''' </summary>
        Public Function DaListaRecursosTemposByIdTempoLectivoDia(IdTempoLectivoDia As Integer) As List(Of DTORecursoPlanificacao)
            Dim listaRecursos As New List(Of DTORecursoPlanificacao)
            Dim recursosDiasTempoCol As RecursosDiasTempoCollection = DB.Select().From(RecursosDiasTempo.Schema).Where(RecursosDiasTempo.Columns.Fk_DiasTemposLectivos).IsEqualTo(IdTempoLectivoDia).ExecuteAsCollection(Of RecursosDiasTempoCollection)()

            ' The referenced resource keys are made distinct so that the IN list holds each key
            ' once. The resulting dictionary then has one entry per resource, and each link row's
            ' Fk_Recurso is looked up in it.
            Dim colRecursos As RecursoCollection = DB.Select().From(Recurso.Schema).Where(Recurso.Columns.Pk_Recurso).In(recursosDiasTempoCol.Select(Function(x) x.Fk_Recurso).Distinct()).ExecuteAsCollection(Of RecursoCollection)()

            Dim recursosDict = colRecursos.ToDictionary(Function(x) x.Pk_Recurso, Function(y) y.DescricaoRecurso)

            For Each recursoDia As RecursosDiasTempo In recursosDiasTempoCol
                listaRecursos.Add(New DTORecursoPlanificacao(recursoDia.Pk_RecursosDiasTempos, recursoDia.Fk_DiasTemposLectivos, recursoDia.Fk_Recurso, recursosDict(recursoDia.Fk_Recurso)))
            Next
            Return listaRecursos
        End Function
        ''' <summary>
        ''' Returns the goal resources for a lesson slot, class and date from the
        ''' DescritorMetaTempoLetivoRecurso table.
        ''' </summary>
        Public Function DaListaRecursosTemposByIdTempoLectivoDiaMetas(tempoLectivoDia As Integer, idTurma As Integer, diaDoAno As Date) As List(Of DtoRecursoDiaMetas)
            Dim listaRecursos As New List(Of DtoRecursoDiaMetas)
            ' The WHERE clause is appended as text after the builder's SELECT * statement, and all
            ' values are passed as named parameters. CONVERT with style 105 reads the date
            ' parameter in SQL Server's dd-mm-yyyy format before comparing it with DiaDoAno.
            Dim mySql As String = DB.Select("*") _
                        .From(DescritorMetaTempoLetivoRecurso.Schema).BuildSqlStatement() _
                        + " Where " + DescritorMetaTempoLetivoRecurso.Columns.TempoLetivo + " = @tempoLectivoDia And " + DescritorMetaTempoLetivoRecurso.Columns.Fk_Turma + " = @idTurma And " & DescritorMetaTempoLetivoRecurso.Columns.DiaDoAno & " =  CONVERT(DATETIME,@diaDoAno,105) "

            Dim myDataTable As DataTable = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, mySql, MilaLia.Core.SQL.Parameter(Of Integer)("tempoLectivoDia", tempoLectivoDia), MilaLia.Core.SQL.Parameter(Of Integer)("idTurma", idTurma), MilaLia.Core.SQL.Parameter(Of Date)("diaDoAno", diaDoAno))


            For Each row As DataRow In myDataTable.Rows

                ' A missing date falls back to the current time, and the last DTO field is always
                ' an empty string here.
                listaRecursos.Add(New DtoRecursoDiaMetas(
                                  row.Try(Of Integer)(DescritorMetaTempoLetivoRecurso.Columns.Pk_DescritorMetaTempoLetivoRecurso, 0),
                                  row.Try(Of String)(DescritorMetaTempoLetivoRecurso.Columns.HoraInicio),
                                  row.Try(Of String)(DescritorMetaTempoLetivoRecurso.Columns.HoraTermo),
                                  row.Try(Of Integer)(DescritorMetaTempoLetivoRecurso.Columns.Fk_Recurso, 0),
                                  row.Try(Of Integer)(DescritorMetaTempoLetivoRecurso.Columns.Fk_Turma, 0),
                                  row.Try(Of Date)(DescritorMetaTempoLetivoRecurso.Columns.DiaDoAno, Now),
                                   ""))

            Next


            Return listaRecursos
        End Function
        ''' <summary>
        ''' Lists the resource links for every slot on the given day, joined through the slot table
        ''' on its key. There is no class filter, so slots of all classes on that day are included.
        ''' Descriptions come from the full resource map.
        ''' </summary>
        Public Function DaListaRecursosTemposByIdTempoLectivoDiarrrr(diaDoAno As String) As List(Of DTORecursoPlanificacao)
            Dim listaRecursos As New List(Of DTORecursoPlanificacao)
            Dim recursosDiasTempoCol As RecursosDiasTempoCollection = DB.Select().From(RecursosDiasTempo.Schema).InnerJoin(DiasTemposLectivo.Pk_DiasTemposLectivosColumn, RecursosDiasTempo.Fk_DiasTemposLectivosColumn) _
                .Where(DiasTemposLectivo.Columns.DiaDoAno).IsEqualTo(diaDoAno).ExecuteAsCollection(Of RecursosDiasTempoCollection)()

            Dim recursosDict = DaHashMapDeRecursos()

            For Each recursoDia As RecursosDiasTempo In recursosDiasTempoCol
                listaRecursos.Add(New DTORecursoPlanificacao(recursoDia.Pk_RecursosDiasTempos, recursoDia.Fk_DiasTemposLectivos, recursoDia.Fk_Recurso, recursosDict(recursoDia.Fk_Recurso)))
            Next
            Return listaRecursos
        End Function
        ''' <summary>
        ''' Returns every resource as a key and description pair, with no filtering.
        ''' </summary>
        Public Function DaListaDeRecursosAulas() As List(Of DtoRecursos)
            Dim listaRecursos As New List(Of DtoRecursos)
            Dim colRecursos As RecursoCollection = DB.Select().From(Recurso.Schema).ExecuteAsCollection(Of RecursoCollection)
            For Each itemColl As Recurso In colRecursos
                listaRecursos.Add(New DtoRecursos(itemColl.Pk_Recurso, itemColl.DescricaoRecurso))
            Next
            Return listaRecursos
        End Function

        ''' <summary>
        ''' Returns the evaluation categories defined for one teaching level in one academic year,
        ''' one DTO per row.
        ''' </summary>
        Public Function GetListOfAvaliacoesByNivelAndAnoLectivo(idNivel As Int32, anoLectivo As Integer) As List(Of DtoAvaliacoes)
            Dim ctBack2 = New List(Of DtoAvaliacoes)
            Dim coll = DB.Select.From(Avaliaco.Schema).
                Where(Avaliaco.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
                And(Avaliaco.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                ExecuteAsCollection(Of AvaliacoCollection)
            For Each IteColl As Avaliaco In coll
                ctBack2.Add(New DtoAvaliacoes(IteColl.Pk_Avaliacao, IteColl.Sigla, IteColl.Texto, IteColl.Fk_NivelDeEnsino, IteColl.AnoLectivo))
            Next

            Return ctBack2
        End Function
        ''' <summary>
        ''' Returns the items of one evaluation category, leaving out the category's default items.
        ''' </summary>
        Public Function GetListOfSubAvaliacoesByNivelAndAnoLectivo(idAvaliacaoCategoria As Int32) As List(Of DtoAvaliacoesSubCategorias)

            Dim service = New UtilService
            Dim ctBack2 = New List(Of DtoAvaliacoesSubCategorias)

            ' The IS NULL branch is needed because in SQL a NULL SubAvaliacaoDefault makes "<> 1"
            ' unknown rather than true. Without it, items whose flag was never set would be
            ' dropped.
            Dim q As String = DB.Select(ItemsAvaliacao.Columns.Pk_ItemAvaliacao _
                        , ItemsAvaliacao.Columns.Fk_Avaliacao _
                        , ItemsAvaliacao.Columns.Sigla _
                        , ItemsAvaliacao.Columns.Texto _
                        , ItemsAvaliacao.Columns.MostrarNaPauta) _
                        .From(ItemsAvaliacao.Schema).BuildSqlStatement() _
                        + " Where " + ItemsAvaliacao.Columns.Fk_Avaliacao + " = @idAvaliacaoCategoria " _
                        + "And (" + ItemsAvaliacao.Columns.SubAvaliacaoDefault + " <> 1  OR " + ItemsAvaliacao.Columns.SubAvaliacaoDefault + " IS NULL )"

            Dim tabelaDados As DataTable = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, q,
                            MilaLia.Core.SQL.Parameter(Of Integer)("idAvaliacaoCategoria", idAvaliacaoCategoria))

            For Each row As DataRow In tabelaDados.Rows
                Dim dto = New DtoAvaliacoesSubCategorias(
                    row.Try(Of Integer)(ItemsAvaliacao.Columns.Pk_ItemAvaliacao, 0),
                    row.Try(Of Integer)(ItemsAvaliacao.Columns.Fk_Avaliacao, 0),
                    row.Try(Of String)(ItemsAvaliacao.Columns.Sigla),
                    row.Try(Of String)(ItemsAvaliacao.Columns.Texto))
                ' The show-on-grade-sheet flag is read through UtilService.TryGetValue with False
                ' as the fallback, and is set after construction because the constructor does not
                ' take it.
                dto.aparecernapauta = service.TryGetValue(row(ItemsAvaliacao.Columns.MostrarNaPauta), False)
                ctBack2.Add(dto)
            Next

            Return ctBack2
        End Function

    End Class
End Namespace
