Imports SubSonic
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.UtilService

Imports TalroZo.DBServer_SQL
Imports System.Data.SqlClient
Imports System.Web
Imports TalroZo.DATES_
Imports TalroZo.XML_
Imports TalroZo.ReportService
Imports TalroZo.ServiceService
Imports TalroZo.PessoalService_Reports
Imports TalroZo.Pessoal.DocentesService
Imports TalroZo.Pessoal.PessoalService_ServiceReference
Imports System.ServiceModel.Channels
Imports System.ServiceModel
Imports System.Dynamic
Imports System.Linq

Namespace Pessoal
Partial Public Class UtilVencimentosFaltasService

    Private Function CalculaFaltasDescontaParentalidadePorTipo(PKPessoal As Integer,
                                                               PKVencimento As Integer, PKVencimentoOutraFF As Integer, ListaFaltas As String,
                                                               DataInicio As DateTime, DataFim As DateTime,
                                                               TipoTaxa As Integer, ContadorFaltas As Integer, MultiMoeda As Boolean, IdVencimentoOpcional As Integer) As List(Of DTOVencimentoFaltasDescontar)

        Dim ListaFaltasDescontar As New List(Of DTOVencimentoFaltasDescontar)
        Dim UtilService As New UtilService()

        Dim SQL As String =
                DB.Select(
                    FaltasFuncionario.Columns.Pk_FaltaFuncionario, FaltasFuncionario.Columns.Data_Falta,
                    Falta.Columns.Descr) _
                    .From(FaltasFuncionario.Schema) _
                    .InnerJoin(Falta.Pk_FaltaColumn, FaltasFuncionario.Id_FaltaColumn) _
                    .BuildSqlStatement()
        ' ListaFaltas is appended verbatim after IN, so it must already be a bracketed SQL list of
        ' ids.
        SQL &=
                "WHERE  (" & FaltasFuncionario.Columns.Id_Funcionario & " = @PKPessoal) AND (" &
                FaltasFuncionario.Columns.Id_Falta & " IN " & ListaFaltas & ") AND (" &
                UtilService.SQLIsBetweenParam(FaltasFuncionario.Columns.Data_Falta, "@DataInicio", "@DataFim") & ") "
        ' When another salary record exists for the month, absences already tied to it stay
        ' selectable alongside unassigned ones (0).
        If PKVencimentoOutraFF <> 0 Then
            SQL &= " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " IN (0, @PKVencimentoOutraFF)) "
        Else
            ' Only values below -1 select one record: the query receives -1 *
            ' IdVencimentoOpcional, so -7 matches Fk_Vencimento 7. The values -1, 0 and any
            ' positive value fall back to unassigned absences (0) only.
            If IdVencimentoOpcional < -1 Then
                SQL &= " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " = @IdVencimentoOpcional ) "
            Else
                SQL &= " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " = 0) "
            End If
        End If

        'as faltas não podem ser tempo, nem horas
        SQL &=
                "AND ((" & FaltasFuncionario.Columns.Tempo & " = 0 OR " & FaltasFuncionario.Columns.Tempo &
                " IS NULL) AND (" & FaltasFuncionario.Columns.Horas & " = 0 OR " & FaltasFuncionario.Columns.Horas &
                " IS NULL)) "
        ' The order decides which rows survive the cap of 30: ascending keeps the oldest absences,
        ' descending keeps the newest.
        If MultiMoeda Then
            SQL &= "ORDER BY " & FaltasFuncionario.Columns.Data_Falta & " ASC"
        Else
            SQL &= "ORDER BY " & FaltasFuncionario.Columns.Data_Falta & " DESC"
        End If

        Dim DTResults As DataTable = Q(ConnString.SubsonicProviderHelpers.Pessoal, SQL, Parameter("PKPessoal", PKPessoal),
                                       Parameter("PKVencimentoOutraFF", PKVencimentoOutraFF),
                                       Parameter("DataInicio", DataInicio.Date),
                                       Parameter("DataFim", DataFim.Date),
                                       Parameter("IDVencimentoOpcional", -1 * IdVencimentoOpcional))

        For Each DRFalta As DataRow In DTResults.Rows
            ' Checked before incrementing, so at most 30 minus the incoming ContadorFaltas rows
            ' are added. The counter is passed ByVal, so the caller's value is not changed. With
            ' 30 or more on entry the list stays empty.
            If ContadorFaltas >= 30 Then Exit For
            ContadorFaltas += 1

            ' A missing date becomes the 1900 fallback instead of failing the row.
            Dim DataFalta As Date = DataRows.Try(Of Date)(DRFalta, "Data_Falta", New Date(1900, 1, 1)).Date
            ListaFaltasDescontar.Add(New DTOVencimentoFaltasDescontar(0, PKVencimento, DRFalta("PK_FaltaFuncionario"),
                                                                      Dates.To_ddmmyyyy_ZeroPadded(DataFalta),
                                                                      DRFalta("Descr"), TipoTaxa))

        Next

        ' Re-sorted so both modes return newest first, even though the subset kept by the cap
        ' differs.
        If MultiMoeda Then
            Return ListaFaltasDescontar.OrderByDescending(Function(x) CDateMinha(x.Data_Falta).Date).ToList()
        Else
            Return ListaFaltasDescontar
        End If


    End Function

    ''' <summary>
    ''' Work-accident absences for a salary. With PKVencimento 0 a new list is built from the
    ''' absence table; otherwise the list saved for that record is returned as stored.
    ''' </summary>
    Public Function CalculaFaltasDescontaVencimento_AcidentesTrabalho(
            IDEscola As Integer, PKPessoal As Integer, Docente As Boolean, PKVencimento As Integer, Ano As Integer,
            Mes As Integer, TotalDiasFaltasDoenca As Integer, IDVencimentoOpcional As Integer) _
            As List(Of DTOVencimentoFaltasDescontar)

        Dim DTOVecFaltasDescontar As New List(Of DTOVencimentoFaltasDescontar)
        Dim UtilService As New UtilService()
        Dim UtilServiceVencimentos As New UtilVencimentosService()

        If PKVencimento = 0 Then
            If Mes > 12 Then Return DTOVecFaltasDescontar 'se estamos a fazer a consulta de um novo vencimento, o mês não pode ser maior que 12
            Dim MesStr As String = Mes
            If Mes < 10 Then MesStr = "0" & Mes

            'As faltas por acidente de trabalho não são descontadas intervalos superiores a 30 dias

            Dim DataInicio As Date = DateAdd(DateInterval.Month, -4, New Date(Ano, MesStr, 1)).Date
            ' The window covers the four whole months before Mes. For Mes 3 it runs from 1
            ' November of the previous year to the last day of February. A Mes below 1 makes New
            ' Date throw.
            Dim DataFim As Date = DateAdd(DateInterval.Day, -1, New Date(Ano, MesStr, 1)).Date


            ' Looks up another salary record for the same school, person, year and month. Its key
            ' drives the Fk_Vencimento filter below.
            Dim PKVencimentoOutraFF As Integer = UtilServiceVencimentos.DaPKVencimento(IDEscola, PKPessoal, Ano, Mes)

            Dim SQL As String =
                    DB.Select(
                        FaltasFuncionario.Columns.Pk_FaltaFuncionario, FaltasFuncionario.Columns.Data_Falta,
                        FaltasFuncionario.Columns.Tempo,
                        FaltasFuncionario.Columns.Horas, FaltasFuncionario.Columns.MeioDia, Falta.Columns.Descr) _
                        .From(FaltasFuncionario.Schema) _
                        .InnerJoin(Falta.Pk_FaltaColumn, FaltasFuncionario.Id_FaltaColumn) _
                        .BuildSqlStatement()
            ' Only absence types with CodME 12 are read.
            SQL &=
                    "WHERE  (" & FaltasFuncionario.Columns.Id_Funcionario & " = @PKPessoal) AND (" & Falta.Columns.CodME & " = 12) AND (" &
                    New UtilService().SQLIsBetweenParam(FaltasFuncionario.Columns.Data_Falta, "@DataInicio",
                                                        "@DataFim") & ") "
            If PKVencimentoOutraFF <> 0 Then
                SQL &= " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " IN (0, @PKVencimentoOutraFF)) "
            Else
                If IDVencimentoOpcional < -1 Then
                    SQL &= " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " = @IDVencimentoOpcional ) "
                Else
                    SQL &= " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " = 0) "
                End If

            End If

            ' Newest first, so the cap drops the oldest absences in the window.
            SQL &= "ORDER BY " & FaltasFuncionario.Columns.Data_Falta & " DESC"

            Dim DTResults As DataTable = Q(ConnString.SubsonicProviderHelpers.Pessoal, SQL, Parameter("PKPessoal", PKPessoal),
                                           Parameter("PKVencimentoOutraFF", PKVencimentoOutraFF),
                                           Parameter("DataInicio", DataInicio.Date),
                                           Parameter("DataFim", DataFim.Date),
                                           Parameter("IDVencimentoOpcional", -1 * IDVencimentoOpcional))

            Dim ContadorFaltas As Integer = 0

            For Each DRFalta As DataRow In DTResults.Rows
                If ContadorFaltas >= 30 Then Exit For
                ' Sick days already counted share the same limit. With TotalDiasFaltasDoenca 22,
                ' at most 8 absences are added; with 30 or more, none are added.
                If (ContadorFaltas + TotalDiasFaltasDoenca) >= 30 Then Exit For

                ' Stays 0 for a full-day absence; only partial absences carry hours.
                Dim TotalHorasFalta As Double = 0

                Dim DataFalta As Date = DataRows.Try(Of Date)(DRFalta, "Data_Falta", New Date(1900, 1, 1)).Date
                ContadorFaltas += 1

                'apanha todas as faltas que não possam ter tempos
                If Docente Then
                    ' Teachers are measured in Tempo; others in Horas plus the yearly half-day
                    ' hours when MeioDia is set. Null fields add nothing.
                    If (DRFalta("Tempo") IsNot DBNull.Value) Then
                        TotalHorasFalta += DataRows.Try(DRFalta, "Tempo", 0)
                    End If
                Else
                    If (DRFalta("Horas") IsNot DBNull.Value) Then
                        TotalHorasFalta += DataRows.Try(DRFalta, "Horas", 0)
                    End If

                    If (DRFalta("MeioDia") IsNot DBNull.Value) Then
                        If CBool(DRFalta("MeioDia")) Then
                            TotalHorasFalta += GetHorasMeiosDias(Ano)
                        End If
                    End If
                End If

                DTOVecFaltasDescontar.Add(
                    New DTOVencimentoFaltasDescontar(0, PKVencimento, DataRows.Try(DRFalta, "PK_FaltaFuncionario", 0),
                                                     Dates.To_ddmmyyyy_ZeroPadded(DataFalta),
                                                     DataRows.Try(Of String)(DRFalta, "Descr", ""), TotalHorasFalta))


            Next 'fim leitura tabela faltas

            'A Falta por acidente de trabalho tem que chamar a validação das faltas que descontamp ara o tempo as passas para dias
            CheckPKFaltasFuncionariosPassarTemposDias(DTOVecFaltasDescontar, Ano)


        Else 'quando o pkvencimento existe o segmento busca os dados do DB
            ' Outer joins keep saved rows whose absence or absence type no longer exists, and
            ' these get placeholders instead of being dropped. With a descending order in SQL
            ' Server, null dates sort last.
            Dim DS As DataSet = _
                DB.Select( _
                    VencimentosAcidentesFalta.Columns.Pk_VencimentoAcidenteFalta, _
                    VencimentosAcidentesFalta.Columns.Fk_FaltaFuncionario, _
                    VencimentosAcidentesFalta.Columns.TemposHoras, _
                    FaltasFuncionario.Columns.Data_Falta, _
                    Falta.Columns.Descr) _
                .From(VencimentosAcidentesFalta.Schema) _
                .LeftOuterJoin(FaltasFuncionario.Pk_FaltaFuncionarioColumn, VencimentosAcidentesFalta.Fk_FaltaFuncionarioColumn) _
                .LeftOuterJoin(Falta.Pk_FaltaColumn, FaltasFuncionario.Id_FaltaColumn) _
                .Where(VencimentosAcidentesFalta.Columns.Fk_Vencimento).IsEqualTo(PKVencimento) _
                .OrderDesc(FaltasFuncionario.Columns.Data_Falta) _
                .ExecuteDataSet()

            For Each DR As DataRow In DS.Tables(0).Rows
                Dim DataFalta_DB As String = "--"
                Dim DescricaoFalta_DB As String = "« Falta Apagada »"
                If DR("Data_Falta") IsNot DBNull.Value Then DataFalta_DB = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(Of Date)(DR, "Data_Falta", New Date(1900, 1, 1)))
                If DR("Descr") IsNot DBNull.Value Then DescricaoFalta_DB = DataRows.Try(Of String)(DR, "Descr", "")

                DTOVecFaltasDescontar.Add(New DTOVencimentoFaltasDescontar( _
                                                    DataRows.Try(DR, "Pk_VencimentoAcidenteFalta", 0), PKVencimento, DataRows.Try(DR, "FK_FaltaFuncionario", 0), _
                                                    DataFalta_DB, DescricaoFalta_DB, DataRows.Try(Of Double)(DR, "TemposHoras", 0)))


            Next


        End If
        Return DTOVecFaltasDescontar

    End Function


    ''' <summary>
    ''' Calcula as faltas a descontar no vencimento em caso do Motivo ser Doença PERDA DE 1/10 do vencimento (os dias descontados excluindo os consecutivos quando há atestado de doença tem que ser registada as datas como observação)
    ''' </summary>
    ''' <param name="Docente"></param>    
    ''' <param name="DescontaSS"></param>   
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalculaFaltasDescontaDoenca_PerdaVencimento(ByVal PKPessoal As Integer, ByVal PKVencimento As Integer, ByVal Docente As Boolean, ByVal Ano As Integer, ByVal Mes As Integer, ByVal DescontaSS As Boolean) As List(Of DateTime)
        ' Returns plain dates and never reads saved rows. When PKVencimento is not 0 the list
        ' comes back empty.
        Dim ListaDatasPerdaDoencaVencimento As New List(Of DateTime)
        Dim UtilService As New UtilService()

        If PKVencimento = 0 Then

            Dim DataInicio As String = ""
            Dim DataFim As String = ""


            ' The window starts one month before 1 January of Ano, that is 1 December of the
            ' previous year, and ends the day before the 1st of Mes. For Mes 1 it covers December
            ' only.
            DataInicio = DateAdd(DateInterval.Month, -1, CDateMinha("01-01-" & Ano)).ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture)

            DataFim = DateAdd(DateInterval.Day, -1, CDateMinha("01-" & If(Mes < 10, "0", "") & Mes & "-" & Ano)).ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture)

            'As faltas de Doença serão descontadas a dois dias: S| e F até que a soma dos dias atinja 12 no ano, sendo que a 13º já fica a 100% de desconto
            'Condições que no momento do cálculo do desconto terá que validar:
            '   1 Selecionar somente Faltas do tipo doença por:
            '   - Faltas com consequencia = 2 (doença sem atestado médico); 3 (doença sem declaração)
            '   - Faltas do tipo doença que tenham Descontapercentagem menor que 1, tambem descontam a 1/3 para docentes e não docentes

            'A função DescontaDoença vai buscar o valor das Faltas com Justificação a sim ou SIndirect, que não tenham documento anexo.

            Dim SQLFaltas As String = DaListaFaltasDescontamDoenca(DescontaSS)

            ' These absence types are skipped before counting, so they never use up any of the 30.
            Dim ListaIdsFaltasNaoDescontamDoenca As List(Of Integer) = DaListaFaltasNaoDescontaParaDoenca_PerdaVencimento30Dias()

            'Faz a select com todos os registos que entram para o cáclulo de faltas a descontar
            Dim SQL As String = _
                DB.Select(FaltasFuncionario.Columns.Id_Falta, FaltasFuncionario.Columns.Pk_FaltaFuncionario, FaltasFuncionario.Columns.Data_Falta, FaltasFuncionario.Columns.Tempo, _
                            FaltasFuncionario.Columns.Horas, FaltasFuncionario.Columns.MeioDia, Falta.Columns.Descr, FaltasFuncionario.Columns.Fk_Vencimento) _
                    .From(FaltasFuncionario.Schema) _
                    .InnerJoin(Falta.Pk_FaltaColumn, FaltasFuncionario.Id_FaltaColumn) _
                    .BuildSqlStatement()
            ' The dates are sent as strings and converted by SQL Server with style 105
            ' (dd-mm-yyyy), so the culture that turned them into text must produce that order.
            SQL &= "WHERE (" & FaltasFuncionario.Columns.Id_Funcionario & " = @PKPessoal) AND (" & FaltasFuncionario.Columns.Id_Falta & " IN " & SQLFaltas & ") AND (" & FaltasFuncionario.Columns.Data_Falta & " BETWEEN CONVERT(DATETIME,@DataInicio,105) AND CONVERT(DATETIME,@DataFim,105)) "
            ' Ascending here, unlike the other queries, so the cap keeps the earliest absences of
            ' the window.
            SQL &= "ORDER BY " & FaltasFuncionario.Columns.Data_Falta

            Dim DTResults As DataTable = Q(ConnString.SubsonicProviderHelpers.Pessoal, SQL, Parameter("PKPessoal", PKPessoal), Parameter("DataInicio", DataInicio), Parameter("DataFim", DataFim))


            'Com a lista de faltas dentro das condições indicadas, vamos iterar todas essas faltas
            Dim ContadorFaltas As Integer = 0

            For Each DRFalta As DataRow In DTResults.Rows

                If ListaIdsFaltasNaoDescontamDoenca.Contains(CInt(DRFalta("Id_Falta"))) Then Continue For
                If ContadorFaltas >= 30 Then Exit For
                ContadorFaltas += 1
                Dim FaltaDeVencimento As Boolean = False

                'Só verifica a falta que não pertença a outro vencimento
                If Not DRFalta("Fk_Vencimento") Is DBNull.Value Then
                    ' Absences already linked to a salary record still count toward the 30 but add
                    ' no date. A null link counts as unlinked. The query itself does not filter on
                    ' Fk_Vencimento; the check is done here.
                    If CInt(DRFalta("FK_Vencimento")) <> 0 Then FaltaDeVencimento = True
                End If

                If Not FaltaDeVencimento Then

                    Dim DataFalta As DateTime = CDateMinha(DRFalta("Data_Falta"))
                    ListaDatasPerdaDoencaVencimento.Add(DataFalta)

                End If
            Next


        End If

        Return ListaDatasPerdaDoencaVencimento

    End Function

    ''' <summary>
    ''' Sick-leave deductions. With PKVencimento 0 the list is computed from the absences in the
    ''' four months before Mes; otherwise the saved list for that record is returned.
    ''' </summary>
    Public Function CalculaFaltasDescontaVencimento_Doenca(IDEscola As Integer, PKPessoal As Integer, PKVencimento As Integer, Docente As Boolean, Ano As Integer, Mes As Integer, DescontaSS As Boolean, IdVencimentoOpcional As Integer) As List(Of DTOVencimentoFaltasDescontar)
        Dim ListaFaltasDescontarDoenca As New List(Of DTOVencimentoFaltasDescontar)
        Dim UtilService As New UtilService()
        Dim UtilServiceVencimentos As New UtilVencimentosService()
        Dim PessoalService As New PessoalService()

        If PKVencimento = 0 Then
            If Mes > 12 Then Return ListaFaltasDescontarDoenca

            Dim DataInicio As String = ""
            Dim DataFim As String = ""

            Dim MesStr As String = Mes

            Dim PKVencimentoOutraFF As Integer = UtilServiceVencimentos.DaPKVencimento(IDEscola, PKPessoal, Ano, Mes)

            If Mes < 10 Then
                MesStr = "0" & Mes
            End If

            'No método antigo identificado como DoençaAntigo, o primeiro dia de desconto é calculado consoante o mês anterior fosse de férias. 
            'Agora A partir de 2008/09/03 o primeiro dia é o primeiro de cada mês.

            DataInicio = DateAdd(DateInterval.Month, -4, CDateMinha("01-" & MesStr & "-" & Ano)).ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture)

            ' Same four-month window as for work accidents, kept as strings for the style 105
            ' conversion in the query.
            DataFim = DateAdd(DateInterval.Day, -1, CDateMinha("01-" & MesStr & "-" & Ano)).ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture)


            'As faltas de Doença serão descontadas a dois dias: S| e F até que a soma dos dias atinja 12 no ano, sendo que a 13º já fica a 100% de desconto
            'Condições que no momento do cálculo do desconto terá que validar:
            '   1 Selecionar somente Faltas do tipo doença por:
            '   - Faltas com consequencia = 2 (doença sem atestado médico); 3 (doença sem declaração)
            '   - Faltas do tipo doença que tenham Descontapercentagem menor que 1, tambem descontam a 1/3 para docentes e não docentes

            'A função DescontaDoença vai buscar o valor das Faltas com Justificação a sim ou SIndirect, que não tenham documento anexo.

            Dim ListaFaltas As String = DaListaFaltasDescontamDoenca(DescontaSS)

            Dim SQLFaltasItems As String = _
                        DB.Select(FaltasFuncionario.Columns.Pk_FaltaFuncionario, FaltasFuncionario.Columns.Data_Falta, FaltasFuncionario.Columns.Tempo, FaltasFuncionario.Columns.Horas, _
                                    FaltasFuncionario.Columns.MeioDia, Falta.Columns.Descr) _
                            .From(FaltasFuncionario.Schema) _
                            .InnerJoin(Falta.Pk_FaltaColumn, FaltasFuncionario.Id_FaltaColumn) _
                            .BuildSqlStatement()
            SQLFaltasItems &= "WHERE (" & FaltasFuncionario.Columns.Id_Funcionario & " = @PKPessoal) AND (" & FaltasFuncionario.Columns.Id_Falta & " IN " & ListaFaltas & ") AND (" & FaltasFuncionario.Columns.Data_Falta & " BETWEEN CONVERT(DATETIME,@DataInicio,105) AND CONVERT(DATETIME,@DataFim,105)) "
            If PKVencimentoOutraFF <> 0 Then
                SQLFaltasItems &= " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " IN (0, @PKVencimentoOutraFF)) "
            Else
                If IdVencimentoOpcional < -1 Then
                    SQLFaltasItems &= " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " = @IdVencimentoOpcional) "
                Else
                    SQLFaltasItems &= " AND (" & FaltasFuncionario.Columns.Fk_Vencimento & " = 0) "
                End If
            End If

            SQLFaltasItems &= "ORDER BY " & FaltasFuncionario.Columns.Data_Falta & " DESC"

            Dim DTResultsDoenca As DataTable = Q(ConnString.SubsonicProviderHelpers.Pessoal, SQLFaltasItems, Parameter("PKPessoal", PKPessoal), Parameter("PKVencimentoOutraFF", PKVencimentoOutraFF),
                                           Parameter("DataInicio", DataInicio), Parameter("DataFim", DataFim), Parameter("IDVencimentoOpcional", -1 * IdVencimentoOpcional))

            Dim ContadorFaltas As Integer = 0
            Dim ValidacaoContarFaltas As Boolean = False

            'Enquanto o Ano for menor que 2013; Fazer a contagem dos dias a descontar sem ter em conta perder o total de dias de doença
            Select Case Ano
                ' Mes is at most 12 on this path, so only January 2013 keeps the cap of 30. From
                ' February 2013 onwards the count is unlimited.
                Case 2013
                    If Mes <> 1 AndAlso Mes <> 21 AndAlso Mes <> 31 AndAlso Mes <> 41 Then
                        ValidacaoContarFaltas = True
                    End If
                Case Is > 2013
                    ValidacaoContarFaltas = True
            End Select


            For Each DRFalta As DataRow In DTResultsDoenca.Rows
                Dim PerdeDoVencimento As Boolean = True
                ' Exits only when 30 rows are reached and ValidacaoContarFaltas is False. When it
                ' is True, every row of the window is added with no cap.
                If Not (ContadorFaltas < 30 OrElse ValidacaoContarFaltas) Then Exit For
                ContadorFaltas += 1

                Dim TotalHorasFalta As Double = 0
                Dim DataFalta As DateTime = CDateMinha(DRFalta("Data_Falta"))

                ' Same measure as for work accidents: Tempo for teachers, Horas plus half-day
                ' hours for others.
                If Docente Then
                    If (DRFalta("Tempo") IsNot DBNull.Value) Then
                        TotalHorasFalta += CInt(DRFalta("Tempo"))
                    End If
                Else
                    If (DRFalta("Horas") IsNot DBNull.Value) Then
                        TotalHorasFalta += CInt(DRFalta("Horas"))
                    End If

                    If (DRFalta("MeioDia") IsNot DBNull.Value) Then
                        If CBool(DRFalta("MeioDia")) Then
                            TotalHorasFalta += GetHorasMeiosDias(Ano)
                        End If
                    End If
                End If

                ' PerdeDoVencimento is always True on this path.
                ListaFaltasDescontarDoenca.Add(New DTOVencimentoFaltasDescontar(0, PKVencimento, DRFalta("PK_FaltaFuncionario"), Dates.To_ddmmyyyy_ZeroPadded(DataFalta), DRFalta("Descr"), TotalHorasFalta, PerdeDoVencimento))
            Next

        Else
            Dim DSDB As DataSet = _
                DB.Select(VencimentosDoencaFalta.Columns.Pk_VencimentoDoencaFalta, VencimentosDoencaFalta.Columns.Fk_FaltaFuncionario, _
                          VencimentosDoencaFalta.Columns.TemposHoras, FaltasFuncionario.Columns.Data_Falta, Falta.Columns.Descr) _
                .From(VencimentosDoencaFalta.Schema) _
                .LeftOuterJoin(FaltasFuncionario.Pk_FaltaFuncionarioColumn, VencimentosDoencaFalta.Fk_FaltaFuncionarioColumn) _
                .LeftOuterJoin(Falta.Pk_FaltaColumn, FaltasFuncionario.Id_FaltaColumn) _
                .Where(VencimentosDoencaFalta.Columns.Fk_Vencimento).IsEqualTo(PKVencimento).OrderDesc(FaltasFuncionario.Columns.Data_Falta) _
                .ExecuteDataSet()

            For Each DR As DataRow In DSDB.Tables(0).Rows
                Dim DataFalta_DB As String = "--"
                Dim DescricaoFalta_DB As String = "« Falta Apagada »"
                Dim PKVencimentoDoencaFalta As Integer = DataRows.Try(DR, "Pk_VencimentoDoencaFalta", 0)
                If DR("Data_Falta") IsNot DBNull.Value Then DataFalta_DB = Dates.To_ddmmyyyy_ZeroPadded(CDateMinha(DR("Data_Falta")))
                If DR("Descr") IsNot DBNull.Value Then DescricaoFalta_DB = DR("Descr")

                If DataFalta_DB = "--" Then 'Verifica se a falta foi apagada por ter sido duplicada
                    'Com o PK do vencimento da tabela VencimentosDoença
                    Dim ListaInfo As List(Of String) = (New FaltasService).GetInfoFaltaApagadaComVencimento(PKPessoal, 0, 0, 0, PKVencimentoDoencaFalta, 0, 0)
                    If Trim(ListaInfo(0)) <> "" Then
                        ' The trailing " *" marks a date recovered from the deleted-absence
                        ' information, not from the absence table.
                        DataFalta_DB = ListaInfo(0) & " *"
                        DescricaoFalta_DB = ListaInfo(1) & " (Falta Apagada » " & ListaInfo(2) & ")"
                    End If
                End If

                'Não há validação, a informação já vem do DB
                ListaFaltasDescontarDoenca.Add(New DTOVencimentoFaltasDescontar(PKVencimentoDoencaFalta, PKVencimento, DR("FK_FaltaFuncionario"), DataFalta_DB, DescricaoFalta_DB, DR("TemposHoras")))
            Next

        End If


        Return ListaFaltasDescontarDoenca
    End Function

End Class


End Namespace
