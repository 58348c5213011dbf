' Builds report tables for personnel and payroll maps, each returned as a DataTable. PrintMapa088
' reads teachers' absences and, optionally, holiday requests between 1 July and 15 September of a
' civil year. It combines them with grouped service-time data and with holiday balances from
' PrintMapa085, and writes one row per teacher: a flag per map day, an absence total and the
' holidays still due. PrintMapa089 and PrintMapa090 both regroup payroll values from a
' DTOFolhaVencimentos by key and spread them over fixed columns, following the order of sheet
' numbers in LNumeros. The methods share no state; each call builds its own table from scratch.
Imports TalroZo.DALDTOs
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports SubSonic
Imports TalroZo.Pessoal.DomainModel
Imports TalroZo.Pessoal.DalRest
Imports RestSharp
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports System.ServiceModel
Imports ServiceStack.Text
Imports ServiceStack.OrmLite
Imports System.Linq
Imports Newtonsoft.Json
Imports TalroZo.Pessoal.Identity
Imports TalroZo.Pessoal.SessionService
Imports System.Data.SqlClient
Imports TalroZo.WSUtilities
Namespace Pessoal
Partial Public Class ImpressoesService
    Inherits WSUtilities.cWebServices


#Region "Impressão Mapa 088 - Docentes (por grupo e equipa) com faltas por semana no ano letivo"
    ''' <summary>
    ''' Mapa 088 -Docentes (por grupo e equipa) com faltas por semana no ano letivo
    ''' </summary>
    ''' <returns></returns>
    Public Function PrintMapa088(AnoCivil As Integer,
                                 AnoLetivoTexto As String,
                                 ListaDiasMapa As Generic.List(Of String),
                                 IDGrupo As Integer,
                                 PKEscola As Integer,
                                 SoDocentesComFaltas As Boolean,
                                 EscolaMocambique As Boolean,
                                 IncluirPedidoFerias As Boolean) As Data.DataTable

        Dim SegSoc As New SegurancaSocialService
        Dim Util As New TalroZo.GLOBAL_.UtilService
        Dim ListaProc As List(Of Integer)

        'cria tabela principal.
        Dim DTPrincipal As New Data.DataTable
        ' The first three columns hold the teacher name, the group text with its code in brackets,
        ' and the bare group code, in the same order the row array is filled below.
        DTPrincipal.Columns.Add("Nome", GetType(String))
        DTPrincipal.Columns.Add("Grupo", GetType(String))
        DTPrincipal.Columns.Add("CodGrup", GetType(String))

        'Adiciona colunas para semanas:
        For I As Integer = 1 To 52
            ' Columns C1 to C52 receive one value per entry of ListaDiasMapa. Rows.Add fills
            ' columns by position, so Total and Direito only land in their own columns when the
            ' caller passes exactly 52 days.
            DTPrincipal.Columns.Add("C" + CStr(I), GetType(Integer))
        Next

        ' Total gets the count of map days with an absence, and Direito gets the holiday days
        ' still to take, both computed per teacher in the loop below.
        DTPrincipal.Columns.Add("Total", GetType(Integer))
        DTPrincipal.Columns.Add("Direito", GetType(Integer))

        DTPrincipal.AcceptChanges()


        'Obter dados:
        Dim IDFalta_94 As Integer = New FaltasService().DaIDFaltaPelaLetra("F94")
        Dim ListaPessoalAtestados As New List(Of Data.DataTable)
        Dim IDFaltasFiltro As String = "(56, 44, 62," & IDFalta_94 & ")"

        ' The period runs from 1 July to 15 September of AnoCivil, so only map days inside it can
        ' ever be flagged as absences or holiday requests.
        Dim StartDateTime As DateTime = New Date(AnoCivil, 7, 1).Date
        Dim EndDateTime As DateTime = New Date(AnoCivil, 9, 15).Date


        ' Service-time rows are filed under the school year ending in AnoCivil. For AnoCivil 2023
        ' this gives "2022" & "/" & "23" = "2022/23".
        Dim AnoLivro As String = CStr(AnoCivil - 1) & "/" & Mid(CStr(AnoCivil), 3, 2)


        'Obter as faltas:
        Dim SQLFaltas As String
        ' Month and day are selected as separate columns so the loop can rebuild a day key as text
        ' without parsing the full date.
        SQLFaltas = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.Nome, FaltasFuncionario.Columns.Data_Falta,
                                       "MONTH(" & FaltasFuncionario.Columns.Data_Falta & ") AS Mes",
                                       "DAY(" & FaltasFuncionario.Columns.Data_Falta & ") AS Dia",
                                       FaltasFuncionario.Columns.MeioDia, FaltasFuncionario.Columns.Horas) _
                                        .From(FaltasFuncionario.Schema) _
                                        .InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, FaltasFuncionario.Id_FuncionarioColumn) _
                                        .BuildSqlStatement()

        ' The WHERE text is appended by hand to the SubSonic-built SELECT, with the dates passed
        ' as parameters. It keeps only teachers (Docente = 'S') with the filtered absence types
        ' whose Tempo is null or 0.
        SQLFaltas &= "WHERE " _
                    & "(" & Util.SQLIsBetweenParam(FaltasFuncionario.Columns.Data_Falta, "DataInicio", "DataFim") & ") " _
                    & "AND " _
                    & "(" & DALPESSOAL.Pessoal.Columns.Docente & " = 'S') " _
                    & "AND " _
                    & "(" & FaltasFuncionario.Columns.Id_Falta & " IN " & IDFaltasFiltro & ") " _
                    & "AND " _
                    & "((" & FaltasFuncionario.Columns.Tempo & " IS NULL) OR (" & FaltasFuncionario.Columns.Tempo & " = 0)) "

        ' Order only affects the row order in the table; lookups below use Contains, so results do
        ' not depend on it.
        SQLFaltas &= "ORDER BY " & FaltasFuncionario.Columns.Data_Falta & " "

        Dim DS As New DataSet()
        DS.Tables.Add(
            SQL.Q(
                SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                SQLFaltas,
                SQL.Parameter("DataInicio", StartDateTime.Date),
                SQL.Parameter("DataFim", EndDateTime.Date)
            )
        )

        'PEDIDOS DE FÉRIAS
        Dim DTFaltasPedidoFerias As New Data.DataTable
        ' Holiday requests use the same date range, teacher, absence-type and Tempo filters, plus
        ' TipoFalta = 'Pedido de Férias'. When IncluirPedidoFerias is False this table stays empty
        ' and is never read.
        If IncluirPedidoFerias = True Then
            SQLFaltas = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.Nome, ComunicacaoFalta.DiaFaltaColumn.QualifiedName,
                                          "MONTH(" & ComunicacaoFalta.DiaFaltaColumn.QualifiedName & ") AS Mes",
                                          "DAY(" & ComunicacaoFalta.DiaFaltaColumn.QualifiedName & ") AS Dia",
                                          ComunicacaoFalta.MeioDiaColumn.QualifiedName, ComunicacaoFalta.HorasColumn.QualifiedName) _
                                           .From(ComunicacaoFalta.Schema) _
                                           .InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, ComunicacaoFalta.Fk_FuncionarioColumn) _
                                           .BuildSqlStatement()

            SQLFaltas &= "WHERE " _
                        & "(" & Util.SQLIsBetweenParam(ComunicacaoFalta.DiaFaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") " _
                        & "AND " _
                        & "(" & DALPESSOAL.Pessoal.Columns.Docente & " = 'S') " _
                        & "AND " _
                        & "(" & ComunicacaoFalta.IDFaltaColumn.QualifiedName & " IN " & IDFaltasFiltro & ") " _
                        & "AND " _
                        & "((" & ComunicacaoFalta.TemposColumn.QualifiedName & " IS NULL) OR (" & ComunicacaoFalta.TemposColumn.QualifiedName & " = 0)) "

            SQLFaltas &= "AND " _
                    & "(" & ComunicacaoFalta.TipoFaltaColumn.QualifiedName & " = 'Pedido de Férias') "

            SQLFaltas &= "ORDER BY " & ComunicacaoFalta.Columns.DiaFalta & " "

            DTFaltasPedidoFerias = SQL.Q(BdItem.InovarPessoal, SQLFaltas, SQL.Parameter("DataInicio", StartDateTime.Date), SQL.Parameter("DataFim", EndDateTime.Date))

        End If


        'obter docentes, para ver ferias.
        Dim DTDocentes = DALPESSOAL.DB.Select(
                New Aggregate(DALPESSOAL.Pessoal.Pk_PessoalColumn, "PK_Pessoal", AggregateFunction.GroupBy),
                New Aggregate(DALPESSOAL.Pessoal.Id_CategoriaColumn, "IDCategoria", AggregateFunction.GroupBy),
                New Aggregate(DALPESSOAL.Pessoal.NomeColumn, "Nome", AggregateFunction.GroupBy),
                New Aggregate(DALPESSOAL.Pessoal.EscolaColumn, "EscolaExerce", AggregateFunction.GroupBy),
                New Aggregate(DALPESSOAL.Pessoal.NumprocColumn, "Processo", AggregateFunction.GroupBy),
                New Aggregate(DALPESSOAL.Pessoal.DocenteColumn, "Docente", AggregateFunction.GroupBy),
                New Aggregate(PessoalTempoServico.FeriasConcedidasColumn, "FeriasConcedidas", AggregateFunction.Sum),
                New Aggregate(PessoalTempoServico.FeriasAcumuladasColumn, "FeriasAcumuladas", AggregateFunction.Sum),
                New Aggregate(PessoalTempoServico.FeriasGozadasColumn, "FeriasGozadas", AggregateFunction.Sum),
                New Aggregate(PessoalTempoServico.FeriasFaltasColumn, "FeriasFaltas", AggregateFunction.Sum),
                New Aggregate(CodigosGrupo.Pk_CodigoGrupoColumn, "PKCodGrupo", AggregateFunction.GroupBy),
                New Aggregate(CodigosGrupo.CodGrupoColumn, "CodGrupo", AggregateFunction.GroupBy),
                New Aggregate(CodigosGrupo.DescricaoGrupoColumn, "NomeGrupo", AggregateFunction.GroupBy),
                New Aggregate(DALPESSOAL.Pessoal.DataCessacaoFuncaoColumn, "DataCessacao", AggregateFunction.GroupBy),
                New Aggregate(PessoalTempoServico.HorarioFonteFinanc111Column, "FF111", AggregateFunction.Sum),
                New Aggregate(PessoalTempoServico.HorarioFonteFinanc123Column, "FF123", AggregateFunction.Sum),
                New Aggregate(PessoalTempoServico.HorarioFonteFinanc242Column, "FF242", AggregateFunction.Sum)
            ) _
            .From(PessoalTempoServico.Schema) _
            .InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, PessoalTempoServico.Fk_PessoalColumn) _
            .LeftOuterJoin(CodigosGrupo.CodGrupoColumn, DALPESSOAL.Pessoal.GrColumn) _
            .Where(PessoalTempoServico.Columns.AnoDescricao).IsEqualTo(AnoLivro).And(DALPESSOAL.Pessoal.Columns.Docente).IsEqualTo("S").And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0) _
            .OrderAsc(DALPESSOAL.Pessoal.Columns.Nome) _
            .ExecuteDataSet


        ' Collects the PK_Pessoal keys of the teachers found for AnoLivro, so PrintMapa085 can
        ' return their holiday balances.
        ListaProc = DTDocentes.Tables(0).Distinct("PK_Pessoal").ToList()

        ' A single -1 keeps the list passed on non-empty when no teacher matched.
        If ListaProc.Count = 0 Then ListaProc.Add(-1)

        ' ListaFerias is a list of DataTables that is searched by Processo for each teacher below;
        ' a matched table is removed from the list once it is used.
        Dim ListaFerias = PrintMapa085(AnoCivil,
                                        AnoLetivoTexto,
                                        ListaProc,
                                        False,
                                        False,
                                        EscolaMocambique)


        '---------------------------------------------------------------------------------
        'Ver tabela de faltas / atestados médicos.
        For Each C As Data.DataRow In DTDocentes.Tables(0).Rows

            ' These are summed lecture hours per funding source. TryGetValue yields 0 for a
            ' missing value, and 0 is what the Nothing comparisons below test against.
            Dim FF111 = Util.TryGetValue(Of Double)(C("FF111"), 0)
            Dim FF123 = Util.TryGetValue(Of Double)(C("FF123"), 0)
            Dim FF242 = Util.TryGetValue(Of Double)(C("FF242"), 0)
            Dim PKCodGrupo = Util.TryGetValue(Of Integer)(C("PKCodGrupo"), 0)
            Dim IDEscola = Util.TryGetValue(Of Integer)(C("EscolaExerce"), 0)

            ' For value types Nothing equals 0, so passing IDGrupo = 0 or PKEscola = 0 turns that
            ' filter off. Otherwise, teachers of other groups or schools are skipped.
            If IDGrupo <> Nothing And Not PKCodGrupo = IDGrupo Then Continue For
            If PKEscola <> Nothing And Not PKEscola = IDEscola Then Continue For


            ' Before 2021, a teacher whose only hours are FF123 is left out: FF111 = 0, FF242 = 0
            ' and FF123 = 6 skips the teacher. A teacher with no hours in any source is kept in
            ' that case.
            If AnoCivil < 2021 Then
                If FF111 = Nothing And FF242 = Nothing And Not FF123 = Nothing Then Continue For
            Else
                'Modificação de Julho de 2021: a partir de 2021, se tem qualquer um dos horario, qualquer que seja ou fonte de financiamento, para 
                'o efeito de mapas de férias, o docente conta...
                'só retira o docente se para todas as fonte de financiamento não tiver horário lecionado nelas.
                If FF111 = Nothing And FF242 = Nothing And FF123 = Nothing Then Continue For
            End If

            '##############################################################################################
            'Não considerar docentes cessados antes de 30 de Junho
            '##############################################################################################
            Dim DataCessacao As String = Util.TryGetValue(Of String)(C("DataCessacao"), "")

            ' A teacher is kept only when the cessation date is strictly after 30 June of
            ' AnoCivil, so a cessation on exactly 30-06 is also skipped. An empty date means no
            ' cessation.
            If Not Trim(DataCessacao) = "" Then
                If Not (UtilService.CDateMinha(DataCessacao).Date > UtilService.CDateMinha("30-06-" & AnoCivil).Date) Then Continue For
            End If
            '##############################################################################################

            Dim NumFaltas As Integer = 0
            Dim NumFaltasAtestados As Integer = 0
            Dim ListaFaltas As New List(Of String)
            Dim ListaFaltasAtestados As New List(Of String)
            Dim FeriasGozar As Integer = 0
            Dim CodGrupo As String = C.Try(Of String)("CodGrupo", "")
            Dim CodGrupoTexto As String = C.Try(Of String)("NomeGrupo", "")

            ' With a code, the group text becomes "NomeGrupo (CodGrupo)". Without one it stays the
            ' bare description, which is empty when the left join found no group.
            If Not Trim(CodGrupo) = "" Then
                CodGrupoTexto &= " (" & CodGrupo & ")"
            End If

            ' Worked example: 22 granted + 3 accumulated - (20 taken + 1 absence) = 4 days. A
            ' negative result is clamped to 0, and only a final 0 falls back to the value from
            ' PrintMapa085.
            If EscolaMocambique = True Then
                'acrescenta férias conforme regime escola mocambique
                '(dias concedidos + dias acumulados) - dias gozado.
                FeriasGozar =
                    (C.Try(Of Integer)("FeriasConcedidas", 0) + C.Try(Of Integer)("FeriasAcumuladas", 0)) _
                    -
                    (C.Try(Of Integer)("FeriasGozadas", 0) + C.Try(Of Integer)("FeriasFaltas", 0))

                If FeriasGozar < 0 Then
                    FeriasGozar = 0
                End If

                If FeriasGozar = 0 Then
                    For S As Integer = 0 To ListaFerias.Count - 1
                        Dim DescrDTFerias As Data.DataTable = ListaFerias(S)
                        Dim ListaLinhas = DescrDTFerias.Select("Processo = " & C.Try(Of Integer)("Processo", 0) & "").Length
                        If ListaLinhas > 0 Then
                            FeriasGozar = DescrDTFerias.Select("Processo = " & C.Try(Of Integer)("Processo", 0) & "")(0).Try(Of Integer)("FeriasGozar", 0)
                            ' Removing the matched table shortens the searches for later teachers.
                            ' The loop exits immediately, so the removal does not upset the index.
                            ListaFerias.Remove(DescrDTFerias)
                            Exit For
                        End If
                    Next
                End If
            Else

                ' AindaExiste records whether PrintMapa085 had a row for this teacher, so a found
                ' value of 0 is kept rather than replaced.
                Dim AindaExiste As Boolean = False

                For S As Integer = 0 To ListaFerias.Count - 1
                    Dim DescrDTFerias As Data.DataTable = ListaFerias(S)
                    Dim ListaLinhas = DescrDTFerias.Select("Processo = " & C.Try(Of Integer)("Processo", 0) & "").Length
                    If ListaLinhas > 0 Then
                        FeriasGozar = DescrDTFerias.Select("Processo = " & C.Try(Of Integer)("Processo", 0) & "")(0).Try(Of Integer)("FeriasGozar", 0)
                        AindaExiste = True
                        ListaFerias.Remove(DescrDTFerias)
                        Exit For
                    End If
                Next

                ' Only teachers missing from every ListaFerias table fall back to their
                ' FeriasConcedidas sum.
                If FeriasGozar = 0 Then
                    If Not AindaExiste Then
                        FeriasGozar = C.Try(Of Integer)("FeriasConcedidas", 0)
                    End If
                End If

            End If

            ' The key rebuilt from Dia and Mes must match the ListaDiasMapa entries exactly, zero
            ' padding included. For example, day 5 of month 7 in 2023 gives "05-07-2023".
            For Each row As Data.DataRow In DS.Tables(0).Select("PK_Pessoal = " & CInt(C("PK_Pessoal")))
                Dim Dia As Integer = row.Try(Of Integer)("Dia", 0)
                Dim Mes As Integer = row.Try(Of Integer)("Mes", 0)

                Dim DiaMes As String = If(Dia < 10, "0", "") & Dia & "-" & If(Mes < 10, "0", "") & Mes & "-" & AnoCivil
                ListaFaltas.Add(DiaMes)
            Next

            'Get faltas por pedido de férias
            If IncluirPedidoFerias Then
                ' Holiday-request days go into a separate list so they can be marked differently
                ' from absences on the same map.
                For Each row As Data.DataRow In DTFaltasPedidoFerias.Select("PK_Pessoal = " & CInt(C("PK_Pessoal")))
                    Dim DiaPF As Integer = row.Try(Of Integer)("Dia", 0)
                    Dim MesPF As Integer = row.Try(Of Integer)("Mes", 0)

                    Dim DiaMesPedidoFerias As String = If(DiaPF < 10, "0", "") & DiaPF & "-" & If(MesPF < 10, "0", "") & MesPF & "-" & AnoCivil
                    ListaFaltasAtestados.Add(DiaMesPedidoFerias)
                Next
            End If

            'Agora tem de verificar os dias de cada um deles.
            Dim DtemsA As New List(Of String)
            ' Row values are collected in column order: name, group text, group code, one value
            ' per map day, then Total and Direito.
            DtemsA.Add(C("Nome"))
            DtemsA.Add(CodGrupoTexto)
            DtemsA.Add(CodGrupo)

            ' Each map day gets 1 when there is an absence. Otherwise it gets -99 when it is a
            ' holiday-request day (only with IncluirPedidoFerias), or else 0. Absences take
            ' precedence, and only they add to NumFaltas.
            For D As Integer = 0 To ListaDiasMapa.Count - 1
                If ListaFaltas.Contains(ListaDiasMapa(D)) Then
                    DtemsA.Add("1")
                    NumFaltas += 1
                Else
                    If IncluirPedidoFerias Then
                        If ListaFaltasAtestados.Contains(ListaDiasMapa(D)) Then
                            DtemsA.Add("-99")
                        Else
                            DtemsA.Add("0")
                        End If
                    Else
                        DtemsA.Add("0")
                    End If
                End If
            Next

            ' With SoDocentesComFaltas set, teachers without any absence day on the map are
            ' dropped, so holiday-request days alone do not keep a row.
            If SoDocentesComFaltas Then
                If NumFaltas = 0 AndAlso NumFaltasAtestados = 0 Then
                    Continue For
                End If
            End If


            'Acrescentar aqui o número dos dias do Mapa.
            DtemsA.Add(NumFaltas)
            DtemsA.Add(FeriasGozar)

            ' The mixed strings and integers are converted to the column types by the DataTable on
            ' Rows.Add, and AcceptChanges then marks the row as unchanged.
            DTPrincipal.Rows.Add(DtemsA.ToArray)
            DTPrincipal.AcceptChanges()

        Next

        Return DTPrincipal
    End Function
