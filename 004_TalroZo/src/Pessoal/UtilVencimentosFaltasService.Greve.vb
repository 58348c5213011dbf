' Builds and saves lists of staff absences tied to a salary record, covering absence code 49
' (strike) and the parentalidade absence types. When no salary key is given, it reads absences
' from the four months before the requested month and turns them into DTOVencimentoFaltasDescontar
' items. When a key is given, it reloads the items already stored against that salary record and
' rebuilds the date and description of deleted absences through FaltasService. The two save
' routines store every item marked for deduction and then delete the stored rows for that salary
' key that were not just saved. Callers must therefore pass the complete list on every save.
Imports SubSonic
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.HttpContext

Imports TalroZo.VencimentoService
Imports TalroZo.DALDTOs
Imports i9.Services


Namespace Pessoal

    Partial Public Class UtilVencimentosFaltasService

        ''' <summary>
        ''' Returns a pair of lists. Item1 holds the absences to deduct. Item2 holds at most one
        ''' extra day-31 absence, listed but given zero hours. A zero PKVencimento recomputes the
        ''' lists from raw absences; any other value reloads the stored rows, and in that case Item2
        ''' is always empty.
        ''' </summary>
        Public Function CalculaFaltasDescontaVencimento_Greve(ByVal IDEscola As Integer, ByVal PKPessoal As Integer, ByVal Docente As Boolean, ByVal PKVencimento As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal IdVencimentoOpcional As Integer) As Tuple(Of List(Of DTOVencimentoFaltasDescontar), List(Of DTOVencimentoFaltasDescontar))
            Dim newL As New List(Of DTOVencimentoFaltasDescontar)
            Dim newL_SemDesconto As New List(Of DTOVencimentoFaltasDescontar)
            Dim UtilSvc As New GLOBAL_.UtilService
            Dim UtilVencSvc As New UtilVencimentosService
            Dim UtilService As New GLOBAL_.UtilService
            If PKVencimento = 0 Then
                ' A month above 12 yields two empty lists with no query.
                If Mes > 12 Then
                    Return Tuple.Create(newL, newL_SemDesconto)
                End If
                Dim DataInicio As String = ""
                Dim DataFim As String = ""
                ' Zero-pads the month so the date text reads dd-MM-yyyy. For example, Mes 3 with
                ' Ano 2024 gives "01-03-2024".
                Dim AuxMes As String = Mes
                If Mes < 10 Then AuxMes = "0" & Mes
                ' The window runs from four months before the first of the month to the day before
                ' it. For Mes 3 and Ano 2024 that is 01-11-2023 to 29-02-2024. Both ends use the
                ' dd-MM-yyyy format because the query parses them with CONVERT style 105.
                DataInicio = DateAdd(DateInterval.Month, -4, GLOBAL_.UtilService.CDateMinha("01" & "-" & AuxMes & "-" & Ano)).ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture)
                DataFim = DateAdd(DateInterval.Day, -1, GLOBAL_.UtilService.CDateMinha("01" & "-" & AuxMes & "-" & Ano)).ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture)

                Dim PKVencimentoOutraFF As Integer
                ' A nonzero result here widens the Fk_Vencimento filter below to also accept
                ' absences already linked to that salary.
                PKVencimentoOutraFF = UtilVencSvc.DaPKVencimento(IDEscola, PKPessoal, Ano, Mes)

                Dim Falta49 As String = "(49)" ' Greve Estágio == Doentes, Acidentes de Trabalho Ou Doenças Profissionais
                Dim sSQL As String
                ' The WHERE clause is appended as raw text after BuildSqlStatement, so the built
                ' statement must end without its own WHERE or ORDER BY.
                sSQL = GalmelioDal.DALPESSOAL.DB.Select(FaltasFuncionario.Columns.Pk_FaltaFuncionario, FaltasFuncionario.Columns.Data_Falta, FaltasFuncionario.Columns.Tempo, FaltasFuncionario.Columns.Horas, FaltasFuncionario.Columns.MeioDia, Falta.Columns.Descr, FaltasFuncionario.Columns.FaltaComponenteLetiva) _
                        .From(FaltasFuncionario.Schema) _
                        .InnerJoin(Falta.Pk_FaltaColumn, FaltasFuncionario.Id_FaltaColumn) _
                        .BuildSqlStatement()
                ' The code list in Falta49 is pasted into the SQL as literal text. The person and
                ' the dates go in as parameters.
                sSQL += "WHERE (" & FaltasFuncionario.Columns.Id_Funcionario & " = @PKPessoal) AND (" _
                     & FaltasFuncionario.Columns.Id_Falta & " IN " & Falta49 & ") AND (" _
                       & FaltasFuncionario.Columns.Data_Falta & " BETWEEN CONVERT(DATETIME,@DataInicio,105) AND CONVERT(DATETIME,@DataFim,105)) "

                ' Picks which absences are eligible. With a nonzero PKVencimentoOutraFF, both
                ' unlinked absences (0) and absences linked to that salary qualify. Otherwise an
                ' IdVencimentoOpcional below -1 selects absences linked to its negation, since it
                ' is passed multiplied by -1 (-7 becomes 7). Any other value keeps only unlinked
                ' absences.
                If PKVencimentoOutraFF <> 0 Then
                    sSQL += " AND (" + FaltasFuncionario.Columns.Fk_Vencimento + " IN (0, @PKVencimentoOutraFF)) "
                Else
                    If IdVencimentoOpcional < -1 Then
                        sSQL += " AND (" + FaltasFuncionario.Columns.Fk_Vencimento + " = @IdVencimentoOpcional) "
                    Else
                        sSQL += " AND (" + FaltasFuncionario.Columns.Fk_Vencimento + " = 0) "

                    End If

                End If
                ' Ascending date order makes the earliest working days count first toward the
                ' 30-day cap.
                sSQL += "ORDER BY " + FaltasFuncionario.Columns.Data_Falta + " ASC"

                Dim dsR As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSQL, SQL.Parameter("PKPessoal", PKPessoal), SQL.Parameter("PKVencimentoOutraFF", PKVencimentoOutraFF), SQL.Parameter("DataInicio", DataInicio), SQL.Parameter("DataFim", DataFim), SQL.Parameter("IDVencimentoOpcional", IdVencimentoOpcional * -1))

                'Criar a lista de faltas a descontar
                Dim LbNumeroDias As Integer = 0
                ' LbNumeroDias counts only weekday, non-holiday absences already added to newL.
                For Each R As DataRow In dsR.Rows
                    Dim HorasFalta As Double = 0
                    ' A missing date falls back to 1900-01-01 and is then tested like any other
                    ' day.
                    Dim DataFalta As Date = R.Try(Of Date)("Data_Falta", New Date(1900, 1, 1)).Date

                    ' The check runs before the current row is counted, so the row found here is
                    ' never added to newL. If the count is exactly 30 and this row falls on a
                    ' working 31st, it goes to the second list. HorasFalta is still 0 for that
                    ' row, so it carries no hours.
                    If LbNumeroDias >= 30 Then
                        ' sai
                        If LbNumeroDias = 30 Then
                            'verifica se é dia 31 e se já não tem tempos suficientes. Se for acrescenta mais um dia e desconta 8h ou 5h, conforme os dias que está a faltar.
                            If DataFalta.Day = 31 Then
                                ' um teste para não acrescentar ao sábado ou domingo, as faltas aos fins de semana já forçam o calculo a continuar até completar os 30 dias..
                                If DataFalta.DayOfWeek <> DayOfWeek.Saturday And DataFalta.DayOfWeek <> DayOfWeek.Sunday And Not New TabelasGeraisService().CheckFeriado(DataFalta, Ano) Then
                                    newL_SemDesconto.Add(New DTOVencimentoFaltasDescontar(0, PKVencimento, R("PK_FaltaFuncionario"), DataFalta.To_ddmmyyyy_ZeroPadded, R("Descr"), HorasFalta, True, -1, False, 0))
                                End If
                            End If
                        End If
                        Exit For
                    End If

                    ' A missing or unreadable FaltaComponenteLetiva counts as True. The last DTO
                    ' argument is then 0 for True and 1 for False.
                    Dim TipoR As Boolean = UtilService.TryGetValue(Of Boolean)(R("FaltaComponenteLetiva"), True)

                    ' Weekend and holiday absences are skipped entirely: they are neither counted
                    ' nor listed. A new TabelasGeraisService is created for each row.
                    If DataFalta.DayOfWeek <> DayOfWeek.Saturday And DataFalta.DayOfWeek <> DayOfWeek.Sunday And Not New TabelasGeraisService().CheckFeriado(DataFalta, Ano) Then
                        LbNumeroDias += 1 ' Incrementa

                        ' Teachers are charged the Tempo column. Other staff are charged Horas
                        ' plus, on a half-day, the year's value from GetHorasMeiosDias. For
                        ' example, Horas 0 with MeioDia True gives just the half-day hours.
                        If Docente Then
                            If R("Tempo") IsNot DBNull.Value Then HorasFalta += CInt(R("Tempo"))
                        Else
                            If R("Horas") IsNot DBNull.Value Then HorasFalta += CInt(R("Horas"))
                            If R("MeioDia") IsNot DBNull.Value Then
                                If R("MeioDia") Then HorasFalta += GetHorasMeiosDias(Ano)
                            End If
                        End If

                        ' The first argument 0 marks the item as not yet stored. PKVencimento is
                        ' also 0 on this path.
                        newL.Add(New DTOVencimentoFaltasDescontar(0, PKVencimento, R("PK_FaltaFuncionario"), DataFalta.To_ddmmyyyy_ZeroPadded, R("Descr"), HorasFalta, True, -1, False, If(TipoR, 0, 1)))
                    End If
                Next

                ' CHECKS para colocar as faltas sem vencimento que respeitam o mês seguinte no mês com vencimento
                CheckPKFaltasFuncionariosPassarTemposDias(newL, Ano)

            Else

                ' tiene vencimento gravado no calculo generico
                Dim ds As DataSet = GalmelioDal.DALPESSOAL.DB.Select(VencimentosBaseFaltasGreve.Columns.Pk_VencimentoBaseFaltaGreve, VencimentosBaseFaltasGreve.Columns.Fk_FaltaFuncionario, VencimentosBaseFaltasGreve.Columns.TemposHoras, FaltasFuncionario.Columns.Data_Falta, Falta.Columns.Descr, FaltasFuncionario.Columns.FaltaComponenteLetiva) _
                        .From(VencimentosBaseFaltasGreve.Schema) _
                        .LeftOuterJoin(FaltasFuncionario.Pk_FaltaFuncionarioColumn, VencimentosBaseFaltasGreve.Fk_FaltaFuncionarioColumn) _
                        .LeftOuterJoin(Falta.Pk_FaltaColumn, FaltasFuncionario.Id_FaltaColumn) _
                        .Where(VencimentosBaseFaltasGreve.Columns.Fk_Vencimento).IsEqualTo(PKVencimento) _
                        .OrderDesc(FaltasFuncionario.Columns.Data_Falta) _
                        .ExecuteDataSet()

                ' A instrução do update do estado da faltas férias e faltassubsídio não é possível aqui, faz-se com novo código
                For Each r As DataRow In ds.Tables(0).Rows

                    ' Default values used when the left joins find no absence row, meaning the
                    ' absence was deleted after being stored.
                    Dim DataFalta As String = "--"
                    Dim DescrFalta As String = "« Falta Apagada »"

                    ' The stored row's own key doubles as the lookup key for deleted absences and
                    ' as the item's key for later saves.
                    Dim PkNewDisc As Integer = r.Try("Pk_VencimentoBaseFaltaGreve", 0)
                    If r("Data_Falta") IsNot DBNull.Value Then DataFalta = GLOBAL_.UtilService.CDateMinha(r("Data_Falta")).To_ddmmyyyy_ZeroPadded
                    If r("Descr") IsNot DBNull.Value Then DescrFalta = r("Descr")

                    Dim TipoR As Boolean = UtilService.TryGetValue(Of Boolean)(r("FaltaComponenteLetiva"), True)

                    ' For a deleted absence, FaltasService is queried with the stored key in the
                    ' second position. Index 0 of the result is always read. Indexes 1 and 2 are
                    ' read only when index 0 is non-blank, and the date then gets a trailing " *".
                    If DataFalta = "--" Then
                        Dim DadosFF As List(Of String) = (New FaltasService).GetInfoFaltaApagadaComVencimento(PKPessoal, PkNewDisc, 0, 0, 0, 0, 0)
                        If Trim(DadosFF(0)) <> "" Then
                            DataFalta = DadosFF(0) & " *"
                            DescrFalta = DadosFF(1) & " (Falta Apagada » " & DadosFF(2) & ")"
                        End If
                    End If

                    ' A missing TemposHoras becomes 0. Items are added newest first, following the
                    ' descending date order of the query.
                    newL.Add(New DTOVencimentoFaltasDescontar(PkNewDisc, PKVencimento, r.Try("FK_FaltaFuncionario", 0), DataFalta, DescrFalta, r.Try(Of Double)("TemposHoras", 0), True, -1, False, If(TipoR, 0, 1)))

                Next
            End If
            Return Tuple.Create(newL, newL_SemDesconto)
        End Function

        ''' <summary>
        ''' Stores each item whose Descontar_Falta is true in VencimentosBaseFaltasInjustificada,
        ''' building the record from the item's key and collecting each saved key. It then deletes
        ''' the rows of this salary whose keys were not collected. An item left unmarked therefore
        ''' has its stored row removed.
        ''' </summary>
        Public Sub GravaListaFaltasVencBase_Injustificadas(ByVal L As List(Of DTOVencimentoFaltasDescontar), ByVal PKVencimento As Integer, ByVal LogUtilizadorIP As String)
            'primeiro grava e depois apaga por não estar na lista
            Dim listaGravadas As New List(Of Integer)
            For Each i In L
                If i.Descontar_Falta Then
                    Dim newVB As New GalmelioDal.DALPESSOAL.VencimentosBaseFaltasInjustificada(i.PK_VencimentoFaltaDescontar)
                    newVB.Fk_Vencimento = PKVencimento
                    newVB.Fk_FaltaFuncionario = i.FK_FaltaFuncionario
                    newVB.TemposHoras = i.Numero_Tempos
                    newVB.Save(LogUtilizadorIP)
                    listaGravadas.Add(newVB.Pk_VencimentoBaseFaltaInjustificada)
                End If
            Next

            ' Selects only rows of this salary that were not just saved, so rows belonging to
            ' other salaries are left alone.
            Dim ds As DataSet = GalmelioDal.DALPESSOAL.DB.Select(VencimentosBaseFaltasInjustificada.Columns.Pk_VencimentoBaseFaltaInjustificada) _
                    .From(VencimentosBaseFaltasInjustificada.Schema) _
                    .Where(VencimentosBaseFaltasInjustificada.Columns.Pk_VencimentoBaseFaltaInjustificada).NotIn(listaGravadas) _
                    .And(VencimentosBaseFaltasInjustificada.Columns.Fk_Vencimento).IsEqualTo(PKVencimento) _
                    .ExecuteDataSet

            For Each r As DataRow In ds.Tables(0).Rows
                ' Deletes the leftover rows one at a time by primary key.
                ActiveRecord(Of VencimentosBaseFaltasInjustificada).Delete(CInt(r("Pk_VencimentoBaseFaltaInjustificada")))
            Next
        End Sub

        ''' <summary>
        ''' Same save-then-prune sequence as the routine above, applied to VencimentosDoencaFalta.
        ''' </summary>
        Public Sub GravaListaFaltasVencimentoDoenca(ByVal L As List(Of DTOVencimentoFaltasDescontar), ByVal PKVencimento As Integer, ByVal LogUtilizadorIP As String)
            'primeiro grava e depois apaga por não estar na lista
            Dim listaGravadas As New List(Of Integer)
            For Each i In L
                If i.Descontar_Falta Then
                    ' The record is built from the item's key, and the key it holds after Save is
                    ' the one kept in listaGravadas.
                    Dim vdf As New VencimentosDoencaFalta(i.PK_VencimentoFaltaDescontar)
                    vdf.Fk_Vencimento = PKVencimento
                    vdf.Fk_FaltaFuncionario = i.FK_FaltaFuncionario
                    vdf.TemposHoras = i.Numero_Tempos
                    vdf.Save(LogUtilizadorIP)
                    listaGravadas.Add(vdf.Pk_VencimentoDoencaFalta)
                End If
            Next

            ' Any stored sickness row for this salary that was absent from the list, or unmarked
            ' in it, is selected here for deletion.
            Dim ds As DataSet = GalmelioDal.DALPESSOAL.DB.Select(VencimentosDoencaFalta.Columns.Pk_VencimentoDoencaFalta) _
                    .From(VencimentosDoencaFalta.Schema) _
                    .Where(VencimentosDoencaFalta.Columns.Pk_VencimentoDoencaFalta).NotIn(listaGravadas) _
                    .And(VencimentosDoencaFalta.Columns.Fk_Vencimento).IsEqualTo(PKVencimento) _
                    .ExecuteDataSet

            For Each r As DataRow In ds.Tables(0).Rows
                ActiveRecord(Of VencimentosDoencaFalta).Delete(CInt(r("Pk_VencimentoDoencaFalta")))
            Next
        End Sub

        ''' <summary>
        ''' Returns one list of parentalidade absences. With a zero PKVencimento it builds the list
        ''' per absence type over the same four-month window as the strike calculation. With any
        ''' other value it reloads the rows stored for that salary.
        ''' </summary>
        Public Function CalculaFaltasDescontaVencimento_Parentalidade(ByVal IDEscola As Integer, ByVal PKPessoal As Integer, ByVal PKVencimento As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal DescontaSS As Boolean, ByVal JaTemUmVencimento As Boolean, ByVal Multimoeda As Boolean, ByVal IdVencimentoOpcional As Integer) As List(Of DTOVencimentoFaltasDescontar)
            Dim newL As New List(Of DTOVencimentoFaltasDescontar)
            Dim TipoFalta As String = ""

            Dim UtilVencSvc As New UtilVencimentosService
            If PKVencimento = 0 Then
                ' A month above 12 returns an empty list.
                If Mes > 12 Then
                    Return newL
                End If
                Dim AuxMes As String = Mes
                If Mes < 10 Then AuxMes = "0" & Mes
                ' Same window as the strike calculation, but kept as Date values instead of
                ' dd-MM-yyyy text.
                Dim DataInicio As Date = DateAdd(DateInterval.Month, -4, GLOBAL_.UtilService.CDateMinha("01" & "-" & AuxMes & "-" & Ano)).Date
                Dim DataFim As Date = DateAdd(DateInterval.Day, -1, GLOBAL_.UtilService.CDateMinha("01" & "-" & AuxMes & "-" & Ano)).Date

                Dim PKVencimentoOutraFF As Integer = UtilVencSvc.DaPKVencimento(IDEscola, PKPessoal, Ano, Mes)

                ' The returned list is read by position, indexes 0 to 9, so it must hold at least
                ' ten entries. The index order differs from the variable order below: 35_3 is at
                ' 5, 36A at 6, 36B_8_15 at 7, 36B at 8 and 36C at 9.
                Dim TiposFalta = DaListaFaltasDescontamParentalidade(DescontaSS)

                Dim Falta35C As String = TiposFalta(0)
                Dim Falta35D As String = TiposFalta(1)
                Dim Falta35E As String = TiposFalta(2)
                Dim Falta35F As String = TiposFalta(3)
                Dim Falta35C_8_15 As String = TiposFalta(4)
                Dim Falta36B As String = TiposFalta(8)
                Dim Falta36C As String = TiposFalta(9)
                Dim Falta35_3 As String = TiposFalta(5)
                Dim Falta36A As String = TiposFalta(6)
                Dim Falta36B_8_15 As String = TiposFalta(7)

                ' Each type is requested in a fixed sequence, with a numeric type tag (1, 8, 2, 3,
                ' 7, 4, 55, 5, 555, 6) and the current newL.Count. Reordering these calls changes
                ' the count each later call receives.
                newL.AddRange(CalculaFaltasDescontaParentalidadePorTipo(PKPessoal, PKVencimento, PKVencimentoOutraFF, Falta35C, DataInicio, DataFim, 1, 0, Multimoeda, IdVencimentoOpcional))
                ' Type tag 8 is only requested when Ano is 2023 or later.
                If Ano >= 2023 Then newL.AddRange(CalculaFaltasDescontaParentalidadePorTipo(PKPessoal, PKVencimento, PKVencimentoOutraFF, Falta36B_8_15, DataInicio, DataFim, 8, newL.Count, Multimoeda, IdVencimentoOpcional)) '36B Licença parental exclusiva do pai até 15 dias

                newL.AddRange(CalculaFaltasDescontaParentalidadePorTipo(PKPessoal, PKVencimento, PKVencimentoOutraFF, Falta35D, DataInicio, DataFim, 2, newL.Count, Multimoeda, IdVencimentoOpcional))
                newL.AddRange(CalculaFaltasDescontaParentalidadePorTipo(PKPessoal, PKVencimento, PKVencimentoOutraFF, Falta35E, DataInicio, DataFim, 3, newL.Count, Multimoeda, IdVencimentoOpcional))

                newL.AddRange(CalculaFaltasDescontaParentalidadePorTipo(PKPessoal, PKVencimento, PKVencimentoOutraFF, Falta36A, DataInicio, DataFim, 7, newL.Count, Multimoeda, IdVencimentoOpcional))

                newL.AddRange(CalculaFaltasDescontaParentalidadePorTipo(PKPessoal, PKVencimento, PKVencimentoOutraFF, Falta35F, DataInicio, DataFim, 4, newL.Count, Multimoeda, IdVencimentoOpcional))

                If Ano >= 2024 Then
                    ' Type tag 55 is only requested when Ano is 2024 or later.
                    newL.AddRange(CalculaFaltasDescontaParentalidadePorTipo(PKPessoal, PKVencimento, PKVencimentoOutraFF, Falta36B, DataInicio, DataFim, 55, newL.Count, Multimoeda, IdVencimentoOpcional))

                End If

                newL.AddRange(CalculaFaltasDescontaParentalidadePorTipo(PKPessoal, PKVencimento, PKVencimentoOutraFF, Falta35C_8_15, DataInicio, DataFim, 5, newL.Count, Multimoeda, IdVencimentoOpcional))

                If Ano >= 2024 Then
                    ' Type tag 555 is only requested when Ano is 2024 or later.
                    newL.AddRange(CalculaFaltasDescontaParentalidadePorTipo(PKPessoal, PKVencimento, PKVencimentoOutraFF, Falta36C, DataInicio, DataFim, 555, newL.Count, Multimoeda, IdVencimentoOpcional))

                End If

                ' The last type requested, with tag 6, receives the count of every item added
                ' before it.
                newL.AddRange(CalculaFaltasDescontaParentalidadePorTipo(PKPessoal, PKVencimento, PKVencimentoOutraFF, Falta35_3, DataInicio, DataFim, 6, newL.Count, Multimoeda, IdVencimentoOpcional))

            Else

                ' Reloads what was stored for this salary. TipoTaxa is read here in place of a
                ' tempos or hours column.
                Dim ds As DataSet = GalmelioDal.DALPESSOAL.DB.Select(VencimentosParentalidadeFalta.Columns.Pk_VencimentoParentalidadeFalta, VencimentosParentalidadeFalta.Columns.Fk_FaltaFuncionario, VencimentosParentalidadeFalta.Columns.TipoTaxa, FaltasFuncionario.Columns.Data_Falta, Falta.Columns.Descr) _
                        .From(VencimentosParentalidadeFalta.Schema) _
                        .LeftOuterJoin(FaltasFuncionario.Pk_FaltaFuncionarioColumn, VencimentosParentalidadeFalta.Fk_FaltaFuncionarioColumn) _
                        .LeftOuterJoin(Falta.Pk_FaltaColumn, FaltasFuncionario.Id_FaltaColumn) _
                        .Where(VencimentosParentalidadeFalta.Columns.Fk_Vencimento).IsEqualTo(PKVencimento) _
                        .OrderDesc(FaltasFuncionario.Columns.Data_Falta) _
                        .ExecuteDataSet()

                ' A instrução do update do estado da faltas sabático tb fica como está, não passa a lista para o código comum
                For Each r As DataRow In ds.Tables(0).Rows

                    ' Placeholders kept when the joined absence no longer exists.
                    Dim DataFalta As String = "--"
                    Dim DescrFalta As String = "« Falta Apagada »"

                    Dim PkNewDisc As Integer = r.Try("Pk_VencimentoParentalidadeFalta", 0)
                    If r("Data_Falta") IsNot DBNull.Value Then DataFalta = GLOBAL_.UtilService.CDateMinha(r("Data_Falta")).To_ddmmyyyy_ZeroPadded
                    If r("Descr") IsNot DBNull.Value Then DescrFalta = r("Descr")

                    If DataFalta = "--" Then
                        ' Here the stored key goes in the sixth position of the FaltasService
                        ' lookup, not the second position used on the strike path.
                        Dim DadosFF As List(Of String) = (New FaltasService).GetInfoFaltaApagadaComVencimento(PKPessoal, 0, 0, 0, 0, PkNewDisc, 0)
                        If Trim(DadosFF(0)) <> "" Then
                            DataFalta = DadosFF(0) & " *"
                            DescrFalta = DadosFF(1) & " (Falta Apagada » " & DadosFF(2) & ")"
                        End If
                    End If

                    ' TipoTaxa fills the DTO position that the other paths use for hours. The last
                    ' argument is always 0 on this path.
                    newL.Add(New DTOVencimentoFaltasDescontar(PkNewDisc, PKVencimento, r("FK_FaltaFuncionario"), DataFalta, DescrFalta, r("TipoTaxa"), True, -1, False, 0))

                Next
            End If
            ' On the stored path the list follows the descending date order of the query.
            Return newL
        End Function

    End Class

End Namespace
