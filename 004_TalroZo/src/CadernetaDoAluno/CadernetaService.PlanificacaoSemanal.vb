' Builds weekly planning views for a class. Descritores are read with their domain, content and
' monthly planning rows and grouped per descritor, each with a map from month to monthly planning
' id. Each descritor then receives one day entry per requested date, flagged when a weekly
' planning row for that class already exists on that day. In both fetch methods the grouping runs
' before the day step, because the day helpers read the map that the grouping fills. Other members
' list distinct planned months and check whether a descritor or resource is still referenced
' before removal.
Imports InovarDal.SubSonicHelper.ConnString
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace CadernetaDoAluno
Partial Public Class CadernetaService

    ''' <summary>
    ''' Returns one DTO per descritor that matches the level, disciplines, school year and requested
    ''' months, each carrying its month map and its day entries for the given dates and class.
    ''' </summary>
    Public Function FetchListOfDtoPlanificacaoSemanalByNivelAndDisciplinaPeriodosr(idNivel As Integer, idDisciplinas As List(Of Integer), mes As List(Of Integer), listaDias As List(Of Date), _
                                                                periodo As Integer, idAnoEscolar As List(Of Integer), idTurma As Integer, anoLetivo As Integer) As List(Of DtoPlanificacaoSemanalNew)

        Dim service As New TalroZo.GLOBAL_.UtilService
        Dim result As New Dictionary(Of Integer, DtoPlanificacaoSemanalNew)
        Dim planificasoesPreviasNew As New List(Of DtoPlanificacaoSemanal)
        ' Only active year-descritor links (Estado = 1) and active monthly plans (MesActivo = 1)
        ' whose month is in the requested list are kept, so a descritor appears once for each of
        ' its planned months.
        Dim rawData = DB.Select(Dominio.Columns.Pk_Dominio, Conteudo.Columns.Pk_Conteudo, Descritore.Columns.Pk_Descritor,
                                  Dominio.Columns.Fk_NivelDeEnsino, Dominio.Columns.Fk_Disciplina,
                                  Conteudo.DescricaoColumn.QualifiedName & " AS nomeConteudo",
                                  Descritore.DescricaoColumn.QualifiedName & " AS nomeDescritor",
                                  Dominio.DescricaoColumn.QualifiedName & " AS nomeDominio",
                                  AnosDescritore.Columns.Pk_AnosDescritor, PlanificacaoMensal.Columns.Mes,
                                  PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, PlanificacaoMensal.Columns.MesActivo, AnosDescritore.Columns.Pk_AnosDescritor
                                  ).From(Dominio.Schema).
             InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn).
             InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn).
             InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn).
             LeftOuterJoin(PlanificacaoMensal.Fk_AnoDescritivoColumn, AnosDescritore.Pk_AnosDescritorColumn).
            Where(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
            And(AnosDescritore.Columns.Estado).IsEqualTo(1).
            And(PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1).
             And(PlanificacaoMensal.Columns.Mes).In(mes).
            And(Dominio.Columns.AnoLectivo).IsEqualTo(anoLetivo).
            And(Dominio.Columns.Fk_Disciplina).In(idDisciplinas).ExecuteDataSet.Tables(0)

        ' Rows are grouped by descritor id. Missing values fall back to 0 through the Try
        ' defaults, so a row without a descritor id is grouped under key 0.
        For Each row As DataRow In rawData.Rows

            Dim idDescritor As Integer = row.Try(Descritore.Columns.Pk_Descritor, 0)
            Dim idplanifcacaoMensal As Integer = row.Try(PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0)
            ' A new one-entry map is built for every row, but it is kept only when this row is the
            ' first one for its descritor.
            Dim dicMesidPlanificacao As New Dictionary(Of Integer, Integer)
            dicMesidPlanificacao(row.Try(PlanificacaoMensal.Columns.Mes, 0)) = idplanifcacaoMensal
            If result.ContainsKey(idDescritor) = False Then
                ' The single monthly planning id passed here comes from the first row seen for the
                ' descritor. Later months reach the DTO only through its month map.
                result(idDescritor) = New DtoPlanificacaoSemanalNew(row.Try(Dominio.Columns.Pk_Dominio, 0),
                                       row.Try(Conteudo.Columns.Pk_Conteudo, 0),
                                       row.Try(Descritore.Columns.Pk_Descritor, 0),
                                       row.Try(Dominio.Columns.Fk_NivelDeEnsino, 0),
                                       row.Try(Dominio.Columns.Fk_Disciplina, 0),
                                       row.Try("nomeDominio"),
                                       row.Try("nomeDescritor"),
                                       row.Try("nomeConteudo"),
                                       row.Try(PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0),
                                       Nothing,
                                       row.Try(AnosDescritore.Columns.Pk_AnosDescritor, 0),
                                       dicMesidPlanificacao
                                             )
            Else
                ' Later rows add their month to the existing map, and a repeated month overwrites
                ' the earlier id. For example, rows (month 3, id 40), (month 4, id 41) and (month
                ' 3, id 45) leave {3: 45, 4: 41}.
                result(idDescritor).DicionarioMesIDPlanificacao(row.Try(PlanificacaoMensal.Columns.Mes, 0)) = idplanifcacaoMensal
            End If

        Next

        ' The day lists are filled only after every row has been grouped, so each descritor's map
        ' is complete when its days are matched.
        For Each obj In result
            obj.Value.ListaDias = Me.GetListOfPlanifcacaoSemanal(obj.Value.DicionarioMesIDPlanificacao, listaDias, idTurma)
        Next

        Return result.Values.ToList
    End Function
    ''' <summary>
    ''' Creche variant of the fetch. The months parameter does not filter here; the school years in
    ''' idAnoEscolar do, and monthly plans are kept whether or not they are active.
    ''' </summary>
    Public Function FetchListOfDtoPlanificacaoSemanalByNivelAndDisciplinaPeriodosCreche(idNivel As Integer, idDisciplinas As List(Of Integer), mes As List(Of Integer), listaDias As List(Of Date), _
                                                                periodo As Integer, idAnoEscolar As List(Of Integer), idTurma As Integer, anoLetivo As Integer) As List(Of DtoPlanificacaoSemanalNew)
        Dim service As New TalroZo.GLOBAL_.UtilService
        Dim planificasoesPreviasNew As New List(Of DtoPlanificacaoSemanal)

        Dim result As New Dictionary(Of Integer, DtoPlanificacaoSemanalNew)
        ' The inner join to PlanificacaoMensal drops descritores that have no monthly plan at all.
        Dim rawData = DB.Select(Dominio.Columns.Pk_Dominio, Conteudo.Columns.Pk_Conteudo, Descritore.Columns.Pk_Descritor,
                                 Dominio.Columns.Fk_NivelDeEnsino, Dominio.Columns.Fk_Disciplina,
                                 Conteudo.DescricaoColumn.QualifiedName & " AS nomeConteudo",
                                  Descritore.DescricaoColumn.QualifiedName & " AS nomeDescritor",
                                  Dominio.DescricaoColumn.QualifiedName & " AS nomeDominio",
                                  AnosDescritore.Columns.Pk_AnosDescritor, PlanificacaoMensal.Columns.Mes,
                                   PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, PlanificacaoMensal.Columns.MesActivo, AnosDescritore.Columns.Pk_AnosDescritor
                                 ).From(Dominio.Schema).
            InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn).
            InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn).
            InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn).
            InnerJoin(PlanificacaoMensal.Fk_AnoDescritivoColumn, AnosDescritore.Pk_AnosDescritorColumn).
            Where(Dominio.Columns.Fk_Disciplina).In(idDisciplinas).
           And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
           And(AnosDescritore.Columns.Estado).IsEqualTo(1).
            And(AnosDescritore.Columns.Fk_AnoNome).In(idAnoEscolar).
            And(Dominio.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteDataSet.Tables(0)


        For Each row As DataRow In rawData.Rows

            Dim idDescritor As Integer = row.Try(Descritore.Columns.Pk_Descritor, 0)
            Dim idplanifcacaoMensal As Integer = row.Try(PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0)
            Dim dicMesidPlanificacao As New Dictionary(Of Integer, Integer)
            dicMesidPlanificacao(row.Try(PlanificacaoMensal.Columns.Mes, 0)) = idplanifcacaoMensal
            ' Grouping follows the same rules as the non-creche fetch: the first row creates the
            ' DTO, and later rows add or overwrite month entries.
            If result.ContainsKey(idDescritor) = False Then
                result(idDescritor) = New DtoPlanificacaoSemanalNew(row.Try(Dominio.Columns.Pk_Dominio, 0),
                                       row.Try(Conteudo.Columns.Pk_Conteudo, 0),
                                       row.Try(Descritore.Columns.Pk_Descritor, 0),
                                       row.Try(Dominio.Columns.Fk_NivelDeEnsino, 0),
                                       row.Try(Dominio.Columns.Fk_Disciplina, 0),
                                       row.Try("nomeDominio"),
                                       row.Try("nomeDescritor"),
                                       row.Try("nomeConteudo"),
                                       row.Try(PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0),
                                       Nothing,
                                       row.Try(AnosDescritore.Columns.Pk_AnosDescritor, 0),
                                       dicMesidPlanificacao
                                             )
            Else
                result(idDescritor).DicionarioMesIDPlanificacao(row.Try(PlanificacaoMensal.Columns.Mes, 0)) = idplanifcacaoMensal
            End If

        Next

        For Each obj In result
            ' The creche day helper takes a single monthly planning id for every date rather than
            ' one per month.
            obj.Value.ListaDias = Me.GetListOfPlanifcacaoSemanalCreche(obj.Value.DicionarioMesIDPlanificacao, listaDias, idTurma)
        Next

        Return result.Values.ToList

    End Function

    ''' <summary>
    ''' Builds day entries for a single monthly plan. Every entry starts unchecked with id 0 and is
    ''' then flagged from the weekly rows stored for that plan and class.
    ''' </summary>
    Private Function GetListOfPlanifcacaoSemanalByIDPlanificacaoMensal(idPlanificacaoMensal As Integer, lista As List(Of DateTime), idTurma As Integer) As List(Of DtoDiasPlanificacaoSemanal)
        Dim result As New List(Of DtoDiasPlanificacaoSemanal)

        For Each Item In lista

            ' GetMesInteiroByPlanificacaoMensalId is called once per date with the same id.
            result.Add(New DtoDiasPlanificacaoSemanal(0, idPlanificacaoMensal, False,
                                                      Item.ToShortDateString,
                                                      GetMesInteiroByPlanificacaoMensalId(idPlanificacaoMensal)))

        Next

        ' Loads the weekly planning rows for this monthly plan, restricted to the class.
        Dim colecao = GalmelioDal.DALENSINOBASICO.DB.Select.From(GalmelioDal.DALENSINOBASICO.PlanificacaoSemanal.Schema).Where(GalmelioDal.DALENSINOBASICO.PlanificacaoSemanal.Columns.Fk_PlanificacaoMensal).
            IsEqualTo(idPlanificacaoMensal).And(GalmelioDal.DALENSINOBASICO.PlanificacaoSemanal.Columns.Fk_Turma).IsEqualTo(idTurma).
            ExecuteAsCollection(Of GalmelioDal.DALENSINOBASICO.PlanificacaoSemanalCollection)()

        ' Each stored row is compared with every day entry. A match flags the day and copies the
        ' stored ids; when several stored rows match one day, the last one wins. Days with no
        ' match keep Estado False and id 0.
        For Each Item In colecao
            For Each Item_ In result
                If Item_.DiaMes = Item.DiaDoAno Then
                    Item_.Estado = True
                    Item_.IdPlanificacaoMensal = Item.Fk_PlanificacaoMensal
                    Item_.IdDiasPlanificacaoSemanal = Item.Pk_PlanificacaoSemanal
                End If
            Next
        Next

        Return result

    End Function

    ''' <summary>
    ''' Day entries for creche. The id attached to each day is read from month key 0 of the map,
    ''' while the lookup of stored rows uses every id in the map.
    ''' </summary>
    Private Function GetListOfPlanifcacaoSemanalCreche(MesidPlanificacaoMensal As Dictionary(Of Integer, Integer), lista As List(Of DateTime), idTurma As Integer) As List(Of DtoDiasPlanificacaoSemanal)
        Dim result As New List(Of DtoDiasPlanificacaoSemanal)
        For Each Item In lista
            Dim idPlanPMensal As Integer
            ' If the map has no key 0, the days carry id 0 until a stored row matches them and
            ' replaces the id.
            idPlanPMensal = If(MesidPlanificacaoMensal.ContainsKey(0), MesidPlanificacaoMensal(0), 0)
            result.Add(New DtoDiasPlanificacaoSemanal(0, idPlanPMensal, False,
                                                      Item.ToShortDateString,
                                                      idPlanPMensal.ToString()))
        Next

        ' All monthly planning ids of the descritor are passed to the In filter at once, together
        ' with the class id.
        Dim colecao = GalmelioDal.DALENSINOBASICO.DB.Select.From(GalmelioDal.DALENSINOBASICO.PlanificacaoSemanal.Schema).Where(GalmelioDal.DALENSINOBASICO.PlanificacaoSemanal.Columns.Fk_PlanificacaoMensal).
            In(MesidPlanificacaoMensal.Values.ToList).And(GalmelioDal.DALENSINOBASICO.PlanificacaoSemanal.Columns.Fk_Turma).IsEqualTo(idTurma).
            ExecuteAsCollection(Of GalmelioDal.DALENSINOBASICO.PlanificacaoSemanalCollection)()

        ' Matching compares DiaMes with the stored DiaDoAno, as in the other day helpers. A
        ' matched day takes the Fk_PlanificacaoMensal of the stored row, which can differ from the
        ' id taken from key 0.
        For Each Item In colecao
            For Each Item_ In result
                If Item_.DiaMes = Item.DiaDoAno Then
                    Item_.Estado = True
                    Item_.IdPlanificacaoMensal = Item.Fk_PlanificacaoMensal
                    Item_.IdDiasPlanificacaoSemanal = Item.Pk_PlanificacaoSemanal
                End If
            Next
        Next

        Return result

    End Function

    ''' <summary>
    ''' Day entries for the non-creche path. Each date is tied to the monthly plan of its own month.
    ''' </summary>
    Private Function GetListOfPlanifcacaoSemanal(MesidPlanificacaoMensal As Dictionary(Of Integer, Integer), lista As List(Of DateTime), idTurma As Integer) As List(Of DtoDiasPlanificacaoSemanal)
        Dim result As New List(Of DtoDiasPlanificacaoSemanal)
        For Each Item In lista
            Dim idPlanPMensal As Integer
            ' The key is the calendar month of the date, so a date in March looks up key 3. A
            ' month with no plan gives 0, and that day can only be flagged by a stored row with a
            ' matching day.
            idPlanPMensal = If(MesidPlanificacaoMensal.ContainsKey(CDate(Item).Month), MesidPlanificacaoMensal(CDate(Item).Month), 0)
            result.Add(New DtoDiasPlanificacaoSemanal(0, idPlanPMensal, False,
                                                      Item.ToShortDateString,
                                                      idPlanPMensal.ToString()))
        Next

        ' One query covers the weekly rows of every monthly plan of the descritor for this class.
        Dim colecao = GalmelioDal.DALENSINOBASICO.DB.Select.From(GalmelioDal.DALENSINOBASICO.PlanificacaoSemanal.Schema).Where(GalmelioDal.DALENSINOBASICO.PlanificacaoSemanal.Columns.Fk_PlanificacaoMensal).
            In(MesidPlanificacaoMensal.Values.ToList).And(GalmelioDal.DALENSINOBASICO.PlanificacaoSemanal.Columns.Fk_Turma).IsEqualTo(idTurma).
            ExecuteAsCollection(Of GalmelioDal.DALENSINOBASICO.PlanificacaoSemanalCollection)()

        ' The nested loops cost stored rows times dates. The last matching stored row sets a day's
        ' ids.
        For Each Item In colecao
            For Each Item_ In result
                If Item_.DiaMes = Item.DiaDoAno Then
                    Item_.Estado = True
                    Item_.IdPlanificacaoMensal = Item.Fk_PlanificacaoMensal
                    Item_.IdDiasPlanificacaoSemanal = Item.Pk_PlanificacaoSemanal
                End If
            Next
        Next

        Return result

    End Function
    ''' <summary>
    ''' Returns the months that have an active monthly plan for one discipline and level, in the
    ''' order the rows come back. The school year is not filtered here.
    ''' </summary>
    Public Function GetListOfPlanificacaoSemanal(idDisplina As Integer, idNivel As Integer) As List(Of Integer)
        Dim list As New List(Of Integer)
        ' DISTINCT is written into the selected column text, so the database already returns each
        ' month once.
        Dim rawData = DB.Select(" DISTINCT " & PlanificacaoMensal.Columns.Mes).From(Dominio.Schema).
            InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn).
            InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn).
            InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn).
            InnerJoin(PlanificacaoMensal.Fk_AnoDescritivoColumn, AnosDescritore.Pk_AnosDescritorColumn).
            Where(Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisplina).
           And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
           And(PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1).
           ExecuteDataSet.Tables(0)

        For Each row As DataRow In rawData.Rows
            Dim idMes As Integer = row.Try(PlanificacaoMensal.Columns.Mes, 0)
            ' The Contains check also removes repeats that arise when several null months all
            ' become 0.
            If list.Contains(idMes) = False Then
                list.Add(idMes)
            End If
        Next

        Return list
    End Function
    ''' <summary>
    ''' True when no monthly planning row is linked to the descritor through its year-descritor
    ''' links.
    ''' </summary>
    Public Function CanRemoveDescritor(idDescritor As Integer) As Boolean

        ' The WHERE clause is appended as text after BuildSqlStatement, which works only while the
        ' built statement has no WHERE of its own. The id is passed as the @idDescritor parameter
        ' rather than concatenated into the text.
        Dim sql As String = DB.Select.From(Descritore.Schema).
                    InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn).
                    InnerJoin(PlanificacaoMensal.Fk_AnoDescritivoColumn, AnosDescritore.Pk_AnosDescritorColumn).
                    BuildSqlStatement & " Where " & Descritore.Columns.Pk_Descritor & " = @idDescritor"

        ' Q runs the statement against the Basico connection, and the returned rows are only
        ' counted.
        Dim verify As DataTable = Q(Basico, sql, Parameter("idDescritor", idDescritor))

        Return verify.Rows.Count = 0
    End Function
    ''' <summary>
    ''' Creche removal check. It blocks removal when a weekly planning row is reached through the
    ''' monthly plans, or when a daily monitoring row is reached through the creche monitoring
    ''' records.
    ''' </summary>
    Public Function CanRemoveDescritorCreche(idDescritor As Integer) As Boolean

        Dim sql As String = DB.Select.From(Descritore.Schema).
                    InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn).
                    InnerJoin(PlanificacaoMensal.Fk_AnoDescritivoColumn, AnosDescritore.Pk_AnosDescritorColumn).
                    InnerJoin(PlanificacaoSemanal.Fk_PlanificacaoMensalColumn, PlanificacaoMensal.Pk_PlanificacaoMesalColumn).
                    BuildSqlStatement & " Where " & Descritore.Columns.Pk_Descritor & " = @idDescritor"

        Dim verify As DataTable = Q(Basico, sql, Parameter("idDescritor", idDescritor))

        ' The second query runs even when the first has already found rows, because both tables
        ' are fetched before the result is combined.
        Dim sql2 As String = DB.Select.From(Descritore.Schema).
                    InnerJoin(MonitorizacaoCreche.Fk_DescritorColumn, Descritore.Pk_DescritorColumn).
                    InnerJoin(MonitorizacaoCrecheDium.Fk_MonitorizacaoCrecheColumn, MonitorizacaoCreche.Pk_MonitorizacaoCrecheColumn).
                    BuildSqlStatement & " Where " & Descritore.Columns.Pk_Descritor & " = @idDescritor"
        Dim verify2 As DataTable = Q(Basico, sql2, Parameter("idDescritor", idDescritor))
        ' Removal is allowed only when both lookups return zero rows.
        Return verify.Rows.Count = 0 AndAlso verify2.Rows.Count = 0
    End Function
    ''' <summary>
    ''' The negation of the Boolean scalar from the RecursosDiasTempo rows that reference the
    ''' resource decides removal.
    ''' </summary>
    Public Function CanRemoveRecurso(idRecurso As Integer) As Boolean
        Return Not DB.Select.From(RecursosDiasTempo.Schema).
            Where(RecursosDiasTempo.Columns.Fk_Recurso).IsEqualTo(idRecurso).ExecuteScalar(Of Boolean)
    End Function


End Class
End Namespace
