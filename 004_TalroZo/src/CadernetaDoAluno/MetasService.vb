' Reads and writes the planning of curricular goals (domains, objectives and descriptors) by month
' and by day for a school year and class, and manages the evaluation scale entries tied to them.
' Reads start from the domain–objective–descriptor joins. They then fetch the per-month rows
' (DescritorMetaMe) keyed by descriptor id and the per-day rows (DescritorMetaDium) keyed by
' descriptor-month id, adding placeholder entries with key 0 and inactive state where no row
' exists. The save methods take those DTOs back, skip placeholders that are still inactive, upsert
' the rest through SubSonic active records and write the resulting keys into the DTOs. A per-day
' row stores the key of its descriptor-month row, so a month must be saved, and its key written
' back, before its days are saved.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports SubSonic

Namespace CadernetaDoAluno

    ''' <summary>
    ''' Holds no fields; every method creates its own services and queries, so instances carry no
    ''' state between calls.
    ''' </summary>
    Public Class MetasService


        ''' <summary>
        ''' Returns one DTO per domain/objective/descriptor row of the given curricular distribution
        ''' and school year. Each DTO carries that descriptor's month-by-month planning as built by
        ''' GetMesesAtivos.
        ''' </summary>
        Public Function GetMetasPlanificacaoMensal(ByVal idDistrtibuicaoCurricular As Integer, ByVal anoLectivo As Integer) As List(Of DTODominiosObjetivosDescritoresMeses)

            Dim anolectivoService As New EnsinoBasico.AnoLectivoService
            Dim lDatasPeriodos As List(Of Date) = anolectivoService.DaDataMinimaMaximaPeriodos(New List(Of Integer) From {1, 2, 3}, anoLectivo)
            Dim lMesesPeriodo As New List(Of Integer)
            Dim mesIni As Integer = lDatasPeriodos(0).Month
            Dim mesFim As Integer = lDatasPeriodos(1).Month
            For mes = mesIni To mesFim
                lMesesPeriodo.Add(mes)
            Next

            Dim lresult As New List(Of DTODominiosObjetivosDescritoresMeses)
            ' Inner joins drop any domain without objectives and any objective without
            ' descriptors, so each row is one descriptor with its objective and domain. The three
            ' Designacao columns are aliased DesDominio, DesObjetivo and DesDescritor so they can
            ' be read apart below.
            Dim qResult = DB.Select(DominioMetum.Columns.Pk_DominioMeta, ObjectivoMetum.Columns.Pk_ObjectivoMeta,
                                    DescritorMetum.Columns.Pk_DescritorMeta,
                                    DominioMetum.DesignacaoColumn.QualifiedName & " DesDominio", ObjectivoMetum.DesignacaoColumn.QualifiedName & " DesObjetivo", DescritorMetum.DesignacaoColumn.QualifiedName & " DesDescritor", DominioMetum.Columns.Fk_DistribuicaoCurricular).From(DominioMetum.Schema).InnerJoin(ObjectivoMetum.Fk_DominioMetaColumn, DominioMetum.Pk_DominioMetaColumn).InnerJoin(DescritorMetum.Fk_ObjectivoMetaColumn, ObjectivoMetum.Pk_ObjectivoMetaColumn).Where(DominioMetum.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(DominioMetum.Columns.Fk_DistribuicaoCurricular).IsEqualTo(idDistrtibuicaoCurricular).ExecuteDataSet.Tables(0)

            ' Descriptor ids are collected from the raw table before UnNullify runs, and
            ' deduplicated so GetMesesAtivos queries each descriptor once.
            Dim lIDsDescritoresMetas As IEnumerable(Of Integer) = DataTables.Distinct(qResult, DescritorMetum.Columns.Pk_DescritorMeta).Distinct

            ' Dictionary from descriptor id to its month list; the ids looked up at the end of
            ' each DTO constructor come from these same rows.
            Dim lMesesAtivos = GetMesesAtivos(anoLectivo, lIDsDescritoresMetas)


            DataTables.UnNullify(qResult)

            For Each row As DataRow In qResult.Rows
                ' Numeric columns fall back to 0 through DataRows.Try, and the aliased
                ' designations are read by the alias names set in the query.
                Dim dominiObjetivoDescritoresdias As New DTODominiosObjetivosDescritoresMeses(DataRows.Try(row, DominioMetum.Columns.Pk_DominioMeta, 0),
                                             DataRows.Try(row, ObjectivoMetum.Columns.Pk_ObjectivoMeta, 0),
                                             DataRows.Try(row, DescritorMetum.Columns.Pk_DescritorMeta, 0),
                                             DataRows.Try(row, "DesDominio"),
                                             DataRows.Try(row, "DesObjetivo"),
                                             DataRows.Try(row, "DesDescritor"),
                                             DataRows.Try(row, DominioMetum.Columns.Fk_DistribuicaoCurricular, 0),
                                             lMesesAtivos(DataRows.Try(row, DescritorMetum.Columns.Pk_DescritorMeta, 0)))
                lresult.Add(dominiObjetivoDescritoresdias)
            Next

            Return lresult
        End Function

        ''' <summary>
        ''' Makes every timetable entry that shares a discipline show the same activity and the same
        ''' resource list. A first pass records, per discipline id, the activity of any entry whose
        ''' PK_AtividadeMeta is non-zero and the resource list of any entry that has resources;
        ''' later entries overwrite earlier ones, so the last one in list order wins. A second pass
        ''' copies those values onto every entry with a lesson of that discipline. Example: entries
        ''' A (discipline 5, activity 12) and B (discipline 5, activity 0) both end on activity 12.
        ''' Entries are changed in place and the same list is returned.
        ''' </summary>
        Private Function Sinc(l As List(Of DtoHorarioDiarioCadernetaMetas)) As List(Of DtoHorarioDiarioCadernetaMetas)

            Dim dicMetaDisc As New Dictionary(Of Integer, DTOAtividadesMetas)
            Dim dicRecursoDisc As New Dictionary(Of Integer, List(Of DtoRecursoDiaMetas))
            Dim idDisc As Integer

            For Each r As DtoHorarioDiarioCadernetaMetas In l

                For Each tempolect As DTOHorarioDatasDetalhesCaderneta In r.AulasDoTempo.DetalhesHorario


                    idDisc = tempolect.Fk_disciplina

                    ' An activity with key 0 counts as none and is never recorded, so it cannot
                    ' overwrite a real activity of the same discipline.
                    If r.Actividades.PK_AtividadeMeta <> 0 Then
                        dicMetaDisc(idDisc) = r.Actividades
                    End If

                    If r.ListaRecursosTempo.Count <> 0 Then
                        ' The list is stored by reference, so after the second pass several
                        ' entries may hold the same List instance, and a change to one entry's
                        ' resources shows in all of them.
                        dicRecursoDisc(idDisc) = r.ListaRecursosTempo
                    End If

                Next

            Next
            ' An entry with lessons of several disciplines is assigned once per discipline. The
            ' last discipline in its DetalhesHorario that has a recorded value decides the entry's
            ' final activity and resources.
            For Each r As DtoHorarioDiarioCadernetaMetas In l
                For Each tempolect As DTOHorarioDatasDetalhesCaderneta In r.AulasDoTempo.DetalhesHorario
                    idDisc = tempolect.Fk_disciplina
                    If dicMetaDisc.ContainsKey(idDisc) Then
                        r.Actividades = dicMetaDisc(idDisc)
                    End If

                    If dicRecursoDisc.ContainsKey(idDisc) Then
                        r.ListaRecursosTempo = dicRecursoDisc(idDisc)
                    End If
                Next
            Next

            Return l
        End Function
        ''' <summary>
        ''' Returns one DTO per descriptor-month row that is active (Ativo &lt;&gt; 0) for the given
        ''' distributions, school year and months touched by lDias. Each DTO also carries that row's
        ''' per-day planning for the class from GetDiasAtivosMes and its month number.
        ''' </summary>
        Public Function GetMetasPlanificacaoDiaria(ByVal lIDDistrtibuicaoCurricular As List(Of Integer), ByVal lDias As List(Of Date), ByVal anoLectivo As Integer, ByVal idTurma As Integer) As List(Of DTODominiosObjetivosDescritoresDias)
            Dim lMeses As New List(Of Integer)

            ' Months are taken from the days with repeats kept; e.g. 2 Oct, 3 Oct and 6 Nov give
            ' 10, 10, 11 for the IN list.
            For Each d As Date In lDias
                lMeses.Add(d.Month)
            Next

            Dim lresult As New List(Of DTODominiosObjetivosDescritoresDias)
            ' The SELECT and joins come from the SubSonic builder, and the WHERE clause is
            ' appended as text. The school year goes in as the parameter @anoLectivo, while the
            ' distribution ids and months are written into IN lists by BuildIN. The extra inner
            ' join to DescritorMetaMe leaves out any descriptor that has no month row in those
            ' months.
            Dim query As String = DB.Select(DominioMetum.Columns.Pk_DominioMeta, ObjectivoMetum.Columns.Pk_ObjectivoMeta,
                                    DescritorMetum.Columns.Pk_DescritorMeta,
                                    DominioMetum.DesignacaoColumn.QualifiedName & " DesDominio", ObjectivoMetum.DesignacaoColumn.QualifiedName & " DesObjetivo", DescritorMetum.DesignacaoColumn.QualifiedName & " DesDescritor", DominioMetum.Columns.Fk_DistribuicaoCurricular, DescritorMetaMe.Columns.Pk_DescritorMetaMes, DescritorMetaMe.Columns.Mes).From(DominioMetum.Schema).InnerJoin(ObjectivoMetum.Fk_DominioMetaColumn, DominioMetum.Pk_DominioMetaColumn).InnerJoin(DescritorMetum.Fk_ObjectivoMetaColumn, ObjectivoMetum.Pk_ObjectivoMetaColumn).InnerJoin(DescritorMetaMe.Fk_DescritorMetaColumn, DescritorMetum.Pk_DescritorMetaColumn).BuildSqlStatement() & " Where " & DominioMetum.Columns.AnoLectivo & " = @anoLectivo And " & DominioMetum.Columns.Fk_DistribuicaoCurricular & " IN " & GLOBAL_.UtilService.BuildIN(lIDDistrtibuicaoCurricular, "") & " And " & DescritorMetaMe.Columns.Mes & " IN " & GLOBAL_.UtilService.BuildIN(lMeses, "") & " And " & DescritorMetaMe.AtivoColumn.QualifiedName & " <> 0 "

            Dim qResult = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter(Of Integer)("anoLectivo", anoLectivo))

            ' Keys of the descriptor-month rows; their days are fetched in one go and each row's
            ' key is then looked up in ldiasAtivos.
            Dim lIDPlanificacaoDiaria As List(Of Integer) = DataTables.Distinct(qResult, DescritorMetaMe.Columns.Pk_DescritorMetaMes).ToList

            Dim ldiasAtivos = GetDiasAtivosMes(lDias, lIDPlanificacaoDiaria, idTurma)



            For Each row As DataRow In qResult.Rows

                ' The Mes column is passed last, so a descriptor planned in two of the requested
                ' months yields two DTOs, one per month.
                Dim dominiObjetivoDescritoresdias As New DTODominiosObjetivosDescritoresDias(DataRows.Try(row, DominioMetum.Columns.Pk_DominioMeta, 0),
                                             DataRows.Try(row, ObjectivoMetum.Columns.Pk_ObjectivoMeta, 0),
                                             DataRows.Try(row, DescritorMetum.Columns.Pk_DescritorMeta, 0),
                                             DataRows.Try(row, "DesDominio"),
                                             DataRows.Try(row, "DesObjetivo"),
                                             DataRows.Try(row, "DesDescritor"),
                                             DataRows.Try(row, DominioMetum.Columns.Fk_DistribuicaoCurricular, 0),
                                             ldiasAtivos(DataRows.Try(row, DescritorMetaMe.Columns.Pk_DescritorMetaMes, 0)),
                                             DataRows.Try(row, DescritorMetaMe.Columns.Mes, 0))
                lresult.Add(dominiObjetivoDescritoresdias)
            Next

            Return lresult
        End Function

        ''' <summary>
        ''' Builds, for each descriptor id, one entry per month of periods 1, 2 and 3 in period
        ''' order, marking whether a DescritorMetaMe row exists for that month and copying its key
        ''' and Ativo flag. Each period's span comes from the first two dates returned for it, and
        ''' only their month numbers are used. Example: periods running September–December,
        ''' January–March and April–June give months 9, 10, 11, 12, 1, 2, 3, 4, 5, 6, so every
        ''' descriptor gets ten entries in that order. A period whose end month number is lower than
        ''' its start month adds no months, and a month shared by two periods appears twice.
        ''' </summary>
        Private Function GetMesesAtivos(ByVal anoLetivo As Integer, ByVal idsDescritorMetas As IEnumerable(Of Integer)) As Dictionary(Of Integer, List(Of DTOPlanificacaoMesesMetas))
            Dim lDatasPeriodos1 As List(Of Date) = New EnsinoBasico.AnoLectivoService().DaDataMinimaMaximaPeriodos(New List(Of Integer) From {1}, anoLetivo)
            Dim lDatasPeriodos2 As List(Of Date) = New EnsinoBasico.AnoLectivoService().DaDataMinimaMaximaPeriodos(New List(Of Integer) From {2}, anoLetivo)
            Dim lDatasPeriodos3 As List(Of Date) = New EnsinoBasico.AnoLectivoService().DaDataMinimaMaximaPeriodos(New List(Of Integer) From {3}, anoLetivo)
            Dim lMesesPeriodo As New List(Of Integer)
            Dim mesIni As Integer = lDatasPeriodos1(0).Month
            Dim mesFim As Integer = lDatasPeriodos1(1).Month
            For mes = mesIni To mesFim
                lMesesPeriodo.Add(mes)
            Next

            mesIni = lDatasPeriodos2(0).Month
            mesFim = lDatasPeriodos2(1).Month
            For mes = mesIni To mesFim
                lMesesPeriodo.Add(mes)
            Next

            mesIni = lDatasPeriodos3(0).Month
            mesFim = lDatasPeriodos3(1).Month
            For mes = mesIni To mesFim
                lMesesPeriodo.Add(mes)
            Next

            Dim dicResultado As New Dictionary(Of Integer, List(Of DTOPlanificacaoMesesMetas))
            ' The ids are split by GetSplittedList with size 2000, and one query runs per
            ' resulting list, restricted to those descriptors and to the period months; matching
            ' then happens in memory.
            For Each lIDs As List(Of Integer) In New GLOBAL_.UtilService().GetSplittedList(Of Integer)(idsDescritorMetas, 2000)
                Dim c = DB.Select().From(DescritorMetaMe.Schema).InnerJoin(DescritorMetum.Pk_DescritorMetaColumn, DescritorMetaMe.Fk_DescritorMetaColumn).Where(DescritorMetaMe.Columns.Mes).In(lMesesPeriodo).And(DescritorMetum.Columns.Pk_DescritorMeta).In(lIDs).ExecuteAsCollection(Of DescritorMetaMeCollection)()
                For Each idDescritor In lIDs
                    Dim lMesesDescritor As New List(Of DTOPlanificacaoMesesMetas)
                    ' Deferred LINQ filter over the fetched collection, evaluated again for each
                    ' month below.
                    Dim lams = c.Where(Function(x As DescritorMetaMe) x.Fk_DescritorMeta = idDescritor)

                    For Each Mes In lMesesPeriodo
                        Dim temMes = lams.Where(Function(x As DescritorMetaMe) x.Mes = Mes)
                        ' A month with no row gets key 0 and inactive state, which the save
                        ' methods treat as nothing to store unless it is switched on. If several
                        ' rows share a month, the first one in the collection is used.
                        If (temMes.Count > 0) Then
                            Dim mesdesc As DescritorMetaMe = temMes.First
                            lMesesDescritor.Add(New DTOPlanificacaoMesesMetas(mesdesc.Pk_DescritorMetaMes, idDescritor, Mes, mesdesc.Ativo))
                        Else
                            lMesesDescritor.Add(New DTOPlanificacaoMesesMetas(0, idDescritor, Mes, False))
                        End If
                    Next
                    ' Indexer assignment rather than Add, so an id repeated in the input
                    ' overwrites its earlier list instead of throwing.
                    dicResultado(idDescritor) = lMesesDescritor
                Next
            Next


            Return dicResultado


        End Function
        ''' <summary>
        ''' Applies the same scheme one level down. For each descriptor-month id it builds one entry
        ''' per date in lDias, in the order of lDias, taken from the DescritorMetaDium rows of this
        ''' class. Rows are fetched per list returned by GetSplittedList with size 2000, filtered by
        ''' class and by DiaDoAno in the given dates, and then matched in memory by Date equality.
        ''' </summary>
        Private Function GetDiasAtivosMes(ByVal lDias As List(Of Date), ByVal idsPlanificacaoMesMetas As List(Of Integer), ByVal idTurma As Integer) As Dictionary(Of Integer, List(Of DtoDiasPlanificacaoSemanalMetas))
            Dim dicResultado As New Dictionary(Of Integer, List(Of DtoDiasPlanificacaoSemanalMetas))
            For Each lIDs As List(Of Integer) In New GLOBAL_.UtilService().GetSplittedList(Of Integer)(idsPlanificacaoMesMetas, 2000)
                Dim c = DB.Select().From(DescritorMetaDium.Schema).Where(DescritorMetaDium.Columns.Fk_DescritorMetaMes).In(lIDs).And(DescritorMetaDium.Columns.Fk_Turma).IsEqualTo(idTurma).And(DescritorMetaDium.Columns.DiaDoAno).In(lDias).ExecuteAsCollection(Of DescritorMetaDiumCollection)()

                For Each idDescritorMes In lIDs
                    Dim lDiasDescritor As New List(Of DtoDiasPlanificacaoSemanalMetas)
                    Dim lams = c.Where(Function(x As DescritorMetaDium) x.Fk_DescritorMetaMes = idDescritorMes)

                    For Each dia As Date In lDias
                        Dim temMes = lams.Where(Function(x As DescritorMetaDium) x.DiaDoAno = dia)
                        If (temMes.Count > 0) Then
                            Dim mesdesc As DescritorMetaDium = temMes.First
                            ' Day and month numbers come from the requested date itself rather
                            ' than from the stored row.
                            lDiasDescritor.Add(New DtoDiasPlanificacaoSemanalMetas(mesdesc.Pk_DescritorMetaDia, idDescritorMes, mesdesc.Ativo, dia, dia.Day, dia.Month, idTurma))
                        Else
                            ' A date with no row becomes a placeholder with key 0 and inactive
                            ' state, so the list always has one entry per requested date.
                            lDiasDescritor.Add(New DtoDiasPlanificacaoSemanalMetas(0, idDescritorMes, False, dia, dia.Day, dia.Month, idTurma))
                        End If

                    Next
                    dicResultado(idDescritorMes) = lDiasDescritor


                Next
            Next

            Return dicResultado

        End Function

        ''' <summary>
        ''' True when no active month row (Ativo &lt;&gt; 0) refers to this period id. Inactive
        ''' month rows do not block removal, and an id that nothing references also gives True.
        ''' </summary>
        Public Function CanRemoveDescritorMetaPeriodo(ByVal idDescritorMetaPeriodo As Integer) As Boolean

            Dim query As String = DB.Select().From(DescritorMetaMe.Schema).BuildSqlStatement & " Where " & DescritorMetaMe.Columns.Ativo & " <>  0  " & " And " & DescritorMetaMe.Columns.Fk_DescritorMetaPeriodo & " = @idDescritorMetaPeriodo"
            Dim qResult As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter(Of Integer)("idDescritorMetaPeriodo", idDescritorMetaPeriodo))
            Return qResult.Rows.Count = 0
        End Function

        ''' <summary>
        ''' Saves the month entries produced by GetMesesAtivos and writes the resulting keys back
        ''' into the same DTOs. A placeholder (key 0) that is still inactive is skipped and keeps
        ''' key 0, so unticked months never create rows. An existing row that is switched off is
        ''' kept and saved with Ativo False rather than deleted.
        ''' </summary>
        Public Function GravaMesesDescritoresMetas(ByVal lDescritoresMetasPeriodos As List(Of DTOPlanificacaoMesesMetas)) As List(Of DTOPlanificacaoMesesMetas)


            For Each DescritoresMetasPeriodos In lDescritoresMetasPeriodos
                If DescritoresMetasPeriodos.IDDescritoreMesMeta = 0 AndAlso Not DescritoresMetasPeriodos.Ativo Then
                    Continue For
                End If
                ' The SubSonic active-record constructor loads the row with this key. With key 0
                ' nothing is loaded, so Save inserts a new row, and Pk_DescritorMetaMes then holds
                ' the generated key.
                Dim DescritorMetaMes As New DescritorMetaMe(DescritoresMetasPeriodos.IDDescritoreMesMeta)
                DescritorMetaMes.Mes = DescritoresMetasPeriodos.Mes
                DescritorMetaMes.Fk_DescritorMeta = DescritoresMetasPeriodos.IDDescritorMeta
                DescritorMetaMes.Ativo = DescritoresMetasPeriodos.Ativo
                ' Saving only dirty records avoids an UPDATE when the stored values already match.
                If DescritorMetaMes.IsDirty Then
                    DescritorMetaMes.Save()
                End If
                DescritoresMetasPeriodos.IDDescritoreMesMeta = DescritorMetaMes.Pk_DescritorMetaMes
            Next

            Return lDescritoresMetasPeriodos


        End Function


        ''' <summary>
        ''' Switches a day row off by its key without touching its DescritorMetaTempoLetivo rows;
        ''' GravaDiasDescritoresMetas, by contrast, deletes those rows when it switches a day off.
        ''' </summary>
        Public Sub SetEstadoPlanificacaoSemanal(ByVal ID As Integer)

            Dim obj As New DescritorMetaDium(ID)
            obj.Ativo = 0
            obj.Save
        End Sub

        ''' <summary>
        ''' Saves per-day entries in place, using the same rules as the monthly save plus a
        ''' duplicate check and a cleanup step. A new entry (key 0) is skipped if it is inactive, or
        ''' if a row for the same descriptor-month, date and class already exists. In the second
        ''' case the DTO keeps key 0 rather than picking up the existing key.
        ''' </summary>
        Public Function GravaDiasDescritoresMetas(ByVal lDescritoresMetasDias As List(Of DtoDiasPlanificacaoSemanalMetas)) As List(Of DtoDiasPlanificacaoSemanalMetas)
            For Each DescritoresMetasDias In lDescritoresMetasDias
                If DescritoresMetasDias.IdDiasPlanificacaoSemanal = 0 AndAlso Not DescritoresMetasDias.Estado Then
                    Continue For
                End If
                If DescritoresMetasDias.IdDiasPlanificacaoSemanal = 0 AndAlso VerificaExisteDescritorDia(DescritoresMetasDias.IdPlanificacaoMensal, DescritoresMetasDias.DiaMes, DescritoresMetasDias.IDTurma) Then
                    Continue For
                End If
                ' DiaDoAno stores the full date, Dia stores DiaInteiro, and Ativo takes Estado
                ' directly.
                Dim DescritorMetaMes As New DescritorMetaDium(DescritoresMetasDias.IdDiasPlanificacaoSemanal)
                DescritorMetaMes.Dia = DescritoresMetasDias.DiaInteiro
                DescritorMetaMes.DiaDoAno = DescritoresMetasDias.DiaMes
                DescritorMetaMes.Fk_DescritorMetaMes = DescritoresMetasDias.IdPlanificacaoMensal
                DescritorMetaMes.Fk_Turma = DescritoresMetasDias.IDTurma
                DescritorMetaMes.Ativo = DescritoresMetasDias.Estado
                If DescritorMetaMes.IsDirty Then
                    DescritorMetaMes.Save()
                End If
                DescritoresMetasDias.IdDiasPlanificacaoSemanal = DescritorMetaMes.Pk_DescritorMetaDia
                ' This runs after the save, so the key is known even for a newly inserted row.
                ' Switching a day off removes every DescritorMetaTempoLetivo row linked to it;
                ' e.g. a day with two lesson slots that is set inactive keeps its day row with
                ' Ativo False and loses both slot rows.
                If Not DescritoresMetasDias.Estado Then
                    ActiveRecord(Of DescritorMetaTempoLetivo).Delete(DescritorMetaTempoLetivo.Columns.Fk_DescritorMetaDia, DescritoresMetasDias.IdDiasPlanificacaoSemanal)
                End If

            Next

            Return lDescritoresMetasDias


        End Function
        ''' <summary>
        ''' Single-entry version of the per-day save. It uses the same skip rules and upsert and
        ''' returns the DTO with its key, but does not delete linked DescritorMetaTempoLetivo rows
        ''' when the day is switched off.
        ''' </summary>
        Public Function GravaDiaDescritoreMeta(r As DtoDiasPlanificacaoSemanalMetas) As DtoDiasPlanificacaoSemanalMetas
            If r.IdDiasPlanificacaoSemanal = 0 AndAlso Not r.Estado Then
                Return r
            End If
            If r.IdDiasPlanificacaoSemanal = 0 AndAlso VerificaExisteDescritorDia(r.IdPlanificacaoMensal, r.DiaMes, r.IDTurma) Then
                Return r
            End If
            Dim DescritorMetaMes As New DescritorMetaDium(r.IdDiasPlanificacaoSemanal)
            DescritorMetaMes.Dia = r.DiaInteiro
            DescritorMetaMes.DiaDoAno = r.DiaMes
            DescritorMetaMes.Fk_DescritorMetaMes = r.IdPlanificacaoMensal
            DescritorMetaMes.Fk_Turma = r.IDTurma
            DescritorMetaMes.Ativo = r.Estado
            If DescritorMetaMes.IsDirty Then
                DescritorMetaMes.Save()
            End If
            r.IdDiasPlanificacaoSemanal = DescritorMetaMes.Pk_DescritorMetaDia
            Return r
        End Function

        ''' <summary>
        ''' Overload for the daily view. It passes each item's LPlanificaoDiaMeta to the per-day
        ''' overload, so keys are filled into those inner lists, and the outer list comes back in
        ''' the same order.
        ''' </summary>
        Public Function GravaDiasDescritoresMetas(ByVal lDescritoresMetasDias As List(Of DTODominiosObjetivosDescritoresDias)) As List(Of DTODominiosObjetivosDescritoresDias)
            For Each DescritoresMetasDias In lDescritoresMetasDias
                GravaDiasDescritoresMetas(DescritoresMetasDias.LPlanificaoDiaMeta)
            Next
            Return lDescritoresMetasDias
        End Function

        ''' <summary>
        ''' Looks for a month row of descriptor id in the given month; the first matching key is
        ''' read back as a Boolean.
        ''' </summary>
        Private Function VerificaExisteDescritorMes(ByVal id As Integer, ByVal mes As Integer) As Boolean
            Return DB.Select(DescritorMetaMe.Columns.Pk_DescritorMetaMes).From(DescritorMetaMe.Schema).Where(DescritorMetaMe.Columns.Fk_DescritorMeta).IsEqualTo(id).And(DescritorMetaMe.Columns.Mes).IsEqualTo(mes).ExecuteScalar(Of Boolean)()
        End Function

        ''' <summary>
        ''' Counts the descriptor's active month rows and reads the count as a Boolean, so a count
        ''' of 0 means no links.
        ''' </summary>
        Public Function DescritorComLigacoes(idDescritor As Integer) As Boolean
            Return DB.Select("Count(" & DescritorMetaMe.Columns.Pk_DescritorMetaMes & ")").From(DescritorMetaMe.Schema).Where(DescritorMetaMe.Columns.Fk_DescritorMeta).IsEqualTo(idDescritor).And(DescritorMetaMe.Columns.Ativo).IsNotEqualTo(0).ExecuteScalar(Of Boolean)()
        End Function

        ''' <summary>
        ''' Returns the distinct level ids (Fk_Nivel) of the enrolments in the class, in order of
        ''' first appearance; a class without enrolments gives an empty list.
        ''' </summary>
        Public Function GetLAnosTurma(idTurmas As Integer) As List(Of Integer)
            Dim c = DB.Select().From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(idTurmas).ExecuteAsCollection(Of MatriculaCollection)()

            Dim l As New List(Of Integer)
            For Each m As Matricula In c
                If Not l.Contains(m.Fk_Nivel) Then
                    l.Add(m.Fk_Nivel)
                End If

            Next
            Return l
        End Function
        ''' <summary>
        ''' Upserts one lesson-time slot of a planned day. Key 0 inserts a new row, otherwise the
        ''' existing row is loaded and updated. Only dirty records are saved, and the key is written
        ''' back into the DTO.
        ''' </summary>
        Public Function SavePlanificacaoTempo(ByVal d As DtoTemposPlanificacaoDiariaMetas) As DtoTemposPlanificacaoDiariaMetas
            Dim obj As New DescritorMetaTempoLetivo(d.IdTemposPlanificacaoDiaria)
            obj.Ativo = d.Estado
            obj.Fk_DescritorMetaDia = d.IdPalnificacaoDiaria
            obj.HoraInicio = d.HoraInicio
            obj.HoraTermo = d.HoraTermo
            If obj.IsDirty Then
                obj.Save()
            End If
            d.IdTemposPlanificacaoDiaria = obj.Pk_DescritorMetaTempoLetivo
            Return d
        End Function
        ''' <summary>
        ''' CONVERT with style 105 has SQL Server read the parameter as a dd-mm-yyyy date before
        ''' comparing it with DiaDoAno. The check is scoped to one descriptor-month and one class,
        ''' which is the uniqueness the day saves rely on.
        ''' </summary>
        Private Function VerificaExisteDescritorDia(ByVal id As Integer, diaDoAno As Date, ByVal idTurma As Integer) As Boolean
            Dim query As String = DB.Select(DescritorMetaDium.Columns.Pk_DescritorMetaDia).From(DescritorMetaDium.Schema).BuildSqlStatement & " Where " & DescritorMetaDium.Columns.DiaDoAno & " =  CONVERT(DATETIME,@diaDoAno,105)  " & " And " & DescritorMetaDium.Columns.Fk_DescritorMetaMes & " = @id" & " And " & DescritorMetaDium.Columns.Fk_Turma & " = @idTurma"
            Dim c As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter(Of Date)("diaDoAno", diaDoAno), SQL.Parameter(Of Integer)("id", id), SQL.Parameter(Of Integer)("idTurma", idTurma))
            Return c.Rows.Count > 0
        End Function

        ''' <summary>
        ''' Lists the resources booked for a class on one date, with their start and end times and
        ''' names. Names come from the map returned by DaHashMapDeRecursos, keyed by resource id,
        ''' and a resource id missing from that map raises KeyNotFoundException. Now is passed as
        ''' the fallback for DiaDoAno.
        ''' </summary>
        Private Function DaListaRecursosUsados(ByVal horaInicio As String, ByVal horatermo As String, ByVal diaDoAno As Date, ByVal idTurma As Integer) As List(Of DtoRecursoDiaMetas)


            Dim query As String = DB.Select().From(DescritorMetaTempoLetivoRecurso.Schema).BuildSqlStatement & " Where " & DescritorMetaTempoLetivoRecurso.Columns.DiaDoAno & " =  CONVERT(DATETIME,@diaDoAno,105)  " & " And " & DescritorMetaTempoLetivoRecurso.Columns.Fk_Turma & " = @idTurma"
            Dim DATAs As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter(Of Date)("diaDoAno", diaDoAno), SQL.Parameter(Of Integer)("idTurma", idTurma))
            Dim dic As Dictionary(Of Integer, String) = New CadernetaService().DaHashMapDeRecursos
            Dim lresult As New List(Of DtoRecursoDiaMetas)
            For Each row As DataRow In DATAs.Rows
                lresult.Add(New DtoRecursoDiaMetas(DataRows.Try(row, DescritorMetaTempoLetivoRecurso.Columns.Pk_DescritorMetaTempoLetivoRecurso, 0),
                                                 DataRows.Try(row, DescritorMetaTempoLetivoRecurso.Columns.HoraInicio),
                                                 DataRows.Try(row, DescritorMetaTempoLetivoRecurso.Columns.HoraTermo),
                                                 DataRows.Try(row, DescritorMetaTempoLetivoRecurso.Columns.Fk_Recurso, 0),
                                                 DataRows.Try(row, DescritorMetaTempoLetivoRecurso.Columns.Fk_Turma, 0),
                                                 DataRows.Try(Of Date)(row, DescritorMetaTempoLetivoRecurso.Columns.DiaDoAno, Now),
                                                 dic(DataRows.Try(row, DescritorMetaTempoLetivoRecurso.Columns.Fk_Recurso, 0))))
            Next

            Return lresult
        End Function
        Private Function DaListaRecursosUsadosPorDia(ByVal tempoLetivo As Integer, ByVal diaDoAno As Date, ByVal idTurma As Integer, ByVal lDis As List(Of Integer)) As List(Of DtoRecursoDiaMetas)


            Dim query As String = DB.Select().From(DescritorMetaTempoLetivoRecurso.Schema).BuildSqlStatement & " Where " & DescritorMetaTempoLetivoRecurso.Columns.DiaDoAno & " =  CONVERT(DATETIME,@diaDoAno,105)  " & " And " & DescritorMetaTempoLetivoRecurso.Columns.TempoLetivo & " = @tempoLetivo" & " And " & DescritorMetaTempoLetivoRecurso.Columns.Fk_Turma & " = @idTurma"
            Dim DATAs As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter(Of Date)("diaDoAno", diaDoAno), SQL.Parameter(Of Integer)("tempoLetivo", tempoLetivo), SQL.Parameter(Of Integer)("idTurma", idTurma))
            Dim dic As Dictionary(Of Integer, String) = New CadernetaService().DaHashMapDeRecursos
            Dim lresult As New List(Of DtoRecursoDiaMetas)
            For Each row As DataRow In DATAs.Rows
                lresult.Add(New DtoRecursoDiaMetas(DataRows.Try(row, DescritorMetaTempoLetivoRecurso.Columns.Pk_DescritorMetaTempoLetivoRecurso, 0),
                                                 DataRows.Try(row, DescritorMetaTempoLetivoRecurso.Columns.HoraInicio),
                                                 DataRows.Try(row, DescritorMetaTempoLetivoRecurso.Columns.HoraTermo),
                                                 DataRows.Try(row, DescritorMetaTempoLetivoRecurso.Columns.Fk_Recurso, 0),
                                                 DataRows.Try(row, DescritorMetaTempoLetivoRecurso.Columns.Fk_Turma, 0),
                                                 DataRows.Try(Of Date)(row, DescritorMetaTempoLetivoRecurso.Columns.DiaDoAno, Now),
                                                 dic(DataRows.Try(row, DescritorMetaTempoLetivoRecurso.Columns.Fk_Recurso, 0))))
            Next

            Return lresult
        End Function
        ''' <summary>
        ''' Lists every domain/objective/descriptor of the given disciplines for one school year and
        ''' grade, limited to the course of the class. The course is read with ExecuteScalar from
        ''' the curricular matrix linked to the class's curricular offer, so only the first value
        ''' returned is used. Each row becomes one DTO carrying the discipline's long and short
        ''' names and the three designations, with empty strings as fallbacks.
        ''' </summary>
        Shared Function GetMetas(idDisciplinas As Integer(), idAnoEscolar As Integer, idTurma As Integer, anoLetivo As Integer) As List(Of DTODisciplinaDominiosObjectivosMetas)
            Dim l As New List(Of DTODisciplinaDominiosObjectivosMetas)


            Dim idCurso As Integer = DB.Select(MatrizCurricular.Columns.Fk_Curso).From(MatrizCurricular.Schema).InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteScalar(Of Integer)()
            Dim t = DB.Select(DominioMetum.DesignacaoColumn.QualifiedName & " DescricaoDominio", ObjectivoMetum.DesignacaoColumn.QualifiedName & " DescricaoObjetivo", DescritorMetum.DesignacaoColumn.QualifiedName & " DescricaoDescritor ", DescritorMetum.Columns.Pk_DescritorMeta, DistribuicaoCurricular.Columns.Fk_Ano, DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular, DominioMetum.Columns.Pk_DominioMeta, ObjectivoMetum.Columns.Pk_ObjectivoMeta,
                      Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso, Disciplina.Columns.NomeReduzido).From(DominioMetum.Schema).InnerJoin(ObjectivoMetum.Fk_DominioMetaColumn, DominioMetum.Pk_DominioMetaColumn).InnerJoin(DescritorMetum.Fk_ObjectivoMetaColumn, ObjectivoMetum.Pk_ObjectivoMetaColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DominioMetum.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).Where(DominioMetum.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(idAnoEscolar).And(MatrizCurricular.Columns.Fk_Disciplina).In(idDisciplinas).And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso).ExecuteDataSet.Tables(0)

            For Each r As DataRow In t.Rows
                ' Rows whose grade reads as 0 are dropped. Because the query already requires
                ' Fk_Ano to equal idAnoEscolar, passing 0 as idAnoEscolar returns an empty list.
                If DataRows.Try(r, DistribuicaoCurricular.Columns.Fk_Ano, 0) = 0 Then
                    Continue For
                End If

                l.Add(New DTODisciplinaDominiosObjectivosMetas(DataRows.Try(r, Disciplina.Columns.Pk_Disciplina, 0), DataRows.Try(r, DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular, 0), DataRows.Try(r, DistribuicaoCurricular.Columns.Fk_Ano, 0), DataRows.Try(r, DominioMetum.Columns.Pk_DominioMeta, 0), DataRows.Try(r, ObjectivoMetum.Columns.Pk_ObjectivoMeta, 0), DataRows.Try(r, DescritorMetum.Columns.Pk_DescritorMeta, 0), DataRows.Try(Of String)(r, Disciplina.Columns.NomeExtenso, ""), DataRows.Try(Of String)(r, Disciplina.Columns.NomeReduzido, ""), "", DataRows.Try(Of String)(r, "DescricaoDominio", ""), DataRows.Try(Of String)(r, "DescricaoObjetivo", ""), DataRows.Try(Of String)(r, "DescricaoDescritor", "")))
            Next
            Return l
        End Function
        ''' <summary>
        ''' Returns the evaluation scale entries for a level and school year. The collection is
        ''' fetched at once, but the projection is a deferred LINQ query, so each enumeration
        ''' creates new AvaliadoresMetas objects.
        ''' </summary>
        Shared Function GetAvaliadores(idNivelEnsino As Integer, anoLetivo As Integer) As IEnumerable(Of AvaliadoresMetas)
            Dim notas = DB.Select().From(AvaliacaoMeta.Schema).Where(AvaliacaoMeta.Columns.AnoLetivo).IsEqualTo(anoLetivo).And(AvaliacaoMeta.Columns.Fk_NivelEnsino).IsEqualTo(idNivelEnsino).ExecuteAsCollection(Of AvaliacaoMetaCollection)()

            Return From x In notas Select New AvaliadoresMetas With
            {
                .ID = x.Pk_AvaliacaoMetas,
                .Designacao = x.Descricao,
                .Sigla = x.Sigla,
                .IDNivel = x.Fk_NivelEnsino,
                .AnoLetivo = x.AnoLetivo,
                .Ordem = x.Ordem,
                .Positiva = x.Positiva
            }

        End Function

        ''' <summary>
        ''' Saves every entry without an IsDirty check, inserting a new row when ID is 0, and writes
        ''' the key back into each incoming object. The returned list holds those same objects in
        ''' input order.
        ''' </summary>
        Shared Function SaveAvaliadores(l As IEnumerable(Of AvaliadoresMetas)) As IEnumerable(Of AvaliadoresMetas)
            Dim ll As New List(Of AvaliadoresMetas)
            For Each a As AvaliadoresMetas In l
                Dim obj As New AvaliacaoMeta(a.ID)
                obj.Fk_NivelEnsino = a.IDNivel
                obj.AnoLetivo = a.AnoLetivo
                obj.Descricao = a.Designacao
                obj.Sigla = a.Sigla
                obj.Positiva = a.Positiva
                obj.Ordem = a.Ordem
                obj.Save()
                a.ID = obj.Pk_AvaliacaoMetas
                ll.Add(a)
            Next
            Return ll
        End Function
        ''' <summary>
        ''' True when at least one MonitorizacaoMeta row refers to this evaluation entry; DeleteNota
        ''' does not perform this check itself.
        ''' </summary>
        Shared Function HasRelation(ByVal id As Integer) As Boolean
            Dim c = DB.Select().From(MonitorizacaoMeta.Schema).Where(MonitorizacaoMeta.Columns.Fk_AvaliacaoMetas).IsEqualTo(id).ExecuteAsCollection(Of MonitorizacaoMetaCollection)()
            Return c.Count > 0
        End Function
        ''' <summary>
        ''' Removes the AvaliacaoMeta record with this key through ActiveRecord, with no check of
        ''' its relations.
        ''' </summary>
        Shared Sub DeleteNota(ByVal id As Integer)
            ActiveRecord(Of AvaliacaoMeta).Delete(id)
        End Sub
    End Class

End Namespace
