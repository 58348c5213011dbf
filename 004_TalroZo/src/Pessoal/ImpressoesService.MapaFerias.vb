' Builds two report tables for a holiday map. The first has one row per person and month, with day
' columns D1 to D31 marking absence days, and the second has one summary row per person with
' entitlement and remaining balance. PrintMapa086 reads full-day absences from FaltasFuncionario
' and, if asked, holiday requests from ComunicacaoFalta. Both queries use the same year-or-range,
' category and person filters. It then walks the per-year PessoalTempoServico aggregate person by
' person, merging both absence sources into a month-to-days map. Entitlement comes from the tables
' returned by PrintMapa085, with the summed FeriasConcedidas as a fallback.
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports SubSonic

Namespace Pessoal
    Partial Public Class ImpressoesService


        ''' <summary>
        ''' Returns a list of exactly two DataTables, the monthly grid first and the summary second.
        ''' A DataInicio or DataFim in year 1900 makes both absence queries filter by AnoCivil
        ''' instead of the date range. An IDCategoria or PKEscolaExerce of 0 disables that filter,
        ''' and an empty ListaPKSPessoal means everyone.
        ''' </summary>
        Public Function PrintMapa086(AnoCivil As Integer, IDCategoria As Integer, PKEscolaExerce As Integer, ListaPKSPessoal As List(Of Integer), Municipio As Boolean, Mocambique As Boolean, DataInicio As DateTime, DataFim As DateTime, AnoLetivoTexto As String, IncluirPedidosFerias As Boolean) As List(Of DataTable)
            Dim ssService As New SegurancaSocialService

            Dim UtilS As New GLOBAL_.UtilService
            ' Grid table. The optional Numero_Municipio column shifts every later column by one,
            ' so the row built below must add that value under the same Municipio test.
            Dim dt As New DataTable
            dt.Columns.Add("Nome", GetType(String))
            dt.Columns.Add("Processo", GetType(String))
            dt.Columns.Add("NIF", GetType(String))
            If Municipio Then
                dt.Columns.Add("Numero_Municipio", GetType(String))
            End If


            dt.Columns.Add("Mes", GetType(Integer))
            dt.Columns.Add("NomeMes", GetType(String))

            For index = 1 To 31
                dt.Columns.Add("D" & index, GetType(Integer))
            Next
            dt.Columns.Add("Total", GetType(Integer))

            dt.AcceptChanges()

            ' Summary table, filled by position further down: NUMPROC receives FeriasAcumuladas,
            ' Total receives the absence count and Falta receives the clamped remaining balance.
            Dim dtResumo As New DataTable
            dtResumo.Columns.Add("Nome", GetType(String))
            dtResumo.Columns.Add("Direito", GetType(Integer))
            dtResumo.Columns.Add("NUMPROC", GetType(Integer))
            dtResumo.Columns.Add("Total", GetType(Integer))
            dtResumo.Columns.Add("Falta", GetType(Integer))
            dtResumo.Columns.Add("PedidoFerias", GetType(Integer))

            dtResumo.AcceptChanges()

            ' Six absence type IDs are looked up by their letter codes and added to the fixed IDs
            ' 56, 44 and 62. The result forms the IN list that both queries share.
            Dim PKFaltaOJ = (New FaltasService).DaIDFaltaPelaLetra("F94")
            Dim PKFaltaFaltaMalograda = (New FaltasService).DaIDFaltaPelaLetra("F109")
            Dim PKFaltaSuspensao = (New FaltasService).DaIDFaltaPelaLetra("F110")
            Dim PKFaltaInjFaltaClasse = (New FaltasService).DaIDFaltaPelaLetra("F111")
            Dim PKLMQ = (New FaltasService).DaIDFaltaPelaLetra("F138")
            Dim PKLPSMQ = (New FaltasService).DaIDFaltaPelaLetra("F139")

            Dim Lists2Return As New List(Of DataTable)

            Dim ValidFaltas As String = "(56, 44, 62," & PKFaltaOJ & "," & PKFaltaFaltaMalograda & "," & PKFaltaSuspensao & "," & PKFaltaInjFaltaClasse & "," & PKLMQ & "," & PKLPSMQ & ")"

            Dim sql As String = DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.Nome, DALPESSOAL.FaltasFuncionario.Columns.Data_Falta, "MONTH(" & DALPESSOAL.FaltasFuncionario.Columns.Data_Falta & ") AS Mes", "DAY(" & DALPESSOAL.FaltasFuncionario.Columns.Data_Falta & ") AS Dia", DALPESSOAL.FaltasFuncionario.Columns.MeioDia, DALPESSOAL.FaltasFuncionario.Columns.Horas).From(DALPESSOAL.FaltasFuncionario.Schema).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.FaltasFuncionario.Id_FuncionarioColumn).BuildSqlStatement()
            ' Only whole-day rows count: MeioDia must be 0 and Horas null or 0, so partial-day
            ' absences never reach the grid. Only people whose Docente is 'N' are included.
            sql += "WHERE (" & DALPESSOAL.Pessoal.Columns.Docente & " = 'N') AND (" & DALPESSOAL.FaltasFuncionario.Columns.Id_Falta & " IN " & ValidFaltas & ") AND (" & DALPESSOAL.FaltasFuncionario.Columns.MeioDia & " = 0) AND ((" & DALPESSOAL.FaltasFuncionario.Columns.Horas & " IS NULL) OR (" & DALPESSOAL.FaltasFuncionario.Columns.Horas & " = 0)) "

            ' Both dates must be real for the BETWEEN range to be used. If either one is in year
            ' 1900, the whole calendar year AnoCivil is used instead.
            If DataInicio.Year = 1900 OrElse DataFim.Year = 1900 Then
                sql += "AND (YEAR(" & DALPESSOAL.FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") = @AnoCivil) "
            Else
                sql += "AND (" & DALPESSOAL.FaltasFuncionario.Data_FaltaColumn.QualifiedName & " BETWEEN @DataInicio AND @DataFim) "
            End If

            If IDCategoria <> 0 Then
                sql += "AND (" & DALPESSOAL.Pessoal.Columns.Id_Categoria & " = @IDCategoria) "
            End If

            ' The person keys are written into the SQL text as an IN list rather than passed as a
            ' parameter.
            If ListaPKSPessoal.Count > 0 Then
                sql += "AND (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(ListaPKSPessoal, "") & ") "
            End If

            sql += "ORDER BY " & DALPESSOAL.FaltasFuncionario.Columns.Data_Falta & " "

            Dim FaltasDS As New DataSet
            ' All four parameters are passed on every call, even when the built SQL does not
            ' reference @IDCategoria or the date parameters.
            FaltasDS.Tables.Add(Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                 sql,
                                 Parameter("AnoCivil", AnoCivil),
                                 Parameter("DataInicio", DataInicio.Date),
                                 Parameter("DataFim", DataFim.Date),
                                 Parameter("IDCategoria", IDCategoria)))

            Dim dtPedidosFerias As New DataTable
            ' The holiday-request query repeats the absence filters and adds TipoFalta = 'Pedido
            ' de Férias'. It reads through the RhDB connection rather than the Pessoal provider
            ' used above. When requests are not wanted, dtPedidosFerias stays an empty table and
            ' is never read.
            If IncluirPedidosFerias Then
                sql = DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.Nome, DALPESSOAL.ComunicacaoFalta.DiaFaltaColumn.QualifiedName, "MONTH(" & DALPESSOAL.ComunicacaoFalta.DiaFaltaColumn.QualifiedName & ") AS Mes", "DAY(" & DALPESSOAL.ComunicacaoFalta.DiaFaltaColumn.QualifiedName & ") AS Dia", DALPESSOAL.ComunicacaoFalta.MeioDiaColumn.QualifiedName, DALPESSOAL.ComunicacaoFalta.HorasColumn.QualifiedName).From(DALPESSOAL.ComunicacaoFalta.Schema).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.ComunicacaoFalta.Fk_FuncionarioColumn).BuildSqlStatement()
                sql += "WHERE (" & DALPESSOAL.Pessoal.Columns.Docente & " = 'N') AND (" & DALPESSOAL.ComunicacaoFalta.IDFaltaColumn.QualifiedName & " IN " & ValidFaltas & ") AND (" & DALPESSOAL.ComunicacaoFalta.MeioDiaColumn.QualifiedName & " = 0) AND ((" & DALPESSOAL.ComunicacaoFalta.HorasColumn.QualifiedName & " IS NULL) OR (" & DALPESSOAL.ComunicacaoFalta.HorasColumn.QualifiedName & " = 0)) "
                sql += "AND (" & DALPESSOAL.ComunicacaoFalta.TipoFaltaColumn.QualifiedName & " = 'Pedido de Férias') "
                If DataInicio.Year = 1900 OrElse DataFim.Year = 1900 Then
                    sql += "AND (YEAR(" & DALPESSOAL.ComunicacaoFalta.DiaFaltaColumn.QualifiedName & ") = @AnoCivil) "
                Else
                    sql += "AND (" & DALPESSOAL.ComunicacaoFalta.DiaFaltaColumn.QualifiedName & " BETWEEN @DataInicio AND @DataFim) "
                End If

                If IDCategoria <> 0 Then
                    sql += "AND (" & DALPESSOAL.Pessoal.Columns.Id_Categoria & " = @IDCategoria) "
                End If

                If ListaPKSPessoal.Count > 0 Then
                    sql += "AND (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(ListaPKSPessoal, "") & ") "
                End If

                sql += "ORDER BY " & DALPESSOAL.ComunicacaoFalta.DiaFaltaColumn.QualifiedName & " "

                dtPedidosFerias = Q([Shared].BdItem.RhDB,
                                    sql,
                                    Parameter("AnoCivil", AnoCivil),
                                    Parameter("DataInicio", DataInicio.Date),
                                    Parameter("DataFim", DataFim.Date),
                                    Parameter("IDCategoria", IDCategoria))

            End If

            ' Builds one row per person for PessoalTempoServico.Ano = AnoCivil and Docente 'N',
            ' summing FeriasConcedidas and FeriasAcumuladas across that person's service rows.
            ' Category, school and the person list are not applied here; the loop below filters
            ' them.
            Dim PessoalDT = DB.Select(
              SubSonic.Aggregate.GroupBy(DALPESSOAL.Pessoal.Pk_PessoalColumn, "PK_Pessoal"),
              SubSonic.Aggregate.GroupBy(DALPESSOAL.Pessoal.Id_CategoriaColumn, "IDCategoria"),
              SubSonic.Aggregate.GroupBy(DALPESSOAL.Pessoal.NomeColumn, "Nome"),
              SubSonic.Aggregate.GroupBy(DALPESSOAL.Pessoal.EscolaColumn, "EscolaExerce"),
              SubSonic.Aggregate.GroupBy(DALPESSOAL.Pessoal.NumprocColumn, "Processo"),
              SubSonic.Aggregate.GroupBy(DALPESSOAL.Pessoal.CfColumn, "NIF"),
              SubSonic.Aggregate.GroupBy(DALPESSOAL.Pessoal.DocenteColumn, "Docente"),
              SubSonic.Aggregate.Sum(DALPESSOAL.PessoalTempoServico.FeriasConcedidasColumn, "FeriasConcedidas"),
              SubSonic.Aggregate.Sum(DALPESSOAL.PessoalTempoServico.FeriasAcumuladasColumn, "FeriasAcumuladas"),
              SubSonic.Aggregate.GroupBy(DALPESSOAL.Pessoal.NumeroFuncionarioMunicipioColumn, "NumeroFuncionarioMunicipio"),
                    SubSonic.Aggregate.GroupBy(DALPESSOAL.Pessoal.DeletedColumn, "Apagado"),
                    SubSonic.Aggregate.GroupBy(DALPESSOAL.Pessoal.ActivoColumn, "Ativo")
              ).From(DALPESSOAL.PessoalTempoServico.Schema) _
              .InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn) _
              .Where(DALPESSOAL.PessoalTempoServico.Columns.Ano).IsEqualTo(AnoCivil) _
              .And(DALPESSOAL.Pessoal.Columns.Docente).IsEqualTo("N") _
                     .OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet

            Dim PessoalIDS As List(Of Integer) = Extensions.Data.DataTables.Distinct(PessoalDT.Tables(0), "PK_Pessoal").ToList

            ' Adds -1 so that the list handed to PrintMapa085 is never empty when no person
            ' matched the year.
            If PessoalIDS.Count = 0 Then
                PessoalIDS.Add(-1)
            End If

            ' Default school-year label is the previous and current year, e.g. AnoCivil 2024 gives
            ' "2023/2024". A non-empty AnoLetivoTexto replaces it.
            Dim ano1 As Integer = AnoCivil - 1
            Dim AnoLET = ano1 & "/" & AnoCivil

            If AnoLetivoTexto <> "" Then
                AnoLET = AnoLetivoTexto
            End If

            ' An explicit person list replaces the IDs found above. This covers people with no
            ' PessoalTempoServico row for the year, but only rows of PessoalDT are walked below.
            If ListaPKSPessoal.Count > 0 Then
                PessoalIDS = ListaPKSPessoal
            End If

            ' Each returned table is searched by Processo to find the person's FeriasGozar and
            ' FeriasJaGozadas.
            Dim dtFerias = PrintMapa085(AnoCivil, AnoLET, PessoalIDS, False, False, Mocambique)

            For Each Linha As DataRow In PessoalDT.Tables(0).Rows
                Dim IDP As Integer = Extensions.Data.DataRows.Try(Linha, "PK_Pessoal", 0)
                If ListaPKSPessoal.Count > 0 AndAlso Not ListaPKSPessoal.Contains(IDP) Then
                    Continue For
                End If
                ' Deleted people are always skipped. With Mocambique set, inactive people are
                ' skipped as well.
                If (Mocambique) Then
                    If (Extensions.Data.DataRows.Try(Linha, "Apagado", False)) Then Continue For
                    If (Not Extensions.Data.DataRows.Try(Linha, "Ativo", False)) Then Continue For
                Else
                    If (Extensions.Data.DataRows.Try(Linha, "Apagado", False)) Then Continue For
                End If
                Dim Nome As String = Extensions.Data.DataRows.Try(Linha, "Nome", "")
                Dim Processo As Integer = Extensions.Data.DataRows.Try(Linha, "Processo", 0)
                Dim NIF As Integer = Extensions.Data.DataRows.Try(Linha, "NIF", 0)
                Dim NumeroMunicipio As String = Extensions.Data.DataRows.Try(Linha, "NumeroFuncionarioMunicipio", "")
                Dim IDEscolaExerce As Integer = UtilS.TryGetValue(Of Integer)(Linha("EscolaExerce"), 0)
                Dim IDCategoriaL As Integer = UtilS.TryGetValue(Of Integer)(Linha("IDCategoria"), 0)

                ' Category and school are checked here because PessoalDT was not filtered by them.
                If IDCategoria <> 0 And IDCategoriaL <> IDCategoria Then
                    Continue For
                End If

                If PKEscolaExerce <> 0 And PKEscolaExerce <> IDEscolaExerce Then
                    Continue For
                End If

                Dim TotalFaltas As Integer = 0
                Dim TotalFerias As Integer = 0

                ' Maps month number to the list of (day, mark) pairs, where "F" marks a recorded
                ' absence and "P" a holiday request.
                Dim FaltasAno As Dictionary(Of Integer, List(Of Tuple(Of Integer, String))) = New Dictionary(Of Integer, List(Of Tuple(Of Integer, String)))

                For Each FaltaIdx As DataRow In FaltasDS.Tables(0).Select("PK_Pessoal = " & IDP)
                    Dim DiaFalta As Integer = Extensions.Data.DataRows.Try(FaltaIdx, "Dia", 0)
                    Dim MesFalta As Integer = Extensions.Data.DataRows.Try(FaltaIdx, "Mes", 0)
                    Dim FaltaLIst As New List(Of Tuple(Of Integer, String))
                    FaltaLIst.Add(Tuple.Create(Of Integer, String)(DiaFalta, "F"))
                    If Not FaltasAno.ContainsKey(MesFalta) Then
                        FaltasAno.Add(MesFalta, FaltaLIst)
                    Else
                        FaltasAno(MesFalta).AddRange(FaltaLIst)
                    End If
                Next

                If IncluirPedidosFerias Then
                    ' A request on a day that already holds an entry in that month is dropped, so
                    ' a day shows either an absence or a request but never both.
                    For Each FaltaIdx As DataRow In dtPedidosFerias.Select("PK_Pessoal = " & IDP)
                        Dim DiaFalta As Integer = Extensions.Data.DataRows.Try(FaltaIdx, "Dia", 0)
                        Dim MesFalta As Integer = Extensions.Data.DataRows.Try(FaltaIdx, "Mes", 0)

                        Dim exists As Boolean = FaltasAno.ContainsKey(MesFalta) AndAlso FaltasAno(MesFalta).Exists(Function(f) f.Item1 = DiaFalta)
                        If exists Then Continue For

                        Dim FaltaLIst As New List(Of Tuple(Of Integer, String))
                        FaltaLIst.Add(Tuple.Create(Of Integer, String)(DiaFalta, "P"))
                        If Not FaltasAno.ContainsKey(MesFalta) Then
                            FaltasAno.Add(MesFalta, FaltaLIst)
                        Else
                            FaltasAno(MesFalta).AddRange(FaltaLIst)
                        End If
                    Next
                End If

                ' TotalFaltas is first increased by every entry of the month. Each "P" day then
                ' takes one back, so after all months it counts only "F" entries. For example,
                ' absences on the 2nd and 3rd plus a request on the 10th give D2 = 1, D3 = 1, D10
                ' = -99, Total = 3, TotalFaltas +2 and TotalFerias +1.
                For Each kpMonth In FaltasAno.Keys
                    TotalFaltas += FaltasAno(kpMonth).Count

                    ' Values are collected as strings and converted to the column types when the
                    ' row is added. Their order must match the column order of dt.
                    Dim itemList As New List(Of String)
                    itemList.Add(Nome)
                    itemList.Add(Processo)
                    itemList.Add(NIF)
                    If Municipio Then
                        itemList.Add(NumeroMunicipio)
                    End If
                    itemList.Add(kpMonth)
                    itemList.Add(UtilS.DaNomeMes(kpMonth, False))

                    Dim totaldias As Integer = 0
                    For index = 1 To 31

                        ' Days 29 to 31 are emitted for every month. They stay 0 unless an entry
                        ' exists for that day.
                        If FaltasAno(kpMonth).Exists(Function(f) f.Item1 = index) Then
                            Dim Falta As Tuple(Of Integer, String) = FaltasAno(kpMonth).FirstOrDefault(Function(f) f.Item1 = index)
                            If Falta.Item2 = "P" Then
                                itemList.Add("-99")
                                If TotalFaltas > 0 Then
                                    TotalFaltas = TotalFaltas - 1
                                End If
                                TotalFerias = TotalFerias + 1
                            Else
                                itemList.Add("1")
                            End If
                        Else
                            itemList.Add("0")
                        End If

                    Next

                    ' The Total column counts entries for the month, requests included, not the
                    ' number of "1" cells.
                    itemList.Add(FaltasAno(kpMonth).Count)

                    dt.Rows.Add(itemList.ToArray)

                    dt.AcceptChanges()
                Next


                Dim direito As Integer = 0

                Dim FeriasAcumuladas As Integer = Extensions.Data.DataRows.Try(Linha, "FeriasAcumuladas", 0)

                ' The first table containing this person's Processo supplies direito as
                ' FeriasGozar minus FeriasAcumuladas, plus FeriasJaGozadas when that is non-zero.
                ' Only when FeriasJaGozadas is zero and direito came out 0 is the absence count
                ' added instead.
                For Each dr As DataTable In dtFerias
                    If dr.Select("Processo = " & Extensions.Data.DataRows.Try(Linha, "Processo", 0)).Count > 0 Then
                        direito = Extensions.Data.DataRows.Try(dr.Select("Processo = " & Extensions.Data.DataRows.Try(Linha, "Processo", 0))(0), "FeriasGozar", 0) - FeriasAcumuladas

                        Dim FeriasJaGozadas As Integer = Extensions.Data.DataRows.Try(dr.Select("Processo = " & Extensions.Data.DataRows.Try(Linha, "Processo", 0))(0), "FeriasJaGozadas", 0)

                        If FeriasJaGozadas <> 0 Then
                            direito += FeriasJaGozadas
                        Else
                            If direito = 0 AndAlso TotalFaltas <> 0 Then
                                direito += TotalFaltas
                            End If
                        End If
                        ' The matched table is removed so later people cannot match it again. Exit
                        ' For must follow immediately, because continuing to enumerate a List
                        ' after Remove would throw.
                        dtFerias.Remove(dr)
                        Exit For
                    End If
                Next

                ' When no table matched, or the computed direito was 0, the summed
                ' FeriasConcedidas is used instead.
                If direito = 0 Then
                    direito = Extensions.Data.DataRows.Try(Linha, "FeriasConcedidas", 0)
                End If


                ' Balance is entitlement plus carried-over days minus counted absences, floored at
                ' 0. For example, FeriasGozar 25 and FeriasAcumuladas 3 give direito 22, and with
                ' 5 absences the balance is 22 + 3 - 5 = 20.
                Dim total As Integer = direito + FeriasAcumuladas - TotalFaltas


                dtResumo.Rows.Add(Nome, direito, FeriasAcumuladas, TotalFaltas, If(total < 0, 0, total), TotalFerias)
                dtResumo.AcceptChanges()

            Next

            ' The order is fixed: callers get the monthly grid at index 0 and the summary at index
            ' 1.
            Lists2Return.Add(dt)
            Lists2Return.Add(dtResumo)

            Return Lists2Return
        End Function


    End Class
End Namespace