#End Region

#Region "PrintMapa089"
    ''' <summary>
    ''' Returns one row per rubric with values for up to nine payroll sheets. Column FVn holds the
    ''' sum for the sheet number at position n-1 of LNumeros, and Total holds the rounded sum of all
    ''' nine.
    ''' </summary>
    Public Function PrintMapa089(LNumeros As List(Of String), Folhas As DTOFolhaVencimentos, ComDescricaoRubrica As Boolean) As Data.DataTable
        'Declaracao de Variaveis
        Dim dtFinal As New DataTable
        Dim dtsFolhas As New List(Of DataTable)

        dtFinal.Columns.Add("Rubrica", GetType(String))
        dtFinal.Columns.Add("FV1", GetType(Double))
        dtFinal.Columns.Add("FV2", GetType(Double))
        dtFinal.Columns.Add("FV3", GetType(Double))
        dtFinal.Columns.Add("FV4", GetType(Double))
        dtFinal.Columns.Add("FV5", GetType(Double))
        dtFinal.Columns.Add("FV6", GetType(Double))
        dtFinal.Columns.Add("FV7", GetType(Double))
        dtFinal.Columns.Add("FV8", GetType(Double))
        dtFinal.Columns.Add("FV9", GetType(Double))
        dtFinal.Columns.Add("Total", GetType(Double))
        dtFinal.AcceptChanges()

        ' The key is Sigla#Descricao, so rubrics with the same code but different descriptions
        ' stay separate. Each value is a list of one-entry dictionaries, each mapping a sheet
        ' number to one process's rubric total.
        Dim Rubricas As New Dictionary(Of String, List(Of Dictionary(Of Integer, Double)))
        'Dicionario que contem pela ordem como na folha:
        ' -> Pelos codigos dos grupos: todos os valores ja divididos para as 9 folhas, podendo estar a
        ' "0.0" ou com outro valor.
        For Each Proc In Folhas.FolhaVenc_Descricao
            'Para cada processo, estar dividido por grupo: um dictionary inclui todas as keys(grupo) com os
            'respectivos valores da folha (podem ser "0.0")
            For Each Descr_Rub In Proc.FolhaVencDescr_Rubricas
                Dim d As New Dictionary(Of Integer, Double)
                ' A fresh dictionary per rubric entry lets the same sheet number appear many times
                ' under one key without a duplicate-key error.
                d.Add(Proc.Numero_Folha, Descr_Rub.Valor_Total)
                Dim key As String = Descr_Rub.Sigla_Rubrica & "#" & Descr_Rub.Descricao_Rubrica
                If Not Rubricas.ContainsKey(key) Then
                    Dim ls As New List(Of Dictionary(Of Integer, Double))
                    ls.Add(d)
                    Rubricas.Add(key, ls)
                Else
                    Rubricas(key).Add(d)
                End If

            Next
        Next

        Dim N1, N2, N3, N4, N5, N6, N7, N8, N9, Tot As Double
        For Each s In Rubricas.Keys
            N1 = 0
            N2 = 0
            N3 = 0
            N4 = 0
            N5 = 0
            N6 = 0
            N7 = 0
            N8 = 0
            N9 = 0
            Tot = 0

            ' Non-numeric entries in LNumeros are skipped but still use up a position, so their
            ' column stays 0. Positions past the ninth match no Case and are ignored.
            For nFolha = 0 To LNumeros.Count - 1
                Dim nF As String = LNumeros(nFolha)
                If IsNumeric(nF) Then
                    ' Example: with LNumeros = {"3","5"} and entries {3:100.5}, {5:20} and {3:10},
                    ' the result is N1 = 110.5, N2 = 20 and N3 to N9 = 0.
                    For i = 0 To Rubricas(s).Count - 1
                        If Rubricas(s)(i).ContainsKey(CInt(nF)) Then
                            Select Case nFolha
                                Case 0
                                    N1 += Rubricas(s)(i)(CInt(nF))
                                Case 1
                                    N2 += Rubricas(s)(i)(CInt(nF))
                                Case 2
                                    N3 += Rubricas(s)(i)(CInt(nF))
                                Case 3
                                    N4 += Rubricas(s)(i)(CInt(nF))
                                Case 4
                                    N5 += Rubricas(s)(i)(CInt(nF))
                                Case 5
                                    N6 += Rubricas(s)(i)(CInt(nF))
                                Case 6
                                    N7 += Rubricas(s)(i)(CInt(nF))
                                Case 7
                                    N8 += Rubricas(s)(i)(CInt(nF))
                                Case 8
                                    N9 += Rubricas(s)(i)(CInt(nF))
                            End Select
                        End If
                    Next
                End If
            Next

            ' The total is rounded from the unrounded column sums, so it can differ by a cent from
            ' the sum of the rounded columns. Rubrics whose total rounds to 0 get no row.
            Tot = UtilService.Arredonda(N1 + N2 + N3 + N4 + N5 + N6 + N7 + N8 + N9, 2)
            If Not Tot = 0 Then
                Dim Desc As String = ""
                Dim S1() As String = Split(s, "#")
                ' The key is split back on "#". With descriptions the row shows "sigla »
                ' descrição"; otherwise it shows only the sigla.
                If ComDescricaoRubrica Then Desc = S1(0) & " » " & S1(1) Else Desc = S1(0)
                dtFinal.Rows.Add(Desc, UtilService.Arredonda(N1, 2), UtilService.Arredonda(N2, 2), UtilService.Arredonda(N3, 2), UtilService.Arredonda(N4, 2), UtilService.Arredonda(N5, 2), UtilService.Arredonda(N6, 2), UtilService.Arredonda(N7, 2), UtilService.Arredonda(N8, 2), UtilService.Arredonda(N9, 2), Tot)
            End If
        Next


        Return dtFinal
    End Function
#End Region

#Region "PrintMapa090"
    ''' <summary>
    ''' Applies the same regrouping as PrintMapa089, but to discounts calculated for the sheets'
    ''' year, month and funding source. The discounts are keyed by abbreviation and spread over
    ''' seven sheet columns.
    ''' </summary>
    Public Function PrintMapa090(IDEscola As Integer, LNumeros As List(Of String), Folhas As DTOFolhaVencimentos, TratarDiasHorarioIncompleto As Boolean, NIFEscola As String) As Data.DataTable
        'Declaracao de Variaveis
        Dim Util As New UtilVencimentosFolhas
        Dim dtFinal As New DataTable
        Dim dtsFolhas As New List(Of DataTable)

        dtFinal.Columns.Add("Tipo", GetType(String))
        dtFinal.Columns.Add("NF1", GetType(Double))
        dtFinal.Columns.Add("NF2", GetType(Double))
        dtFinal.Columns.Add("NF3", GetType(Double))
        dtFinal.Columns.Add("NF4", GetType(Double))
        dtFinal.Columns.Add("NF5", GetType(Double))
        dtFinal.Columns.Add("NF6", GetType(Double))
        dtFinal.Columns.Add("NF7", GetType(Double))
        dtFinal.Columns.Add("Total", GetType(Double))
        dtFinal.AcceptChanges()

        Dim tiposDesconto As New Dictionary(Of String, List(Of Dictionary(Of Integer, Double)))

        ' Discounts are computed by UtilVencimentosFolhas from the sheet data and school
        ' identifiers rather than read directly; each result carries its sheet number and its list
        ' of discounts.
        Dim Descontos = Util.CalculaFolhasVencimentosDescontos(IDEscola, Folhas.Ano_Folha, Folhas.Mes_Folha, Folhas.Fonte_Financiamento, True, False, TratarDiasHorarioIncompleto, Folhas, NIFEscola)

        For Each processo As DTOFolhaVencimentosDescontos In Descontos
            For Each desconto As DTODescontos In processo.Descontos_Folha
                Dim d As New Dictionary(Of Integer, Double)
                ' Each discount becomes a one-entry dictionary from sheet number to amount,
                ' appended under its abbreviation, so repeated sheet numbers per key are allowed.
                d.Add(processo.Numero_Folha, desconto.Valor_Descontar)
                If Not tiposDesconto.ContainsKey(desconto.Abreviatura) Then
                    Dim ls As New List(Of Dictionary(Of Integer, Double))
                    ls.Add(d)
                    tiposDesconto.Add(desconto.Abreviatura, ls)
                Else
                    tiposDesconto(desconto.Abreviatura).Add(d)
                End If
            Next
        Next

        Dim NF1, NF2, NF3, NF4, NF5, NF6, NF7, Tot As Double

        For Each s In tiposDesconto.Keys
            NF1 = 0
            NF2 = 0
            NF3 = 0
            NF4 = 0
            NF5 = 0
            NF6 = 0
            NF7 = 0
            Tot = 0

            ' Column NFn sums the discounts for the sheet number at position n-1 of LNumeros.
            ' Non-numeric entries leave their column at 0, and positions past the seventh are
            ' ignored.
            For nFolha = 0 To LNumeros.Count - 1
                Dim nF As String = LNumeros(nFolha)
                If IsNumeric(nF) Then
                    For i = 0 To tiposDesconto(s).Count - 1
                        If tiposDesconto(s)(i).ContainsKey(CInt(nF)) Then
                            Select Case nFolha
                                Case 0
                                    NF1 += tiposDesconto(s)(i)(CInt(nF))
                                Case 1
                                    NF2 += tiposDesconto(s)(i)(CInt(nF))
                                Case 2
                                    NF3 += tiposDesconto(s)(i)(CInt(nF))
                                Case 3
                                    NF4 += tiposDesconto(s)(i)(CInt(nF))
                                Case 4
                                    NF5 += tiposDesconto(s)(i)(CInt(nF))
                                Case 5
                                    NF6 += tiposDesconto(s)(i)(CInt(nF))
                                Case 6
                                    NF7 += tiposDesconto(s)(i)(CInt(nF))
                            End Select
                        End If
                    Next
                End If
            Next

            ' As in PrintMapa089, the total is rounded from the unrounded sums, and abbreviations
            ' whose total rounds to 0 are left out.
            Tot = UtilService.Arredonda(NF1 + NF2 + NF3 + NF4 + NF5 + NF6 + NF7, 2)
            If Not Tot = 0 Then dtFinal.Rows.Add(s, UtilService.Arredonda(NF1, 2), UtilService.Arredonda(NF2, 2), UtilService.Arredonda(NF3, 2), UtilService.Arredonda(NF4, 2), UtilService.Arredonda(NF5, 2), UtilService.Arredonda(NF6, 2), UtilService.Arredonda(NF7, 2), Tot)
        Next

        Return dtFinal
    End Function


#End Region

End Class
End Namespace
