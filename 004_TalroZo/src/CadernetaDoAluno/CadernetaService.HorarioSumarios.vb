' Reads teaching-plan and timetable data for a class and reads and saves per-level summary
' settings. The planning query groups its joined rows into one DTO per descriptor. Each DTO
' carries a map from month to monthly-plan id, which is then expanded into a day list for the
' class. The timetable methods read a class's slots for one day and turn each slot's shift number
' into discipline ids through GetIDDisciplinasByIDTurmaNumeroTurno. From those ids they return
' either the disciplines sharing a slot with a given discipline or the first start time holding
' it. AboutService reads the highest version number stored in D_VersaoCaderneta, and
' ConfiguracoesSumariosService returns zeroed settings for any level that has no stored row.
Imports System.Data.SqlClient
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports InovarDal
Imports MilaLia.Core
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports ServiceStack.Text
Imports MilaLia.Core.Web.CookieManager

Namespace CadernetaDoAluno


    Partial Public Class CadernetaService

#Region "Public"

        ''' <summary>
        ''' Builds one DtoPlanificacaoSemanalNew per descriptor that has an active yearly link and
        ''' an active monthly plan in one of the requested months. A descriptor that matches in
        ''' several months yields several joined rows, and these are folded into a single DTO.
        ''' </summary>
        Public Function FetchListOfDtoPlanificacaoSemanalByNivelAndDisciplinaPeriodosComFiltrosDominioEConteudo(
            ByVal idNivel As Integer,
            ByVal idDisciplinas As List(Of Integer),
            ByVal mes As List(Of Integer),
            ByVal listaDias As List(Of Date),
            ByVal periodo As Integer,
            ByVal idAnoEscolar As List(Of Integer),
            ByVal idDominio As Integer,
            ByVal idConteudo As Integer,
            ByVal idTurma As Integer,
            ByVal anoLetivo As Integer) As List(Of DtoPlanificacaoSemanalNew)

            Dim ut As New UtilService
            Dim lista_DTOS_OLD As New List(Of DtoPlanificacaoSemanal)
            Dim dic As New Dictionary(Of Integer, DtoPlanificacaoSemanalNew)

            ' The base query comes from the builder, and the WHERE clause is appended as text. The
            ' discipline and month lists are inlined through BuildIN, while level and school year
            ' are bound as parameters.
            Dim q = DB.Select(
                    Dominio.Columns.Pk_Dominio,
                    Conteudo.Columns.Pk_Conteudo,
                    Descritore.Columns.Pk_Descritor,
                    Dominio.Columns.Fk_NivelDeEnsino,
                    Dominio.Columns.Fk_Disciplina,
                    Conteudo.DescricaoColumn.QualifiedName & " AS nomeConteudo",
                    Descritore.DescricaoColumn.QualifiedName & " AS nomeDescritor",
                    Dominio.DescricaoColumn.QualifiedName & " AS nomeDominio",
                    AnosDescritore.Columns.Pk_AnosDescritor,
                    PlanificacaoMensal.Columns.Mes,
                    PlanificacaoMensal.Columns.Pk_PlanificacaoMesal,
                    PlanificacaoMensal.Columns.MesActivo,
                    AnosDescritore.Columns.Pk_AnosDescritor
                ) _
                .From(Dominio.Schema) _
                .InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn) _
                .InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn) _
                .InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn) _
                .LeftOuterJoin(PlanificacaoMensal.Fk_AnoDescritivoColumn, AnosDescritore.Pk_AnosDescritorColumn) _
                .BuildSqlStatement() & " Where " & Dominio.Columns.Fk_Disciplina & " in " & UtilService.BuildIN(idDisciplinas) & " AND " &
                Dominio.Columns.Fk_NivelDeEnsino & " = @idNivel AND " & AnosDescritore.Columns.Estado & " = " & 1 & " AND " &
                PlanificacaoMensal.Columns.MesActivo & " = " & 1 & " AND " & PlanificacaoMensal.Columns.Mes & " IN " & UtilService.BuildIN(mes) & " AND " & Dominio.Columns.AnoLectivo & " = @anoLetivo"

            ' A zero id means no filter, so the domain and content conditions are appended only
            ' for nonzero ids.
            If idDominio <> 0 Then q &= " AND " & Dominio.Columns.Pk_Dominio & " = @idDominio"
            If idConteudo <> 0 Then q &= " AND " & Conteudo.Columns.Pk_Conteudo & " = @idConteudo"

            ' All four parameters are passed on every call. When a filter was not appended, the
            ' query simply never references its parameter.
            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, q, SQL.Parameter("idNivel", idNivel), SQL.Parameter("anoLetivo", anoLetivo), SQL.Parameter("idDominio", idDominio), SQL.Parameter("idConteudo", idConteudo))
            For Each row As DataRow In dt.Rows
                ' A missing or null column reads as 0 through the default passed to DataRows.Try.
                Dim idDescritor As Integer = DataRows.Try(Of Integer)(row, Descritore.Columns.Pk_Descritor, 0)
                Dim FK_plan As Integer = DataRows.Try(Of Integer)(row, PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0)

                ' This map holds the current row's month and plan id. It is used only when the
                ' descriptor is seen for the first time; otherwise that entry goes into the
                ' existing DTO's map.
                Dim miniDic As New Dictionary(Of Integer, Integer)
                miniDic(DataRows.Try(Of Integer)(row, PlanificacaoMensal.Columns.Mes, 0)) = FK_plan

                If Not dic.ContainsKey(idDescritor) Then
                    ' The first row of a descriptor fixes the domain, content, names, plan id and
                    ' yearly-link id. Later rows of that descriptor add only to its month map.
                    dic(idDescritor) = New DtoPlanificacaoSemanalNew(
                        DataRows.Try(Of Integer)(row, Dominio.Columns.Pk_Dominio, 0),
                        DataRows.Try(Of Integer)(row, Conteudo.Columns.Pk_Conteudo, 0),
                        DataRows.Try(Of Integer)(row, Descritore.Columns.Pk_Descritor, 0),
                        DataRows.Try(Of Integer)(row, Dominio.Columns.Fk_NivelDeEnsino, 0),
                        DataRows.Try(Of Integer)(row, Dominio.Columns.Fk_Disciplina, 0),
                        DataRows.Try(Of String)(row, "nomeDominio"),
                        DataRows.Try(Of String)(row, "nomeDescritor"),
                        DataRows.Try(Of String)(row, "nomeConteudo"),
                        DataRows.Try(Of Integer)(row, PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0),
                    Nothing,
                    DataRows.Try(Of Integer)(row, AnosDescritore.Columns.Pk_AnosDescritor, 0),
                    miniDic)
                Else
                    ' Rows for descriptor 12 with (month 3, plan 40) and then (month 4, plan 41)
                    ' leave its map as {3: 40, 4: 41}. A repeated month overwrites the earlier
                    ' plan id.
                    dic(idDescritor).DicionarioMesIDPlanificacao(DataRows.Try(Of Integer)(row, PlanificacaoMensal.Columns.Mes, 0)) = FK_plan
                End If


            Next

            ' Day lists are built only after every row has been folded in, so each DTO is expanded
            ' from its complete month map.
            For Each kv As KeyValuePair(Of Integer, DtoPlanificacaoSemanalNew) In dic
                kv.Value.ListaDias = GetListOfPlanifcacaoSemanal(kv.Value.DicionarioMesIDPlanificacao, listaDias, idTurma)
            Next

            Return dic.Values.ToList
        End Function

        ''' <summary>
        ''' Returns the distinct ids of every discipline that shares a start time with idDisciplina
        ''' in the class timetable on dataSumario.
        ''' </summary>
        Public Function FetchDealhesCadernetaHoriarioDiario(idTurma As Integer, dataSumario As DateTime, ByVal idDisciplina As Integer) As List(Of Integer)
            ' The date is sent as zero-padded day-month-year text. CONVERT style 105 parses that
            ' dd-mm-yyyy form back into a DATETIME for the comparison with the Dia column.
            Dim dtTimeTable As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, DB.Select(
                                                                                            DALIDENT.Horario.Columns.NumeroTurno,
                                                                                            DALIDENT.Horario.Columns.HoraInicio _
                                    ).From(DALIDENT.Horario.Schema).BuildSqlStatement() &
                                                                                      " Where " & DALIDENT.Horario.Columns.Fk_Turma & " = @idTurma And " &
                                                                                      DALIDENT.Horario.Columns.Fk_Disciplina & "= @idDisciplina And " &
                                                                                      DALIDENT.Horario.Columns.Dia & " = CONVERT(DATETIME, @dataSumario, 105)",
                                                                                      SQL.Parameter("idTurma", idTurma),
                                                                                      New SqlParameter() {SQL.Parameter("idDisciplina", idDisciplina), SQL.Parameter("dataSumario", dataSumario.To_ddmmyyyy_ZeroPadded)})

            ' Keys are start times as text, and each value lists the discipline ids of all shifts
            ' held at that time.
            Dim times As New Dictionary(Of String, List(Of Integer))
            For Each time As String In DataTables.Distinct(Of String)(dtTimeTable, DALIDENT.Horario.Columns.HoraInicio)
                ' Gathers every timetable row with this start time. Several rows can share one
                ' time when more than one shift runs in parallel.
                Dim rows As DataRow() = dtTimeTable.Select(DALIDENT.Horario.Columns.HoraInicio & " = '" & time & "'")
                Dim idDisciplinas As New List(Of Integer)
                For Each row In rows
                    ' Each row's shift number is resolved to its disciplines for this class, so
                    ' the list can contain an id more than once.
                    idDisciplinas.AddRange(GetIDDisciplinasByIDTurmaNumeroTurno(DataRows.Try(Of Integer)(row, DALIDENT.Horario.Columns.NumeroTurno, 0), idTurma))
                Next
                times(time) = idDisciplinas
            Next

            ' Keeps only the time slots whose list contains idDisciplina and merges them without
            ' duplicates.
            Return GetIDDisciplinasNomesmoTempo(idDisciplina, times)
        End Function


        ''' <summary>
        ''' Returns as text the start time of a slot on this date whose shift includes idDisciplina,
        ''' or "0" when none does.
        ''' </summary>
        Public Function GetTempoDisciplinaDia(ByVal idTurma As Integer, ByVal datas As Date, ByVal inicioPriPeriodo As Date, ByVal termoTerPeriodo As Date, ByVal idNivel As Integer, ByVal idDisciplina As Integer) As String

            Dim dic As New Dictionary(Of Integer, DtoHorarioDiarioCaderneta)
            Dim ut As New UtilService


            ' The class id is written into the SQL text as a number, and the date is compared
            ' through SQLDateEqual against the @datas parameter. The bound idTurma parameter is
            ' not referenced by this text.
            Dim q = DB.Select(DALIDENT.Horario.Columns.NumeroTurno,
                              DALIDENT.Horario.Columns.HoraInicio _
                           ).From(DALIDENT.Horario.Schema).BuildSqlStatement() &
                           " Where " & DALIDENT.Horario.Columns.Fk_Turma & " = " & idTurma & " And " &
                           ut.SQLDateEqual(DALIDENT.Horario.Columns.Dia, "@datas")

            ' Only the date part of datas is bound, so its time of day plays no role in the match.
            Dim dt As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, q,
                                                                        MilaLia.Core.SQL.Parameter("idTurma", idTurma),
                                                                        MilaLia.Core.SQL.Parameter("datas", datas.Date))


            Dim List_numero_turnos As New Dictionary(Of Integer, List(Of Integer))

            ' Start times are taken once each and tested in the order DataTables.Distinct yields
            ' them.
            For Each time As Integer In DataTables.Distinct(dt, DALIDENT.Horario.Columns.HoraInicio)

                Dim rows As DataRow() = dt.Select(DALIDENT.Horario.Columns.HoraInicio & " = " & time)
                Dim ids As New List(Of String)

                For Each row In rows
                    Dim list_Of_idDisciplina As List(Of Integer) = GetIDDisciplinasByIDTurmaNumeroTurno(DataRows.Try(Of Integer)(row, DALIDENT.Horario.Columns.NumeroTurno, 0), idTurma)
                    ' The first shift found with this discipline ends the search, so a discipline
                    ' held in two slots yields only one start time.
                    If list_Of_idDisciplina.Contains(idDisciplina) Then
                        Return time.ToString
                    End If
                Next
            Next

            ' "0" marks the case where no slot that day includes the discipline, including a day
            ' with no timetable rows.
            Return "0"

        End Function

        ''' <summary>
        ''' Lists the ids of the disciplines offered in shift number numero for class idTurma,
        ''' following the path curriculum matrix, curricular offer and shift offer.
        ''' </summary>
        Public Function GetIDDisciplinasByIDTurmaNumeroTurno(numero As Integer, idTurma As Integer) As List(Of Integer)
            ' Grouping on all four columns removes identical join rows. Because Pk_OfertaTurno is
            ' one of the grouped columns, a discipline with two shift offers of the same number
            ' still appears twice.
            Dim dt = DB.Select(New SubSonic.Aggregate(Disciplina.Columns.Sigla, "Sigla", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(Disciplina.Columns.Pk_Disciplina, "Pk_Disciplina", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(OfertaTurno.Columns.Numero, "Numero", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(OfertaTurno.Columns.Pk_OfertaTurno, "Pk_OfertaTurno", SubSonic.AggregateFunction.GroupBy)) _
            .From(MatrizCurricular.Schema) _
            .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
            .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
            .Where(OfertaTurno.Columns.Numero).IsEqualTo(numero).And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
            .ExecuteDataSet().Tables(0)
            Dim list As New List(Of Integer)

            ' Yields an empty list when the class has no shift with this number.
            For Each row As DataRow In dt.Rows
                list.Add(DataRows.Try(Of Integer)(row, "Pk_Disciplina", 0))
            Next

            Return list
        End Function

        ''' <summary>
        ''' Merges every list that contains idDisciplina and removes repeated ids. For example,
        ''' lists [3, 5], [7] and [5, 9] with idDisciplina 5 give [3, 5, 9].
        ''' </summary>
        Public Function GetIDDisciplinasNomesmoTempo(idDisciplina As Integer, d As Dictionary(Of String, List(Of Integer))) As List(Of Integer)

            Dim lista As New List(Of Integer)
            For Each v As List(Of Integer) In d.Values
                If v.Contains(idDisciplina) Then lista.AddRange(v)
            Next
            Return lista.Distinct.ToList
        End Function

#End Region


    End Class

    ''' <summary>
    ''' Reports the highest version recorded in D_VersaoCaderneta, either as a number or as text.
    ''' </summary>
    Public Class AboutService

        Public Sub New()

        End Sub
        Public Function DaVersaoBaseDados() As Integer
            Dim query As String = ""
            ' Dots are removed before the cast, so versions compare as whole numbers. For example,
            ' "2014.10" and "2015.00" become 201410 and 201500, and the maximum is 201500. An
            ' empty table or all-null versions give 0.
            query = "SELECT CASE WHEN (MAX(Versao) IS NULL) THEN 0 ELSE MAX(CAST(REPLACE(Versao, '.', '') AS INT)) END AS Versao "
            query += "FROM D_VersaoCaderneta "
            Dim dt As DataTable

            dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.EmptyParam)

            If dt.Rows.Count = 0 Then
                Return 0
            Else
                ' The value in the single cell is returned as the method's Integer result.
                Return dt.Rows(0)(0)
            End If
        End Function

        ''' <summary>
        ''' Runs the same query as DaVersaoBaseDados and formats the number as text.
        ''' </summary>
        Public Function DaVersaoBaseDadosString() As String
            Dim query As String = ""
            query = "SELECT CASE WHEN (MAX(Versao) IS NULL) THEN 0 ELSE MAX(CAST(REPLACE(Versao, '.', '') AS INT)) END AS Versao "
            query += "FROM D_VersaoCaderneta "
            Dim dt As DataTable

            dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.EmptyParam)

            If dt.Rows.Count = 0 Then
                Return ""
            Else
                ' This splits after the fourth digit, so 201500 becomes "2015.00". A value with
                ' fewer than four digits, such as the 0 for an empty table, is returned as it is.
                Dim numero As String = dt.Rows(0)(0)
                If numero.Length < 4 Then Return numero
                Dim szAno = numero.Substring(0, 4)
                Dim szNumero = numero.Substring(4)
                ' Any digits after the fourth are kept whole, so a seven-digit value such as
                ' 2015001 becomes "2015.001".
                Return szAno & "." & szNumero '201500
            End If
        End Function
    End Class

    Public Class ConfiguracoesSumariosService
        Public Sub New()

        End Sub

        Public Function GetIDNivelByIDTurma(ByVal idTurma As Integer) As Integer
            ' A new TurmaService is created on each call, and no state is kept between calls.
            Return (New EnsinoBasico.TurmaService).DaIDNivelEnsinoPelaTurma(idTurma)
        End Function

        ''' <summary>
        ''' Takes the configuration key from the first row found for the school, since ExecuteScalar
        ''' reads only the first column of the first row.
        ''' </summary>
        Public Function GetIDConfiguracao(ByVal idEscola As Integer) As Integer

            Dim id = DB.Select(
                Configuracao.Columns.Pk_Configuracao
            ).From(Configuracao.Schema).Where(Configuracao.Columns.Fk_Escola).IsEqualTo(idEscola).ExecuteScalar(Of Integer)

            Return id
        End Function

        ''' <summary>
        ''' Copies the DTO's key, configuration, level and day and minute limits onto the settings
        ''' record loaded by that key, then saves it.
        ''' </summary>
        Public Function SaveConfiguracaoSumario(ByVal config As DTOLinhaConfiguracoesSumarios) As DTOLinhaConfiguracoesSumarios
            Dim row As New DALIDENT.LinhaConfiguracoesSumario(config.PK_LinhaConfiguracaoSumario)
            row.Fk_Configuracao = config.FK_Configuracoes
            row.Fk_NivelDeEnsino = config.FK_NivelDeEnsino
            row.NumeroMaximoDiasParaFazerSumario = config.NumeroMaximoDeDias
            row.NumeroMaximoMinutosParaFazerSumario = config.NumeroMaximoDeMinutos
            ' The record is written only when it reports changes, so saving unchanged values does
            ' not touch the database.
            If row.IsDirty Then row.Save()
            ' The record's key is written back into the same DTO instance that was passed in. The
            ' caller's object is changed as well as returned.
            config.PK_LinhaConfiguracaoSumario = row.Pk_LinhaConfiguracoesSumarios
            Return config
        End Function

        ''' <summary>
        ''' Returns one settings entry per distinct level in lNiveis for this configuration. A level
        ''' repeated in the list just overwrites its own key.
        ''' </summary>
        Public Function GetDicNiveisDeEnsinoConfiguracoes(ByVal lNiveis As List(Of Integer), ByVal idConfiguracao As Integer) As Dictionary(Of Integer, DTOLinhaConfiguracoesSumarios)
            Dim dic As New Dictionary(Of Integer, DTOLinhaConfiguracoesSumarios)
            ' All requested levels are fetched in one query and then split per level in memory.
            Dim dt As DataTable = DALIDENT.DB.Select(
                DALIDENT.LinhaConfiguracoesSumario.Columns.Pk_LinhaConfiguracoesSumarios,
                DALIDENT.LinhaConfiguracoesSumario.Columns.Fk_Configuracao,
                DALIDENT.LinhaConfiguracoesSumario.Columns.Fk_NivelDeEnsino,
                DALIDENT.LinhaConfiguracoesSumario.Columns.NumeroMaximoDiasParaFazerSumario,
                DALIDENT.LinhaConfiguracoesSumario.Columns.NumeroMaximoMinutosParaFazerSumario
             ).From(DALIDENT.LinhaConfiguracoesSumario.Schema) _
            .Where(DALIDENT.LinhaConfiguracoesSumario.Columns.Fk_NivelDeEnsino).In(lNiveis).And(DALIDENT.LinhaConfiguracoesSumario.Columns.Fk_Configuracao).IsEqualTo(idConfiguracao) _
            .ExecuteDataSet.Tables(0)

            For Each v As Integer In lNiveis
                Dim idNivel As Integer = v
                Dim rows As DataRow() = dt.Select(DALIDENT.LinhaConfiguracoesSumario.Columns.Fk_NivelDeEnsino & " = " & idNivel)
                ' A level with no stored row gets a zeroed entry with key 0, so every requested
                ' level is present in the result.
                If rows.Count = 0 Then
                    dic(idNivel) = New DTOLinhaConfiguracoesSumarios(0, idConfiguracao, idNivel, 0, 0)
                Else
                    ' If several rows exist for a level under this configuration, only the first
                    ' one returned is used.
                    Dim row As DataRow = rows.First
                    Dim idLinhaConfiguracao As Integer = DataRows.Try(Of Integer)(row, DALIDENT.LinhaConfiguracoesSumario.Columns.Pk_LinhaConfiguracoesSumarios, 0)
                    Dim numeroMaximoDias As Integer = DataRows.Try(Of Integer)(row, DALIDENT.LinhaConfiguracoesSumario.Columns.NumeroMaximoDiasParaFazerSumario, 0)
                    Dim numeroMaximomimutos As Integer = DataRows.Try(Of Integer)(row, DALIDENT.LinhaConfiguracoesSumario.Columns.NumeroMaximoMinutosParaFazerSumario, 0)

                    dic(idNivel) = New DTOLinhaConfiguracoesSumarios(idLinhaConfiguracao, idConfiguracao, idNivel, numeroMaximoDias, numeroMaximomimutos)
                End If
            Next

            Return dic
        End Function

        ''' <summary>
        ''' Single-level form of GetDicNiveisDeEnsinoConfiguracoes, with the same zeroed fallback.
        ''' </summary>
        Public Function GetConfiguracaoNivelDeEnsino(ByVal idNivel As Integer, ByVal idConfiguracao As Integer) As DTOLinhaConfiguracoesSumarios
            Dim dt As DataTable = DALIDENT.DB.Select(
                DALIDENT.LinhaConfiguracoesSumario.Columns.Pk_LinhaConfiguracoesSumarios,
                DALIDENT.LinhaConfiguracoesSumario.Columns.Fk_Configuracao,
                DALIDENT.LinhaConfiguracoesSumario.Columns.Fk_NivelDeEnsino,
                DALIDENT.LinhaConfiguracoesSumario.Columns.NumeroMaximoDiasParaFazerSumario,
                DALIDENT.LinhaConfiguracoesSumario.Columns.NumeroMaximoMinutosParaFazerSumario
             ).From(DALIDENT.LinhaConfiguracoesSumario.Schema) _
            .Where(DALIDENT.LinhaConfiguracoesSumario.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).And(DALIDENT.LinhaConfiguracoesSumario.Columns.Fk_Configuracao).IsEqualTo(idConfiguracao) _
            .ExecuteDataSet.Tables(0)

            ' Only the first matching row is read, even if more than one exists.
            If dt.Rows.Count <> 0 Then
                Dim row As DataRow = dt.Rows(0)

                Dim idLinhaConfiguracao As Integer = DataRows.Try(Of Integer)(row, DALIDENT.LinhaConfiguracoesSumario.Columns.Pk_LinhaConfiguracoesSumarios, 0)
                Dim numeroMaximoDias As Integer = DataRows.Try(Of Integer)(row, DALIDENT.LinhaConfiguracoesSumario.Columns.NumeroMaximoDiasParaFazerSumario, 0)
                Dim numeroMaximomimutos As Integer = DataRows.Try(Of Integer)(row, DALIDENT.LinhaConfiguracoesSumario.Columns.NumeroMaximoMinutosParaFazerSumario, 0)

                Return New DTOLinhaConfiguracoesSumarios(idLinhaConfiguracao, idConfiguracao, idNivel, numeroMaximoDias, numeroMaximomimutos)
            Else
                ' Key 0 and zero limits are returned for a level that has no stored settings row
                ' under this configuration.
                Return New DTOLinhaConfiguracoesSumarios(0, idConfiguracao, idNivel, 0, 0)
            End If

        End Function


    End Class
End Namespace
