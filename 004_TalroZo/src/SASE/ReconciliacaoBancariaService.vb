' Serves the monthly bank reconciliation of a school: it finds or creates the reconciliation
' header for a school, year and month, lists the cash-sheet movements and the differences that
' belong to that month, and saves deposits, differences and each movement's reconciliation date. A
' movement counts as reconciled once its DataMovimento is set, and most queries choose movements
' by comparing that date and the date of their principal sheet with the chosen month. The deposit
' list and the save methods take the header key that GetReconciliacaoBancaria returns. The Auxilio
' region holds helpers that list unreconciled movements by year, reconcile chosen ones in bulk to
' their sheet date, and create opening movements. No state is kept between calls; each method runs
' its own queries through the SubSonic builder or raw SQL with SQL.Q and SQL.X.
Imports System.Text.RegularExpressions
Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace SASE
Public Class ReconciliacaoBancariaService

    ''' <summary>
    ''' Returns the header key for the school, year and month, or 0 when no header row exists or its
    ''' key is null; unlike GetReconciliacaoBancaria it never creates a header. Only the first
    ''' returned row is read.
    ''' </summary>
    Public Function GetPKReconciliacaoBancaria(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As Integer
        Dim Pk As Integer = 0
        Dim dsSASE As DataSet = DALSASE.DB.Select(DALSASE.ReconciliacaoBancarium.Columns.Pk_ReconciliacaoBancaria).From(DALSASE.ReconciliacaoBancarium.Schema).Where(DALSASE.ReconciliacaoBancarium.Columns.AnoEconomico).IsEqualTo(Ano).And(DALSASE.ReconciliacaoBancarium.Columns.Mes).IsEqualTo(Mes).And(DALSASE.ReconciliacaoBancarium.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet()

        If (dsSASE.Tables(0).Rows.Count = 0) Then
        Else
            If (Not (dsSASE.Tables(0).Rows(0).Item(0) Is System.DBNull.Value)) Then
                Pk = CInt(dsSASE.Tables(0).Rows(0).Item(0))
            End If
        End If

        Return Pk

    End Function

    ''' <summary>
    ''' Returns when the month's reconciliation last changed: the latest ModifiedOn among the
    ''' header, its deposits and its differences, as a zero-padded day-month-year followed by a
    ''' short time. Every value kept is cut to its date with .Date, so the time part is midnight.
    ''' Example: header changed on 3 May 2024 and a deposit on 10 May 2024 at 14:20 gives the 10 May
    ''' 2024 date with the midnight short time.
    ''' </summary>
    Public Function GetDataModifiedON(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As String
        Dim DataM As Date = Date.MinValue
        Dim Pk As Integer = 0
        Dim dsSASE As DataSet = DALSASE.DB.Select(DALSASE.ReconciliacaoBancarium.Columns.Pk_ReconciliacaoBancaria, DALSASE.ReconciliacaoBancarium.Columns.ModifiedOn).From(DALSASE.ReconciliacaoBancarium.Schema).Where(DALSASE.ReconciliacaoBancarium.Columns.Fk_Escola).IsEqualTo(IDEscola).And(DALSASE.ReconciliacaoBancarium.Columns.AnoEconomico).IsEqualTo(Ano).And(DALSASE.ReconciliacaoBancarium.Columns.Mes).IsEqualTo(Mes).ExecuteDataSet()

        ' With no header there is nothing to compare, so an empty string is returned before the
        ' child tables are read.
        If (dsSASE.Tables(0).Rows.Count = 0) Then
            Return ""
        Else

            ' A null key leaves Pk at 0 and a null ModifiedOn leaves DataM at Date.MinValue, so
            ' any child date wins the comparisons below.
            If (Not (dsSASE.Tables(0).Rows(0).Item(0) Is System.DBNull.Value)) Then
                Pk = CInt(dsSASE.Tables(0).Rows(0).Item(0))
            End If

            If (Not (dsSASE.Tables(0).Rows(0).Item(1) Is System.DBNull.Value)) Then
                DataM = GLOBAL_.UtilService.CDateMinha(CStr(dsSASE.Tables(0).Rows(0).Item(1))).Date
            End If
        End If

        'Depositos
        Dim dsSASEDEP As DataSet = DALSASE.DB.Select(DALSASE.ReconciliacaoBancariaDeposito.Columns.ModifiedOn).From(DALSASE.ReconciliacaoBancariaDeposito.Schema).Where(DALSASE.ReconciliacaoBancariaDeposito.Columns.Fk_ReconciliacaoBancaria).IsEqualTo(Pk).ExecuteDataSet()
        ' Only the first returned deposit row is compared, and the query sets no order.
        If (dsSASEDEP.Tables(0).Rows.Count = 0) Then
        Else
            If (Not (dsSASEDEP.Tables(0).Rows(0).Item(0) Is System.DBNull.Value)) Then
                ' The comparison uses the full timestamp, but the value stored back is date-only.
                If GLOBAL_.UtilService.CDateMinha(CStr(dsSASEDEP.Tables(0).Rows(0).Item(0))) > DataM Then
                    DataM = GLOBAL_.UtilService.CDateMinha(CStr(dsSASEDEP.Tables(0).Rows(0).Item(0))).Date
                End If
            End If
        End If

        'Diferencas
        Dim dsSASEDIF As DataSet = DALSASE.DB.Select(DALSASE.ReconciliacaoBancariaDiferenca.Columns.ModifiedOn).From(DALSASE.ReconciliacaoBancariaDiferenca.Schema).Where(DALSASE.ReconciliacaoBancariaDiferenca.Columns.Fk_ReconciliacaoBancaria).IsEqualTo(Pk).ExecuteDataSet()
        ' Differences follow the same rule: the first row's ModifiedOn replaces DataM only when it
        ' is later.
        If (dsSASEDIF.Tables(0).Rows.Count = 0) Then
        Else
            If (Not (dsSASEDIF.Tables(0).Rows(0).Item(0) Is System.DBNull.Value)) Then
                If GLOBAL_.UtilService.CDateMinha(CStr(dsSASEDIF.Tables(0).Rows(0).Item(0))) > DataM Then
                    DataM = GLOBAL_.UtilService.CDateMinha(CStr(dsSASEDIF.Tables(0).Rows(0).Item(0))).Date
                End If
            End If
        End If

        'Final
        Return (DataM.To_ddmmyyyy_ZeroPadded() + " " + DataM.ToShortTimeString())

    End Function


    Public Function Get_MovimentosReconciliacaoBancaria(ByVal pkEscola As Integer, ByVal anoEconomico As Integer, ByVal mes As Integer, ByVal TodosOsMovimentos As Boolean) As List(Of DALDTOsSASE.DTOFolhaDeCofreRecBancaria)


        Dim LDto As New List(Of DALDTOsSASE.DTOFolhaDeCofreRecBancaria)


        ' Comma-separated keys of rows already added, used later as a NOT IN list.
        Dim LPkNaoListar As String = ""

        'TODOS OS MOVIMENTOS SEM DATA POR RECONCILIAR (PRIMEIRO DIA DO ANO DE RECONCILICAO ...)
        '-------------------------------------------------------------
        Dim D1_String As String = "01-" + If(mes < 10, "0", "") + CStr(mes) + "-" + CStr(anoEconomico)
        ' Starting from the first day of the month in D1_String, adding one month and then
        ' subtracting one day gives the month's last day, e.g. March 2024 gives 31 March 2024 and
        ' February 2024 gives 29 February 2024.
        Dim D1_Data As Date = DateAdd(DateInterval.Month, 1, GLOBAL_.UtilService.CDateMinha(D1_String))
        D1_Data = DateAdd(DateInterval.Day, -1, D1_Data)

        ' First half of the UNION: the school's movements with a non-zero bank debit or credit, on
        ' a sheet dated up to D1_Data, and with no DataMovimento, i.e. still unreconciled at the
        ' month's end. Here the school key and the date are written into the text, with CONVERT
        ' style 105 (dd-mm-yyyy), while the second half takes them as parameters.
        Dim sSQL As String = DALSASE.DB.Select(DALSASE.FolhaCofreMovimento.Columns.Pk_FolhaCofreMovimento & " Pk_FolhaCofreMovimento", DALSASE.FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento & " Fk_FolhaCofreMovimento", DALSASE.FolhaCofreMovimento.Columns.Fk_FolhaCofrePrincipal & " Fk_FolhaCofrePrincipal", DALSASE.FolhaCofreMovimento.Columns.DescricaoMovimento & " DescricaoMovimento", DALSASE.FolhaCofreMovimento.Columns.NumDoc & " NumDoc", DALSASE.FolhaCofreMovimento.Columns.Fk_Sector & " Fk_Sector", DALSASE.Sector.Columns.AbreviaturaSector & " AbreviaturaSector", DALSASE.Sector.Columns.DescricaoSector & " DescricaoSector", DALSASE.FolhaCofreMovimento.Columns.ReceitasDespesasDebito & " ReceitasDespesasDebito", DALSASE.FolhaCofreMovimento.Columns.ReceitasDespesasCredito & " ReceitasDespesasCredito", DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioDebito & " MovimentoBancarioDebito", DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioCredito & " MovimentoBancarioCredito", DALSASE.FolhaCofreMovimento.Columns.DataMovimento & " AS DataMovimento ", DALSASE.FolhaCofrePrincipal.Columns.Data & " Data").From(DALSASE.FolhaCofrePrincipal.Schema).InnerJoin(DALSASE.FolhaCofreMovimento.Fk_FolhaCofrePrincipalColumn, DALSASE.FolhaCofrePrincipal.Pk_FolhaCofrePrincipalColumn).LeftOuterJoin(DALSASE.Sector.Pk_SectorColumn, DALSASE.FolhaCofreMovimento.Fk_SectorColumn).BuildSqlStatement() +
                       " Where " + DALSASE.FolhaCofrePrincipal.Columns.Fk_Escola + " = " + CStr(pkEscola) +
                       " AND (" + DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioDebito + " <> 0 OR " + DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioCredito + " <> 0) " & " AND (" + DALSASE.FolhaCofrePrincipal.Columns.Data + " <= CONVERT(DATETIME,'" + CStr(D1_Data) + "',105)) " +
                       " AND (" + DALSASE.FolhaCofreMovimento.Columns.DataMovimento & " IS NULL)"

        ' UNION drops identical rows, and the single ORDER BY at the end of the second half sorts
        ' the combined result by sheet date and document number.
        sSQL += " UNION "

        ' Second half: movements on sheets dated up to the month's end whose DataMovimento falls
        ' in a later month. Example for mes=6, anoEconomico=2024: July 2024 matches the first
        ' branch (7 > 6 and 2024 >= 2024), March 2025 the second (3 <= 6 and 2025 > 2024), June
        ' 2024 neither, so these are movements still open at the end of June.
        sSQL += DALSASE.DB.Select(DALSASE.FolhaCofreMovimento.Columns.Pk_FolhaCofreMovimento & " Pk_FolhaCofreMovimento", DALSASE.FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento & " Fk_FolhaCofreMovimento", DALSASE.FolhaCofreMovimento.Columns.Fk_FolhaCofrePrincipal & " Fk_FolhaCofrePrincipal", DALSASE.FolhaCofreMovimento.Columns.DescricaoMovimento & " DescricaoMovimento", DALSASE.FolhaCofreMovimento.Columns.NumDoc & " NumDoc", DALSASE.FolhaCofreMovimento.Columns.Fk_Sector & " Fk_Sector", DALSASE.Sector.Columns.AbreviaturaSector & " AbreviaturaSector", DALSASE.Sector.Columns.DescricaoSector & " DescricaoSector", DALSASE.FolhaCofreMovimento.Columns.ReceitasDespesasDebito & " ReceitasDespesasDebito", DALSASE.FolhaCofreMovimento.Columns.ReceitasDespesasCredito & " ReceitasDespesasCredito", DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioDebito & " MovimentoBancarioDebito", DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioCredito & " MovimentoBancarioCredito", DALSASE.FolhaCofreMovimento.Columns.DataMovimento & " AS DataMovimento ", DALSASE.FolhaCofrePrincipal.Columns.Data & " Data").From(DALSASE.FolhaCofrePrincipal.Schema).InnerJoin(DALSASE.FolhaCofreMovimento.Fk_FolhaCofrePrincipalColumn, DALSASE.FolhaCofrePrincipal.Pk_FolhaCofrePrincipalColumn).LeftOuterJoin(DALSASE.Sector.Pk_SectorColumn, DALSASE.FolhaCofreMovimento.Fk_SectorColumn).BuildSqlStatement() +
                       " Where " + DALSASE.FolhaCofrePrincipal.Columns.Fk_Escola + " = @pkEscola" +
                       " AND ( " + DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioDebito + " <> 0 OR " + DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioCredito + " <> 0) " & " AND (" + DALSASE.FolhaCofrePrincipal.Columns.Data + " <= CONVERT(DATETIME,@DiaParaFiltro,105)) " +
                       " AND ((MONTH(" + DALSASE.FolhaCofreMovimento.Columns.DataMovimento + ") > @mes AND YEAR(" + DALSASE.FolhaCofreMovimento.Columns.DataMovimento & ") >= @anoEconomico) " &
                       " OR (MONTH(" + DALSASE.FolhaCofreMovimento.Columns.DataMovimento + ") <= @mes and YEAR(" + DALSASE.FolhaCofreMovimento.Columns.DataMovimento & ") > @anoEconomico)) " &
                       " Order By " & DALSASE.FolhaCofrePrincipal.Columns.Data & " , " & DALSASE.FolhaCofreMovimento.Columns.NumDoc & " "

        Dim UTILSERV As New GLOBAL_.UtilService

        ' Parameters are bound by name, and only the second half of the UNION refers to them.
        Dim LdsReconc As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Sase, sSQL, SQL.Parameter(Of Integer)("pkEscola", pkEscola), SQL.Parameter(Of Date)("DiaParaFiltro", D1_Data), SQL.Parameter(Of Integer)("mes", mes), SQL.Parameter(Of Integer)("anoEconomico", anoEconomico))

        For Each riReconc As DataRow In LdsReconc.Rows

            Dim Data As Date

            Dim DataMovimento As String

            Data = riReconc.Try("Data", New DateTime(1900, 1, 1))

            ' A null DataMovimento becomes an empty string, which the DTO overload of
            ' UpdateDataMovimento reads as a request to clear the date; otherwise it is the
            ' zero-padded day-month-year text.
            DataMovimento = If(riReconc("DataMovimento") Is DBNull.Value, "", CDate(riReconc("DataMovimento")).To_ddmmyyyy_ZeroPadded)

            ' Missing or null columns fall back through Try to 0, an empty string, 0.0 or 1
            ' January 1900 for the sheet date; the last argument is passed as 0.
            LDto.Add(New DALDTOsSASE.DTOFolhaDeCofreRecBancaria(riReconc.Try("Pk_FolhaCofreMovimento", 0), riReconc.Try("Fk_FolhaCofreMovimento", 0), riReconc.Try("Fk_FolhaCofrePrincipal", 0), riReconc.Try("DescricaoMovimento", ""), riReconc.Try("NumDoc", 0), riReconc.Try("Fk_Sector", 0), riReconc.Try("AbreviaturaSector", ""), riReconc.Try("ReceitasDespesasDebito", CDbl(0)), riReconc.Try("ReceitasDespesasCredito", CDbl(0)), riReconc.Try("MovimentoBancarioDebito", CDbl(0)), riReconc.Try("MovimentoBancarioCredito", CDbl(0)), riReconc.Try("Data", New DateTime(1900, 1, 1)).Date, riReconc.Try("DescricaoSector", ""), DataMovimento, 0))

            ' Keys join as "12", then "12, 15", forming the exclusion list for the month query
            ' below.
            If (Trim(LPkNaoListar) = "") Then
                LPkNaoListar = CStr(riReconc("Pk_FolhaCofreMovimento"))
            Else
                LPkNaoListar += (", " + CStr(riReconc("Pk_FolhaCofreMovimento")))
            End If

        Next riReconc

        'APENAS OS RESTANTES MOVIMENTOS :P
        '---------------------------------
        If (TodosOsMovimentos = False) Then
            ' Without the month's own movements the list is sorted and returned here, and the
            ' collected keys go unused.
            LDto.Sort(New DALDTOsSASE.ComparadorDTOReconciliacaoBancaria)
            Return LDto
        End If

        ' An empty exclusion list becomes -1 so that NOT IN ( ) stays valid SQL.
        If (Trim(LPkNaoListar) = "") Then
            LPkNaoListar = "-1"
        End If

        ' Movements reconciled inside the chosen month and year, on sheets from that year or
        ' earlier, minus those already listed above.
        sSQL = DALSASE.DB.Select(DALSASE.FolhaCofreMovimento.Columns.Pk_FolhaCofreMovimento & " Pk_FolhaCofreMovimento", DALSASE.FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento & " Fk_FolhaCofreMovimento", DALSASE.FolhaCofreMovimento.Columns.Fk_FolhaCofrePrincipal & " Fk_FolhaCofrePrincipal", DALSASE.FolhaCofreMovimento.Columns.DescricaoMovimento & " DescricaoMovimento", DALSASE.FolhaCofreMovimento.Columns.NumDoc & " NumDoc", DALSASE.FolhaCofreMovimento.Columns.Fk_Sector & " Fk_Sector", DALSASE.Sector.Columns.AbreviaturaSector & " AbreviaturaSector", DALSASE.Sector.Columns.DescricaoSector & " DescricaoSector", DALSASE.FolhaCofreMovimento.Columns.ReceitasDespesasDebito & " ReceitasDespesasDebito", DALSASE.FolhaCofreMovimento.Columns.ReceitasDespesasCredito & " ReceitasDespesasCredito", DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioDebito & " MovimentoBancarioDebito", DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioCredito & " MovimentoBancarioCredito", DALSASE.FolhaCofreMovimento.Columns.DataMovimento & " AS DataMovimento ", DALSASE.FolhaCofrePrincipal.Columns.Data & " Data").From(DALSASE.FolhaCofrePrincipal.Schema).InnerJoin(DALSASE.FolhaCofreMovimento.Fk_FolhaCofrePrincipalColumn, DALSASE.FolhaCofrePrincipal.Pk_FolhaCofrePrincipalColumn).LeftOuterJoin(DALSASE.Sector.Pk_SectorColumn, DALSASE.FolhaCofreMovimento.Fk_SectorColumn).BuildSqlStatement() +
                " Where " + DALSASE.FolhaCofrePrincipal.Columns.Fk_Escola + " = @pkEscola" +
                " AND ( " + DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioDebito & " <> 0 OR " & DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioCredito & " <> 0) " &
                " AND YEAR(" & DALSASE.FolhaCofrePrincipal.Columns.Data + ") <= @anoEconomico" & " AND MONTH(" & DALSASE.FolhaCofreMovimento.Columns.DataMovimento & ") = @mes " &
                " AND YEAR(" & DALSASE.FolhaCofreMovimento.Columns.DataMovimento & ") = @anoEconomico" + " AND (" + DALSASE.FolhaCofreMovimento.Columns.Pk_FolhaCofreMovimento + " NOT IN (" + LPkNaoListar + ")) " &
                " Order By " & DALSASE.FolhaCofrePrincipal.Columns.Data & " , " & DALSASE.FolhaCofreMovimento.Columns.NumDoc & " "

        LdsReconc = SQL.Q(ConnString.SubsonicProviderHelpers.Sase, sSQL, SQL.Parameter(Of Integer)("pkEscola", pkEscola), SQL.Parameter(Of Date)("DiaParaFiltro", D1_Data), SQL.Parameter(Of Integer)("mes", mes), SQL.Parameter(Of Integer)("anoEconomico", anoEconomico))

        For Each riReconc As DataRow In LdsReconc.Rows

            Dim Data As Date

            Dim DataMovimento As String

            Data = riReconc.Try("Data", New DateTime(1900, 1, 1))

            DataMovimento = If(riReconc("DataMovimento") Is DBNull.Value, "", CDate(riReconc("DataMovimento")).To_ddmmyyyy_ZeroPadded)

            LDto.Add(New DALDTOsSASE.DTOFolhaDeCofreRecBancaria(riReconc.Try("Pk_FolhaCofreMovimento", 0), riReconc.Try("Fk_FolhaCofreMovimento", 0), riReconc.Try("Fk_FolhaCofrePrincipal", 0), riReconc.Try("DescricaoMovimento", ""), riReconc.Try("NumDoc", 0), riReconc.Try("Fk_Sector", 0), riReconc.Try("AbreviaturaSector", ""), riReconc.Try("ReceitasDespesasDebito", CDbl(0)), riReconc.Try("ReceitasDespesasCredito", CDbl(0)), riReconc.Try("MovimentoBancarioDebito", CDbl(0)), riReconc.Try("MovimentoBancarioCredito", CDbl(0)), riReconc.Try("Data", New DateTime(1900, 1, 1)).Date, riReconc.Try("DescricaoSector", ""), DataMovimento, 0))
        Next riReconc

        ' The final order comes from ComparadorDTOReconciliacaoBancaria over both groups together,
        ' replacing the ORDER BY of the two queries.
        LDto.Sort(New DALDTOsSASE.ComparadorDTOReconciliacaoBancaria)
        Return LDto


    End Function

    ''' <summary>
    ''' Get-or-create: returns the header for month, year and school, and when none exists inserts
    ''' one with those three values, so asking for a new month leaves a header row in the database.
    ''' The returned DTO is built from the record after Save, so it carries the key Save assigned.
    ''' </summary>
    Public Function GetReconciliacaoBancaria(ByVal mes As Integer, ByVal anoEconomico As Integer, ByVal idEscola As Integer) As DALDTOsSASE.DTOReconciliacaoBancaria
        Dim dalDTO As DALDTOsSASE.DTOReconciliacaoBancaria
        Dim reconc As DALSASE.ReconciliacaoBancarium = DALSASE.DB.Select().From(DALSASE.ReconciliacaoBancarium.Schema).Where(DALSASE.ReconciliacaoBancarium.Columns.AnoEconomico).IsEqualTo(anoEconomico).And(DALSASE.ReconciliacaoBancarium.Columns.Mes).IsEqualTo(mes).And(DALSASE.ReconciliacaoBancarium.Columns.Fk_Escola).IsEqualTo(idEscola).ExecuteSingle(Of DALSASE.ReconciliacaoBancarium)()

        If (Not reconc Is Nothing) Then
            dalDTO = New DALDTOsSASE.DTOReconciliacaoBancaria(reconc.Pk_ReconciliacaoBancaria, reconc.Mes, reconc.AnoEconomico, reconc.Fk_Escola)
            Return dalDTO
        Else
            ' Key 0 loads no row, so the record is new and Save inserts it.
            reconc = New DALSASE.ReconciliacaoBancarium(0)
            reconc.AnoEconomico = anoEconomico
            reconc.Mes = mes
            reconc.Fk_Escola = idEscola
            reconc.Save()
            dalDTO = New DALDTOsSASE.DTOReconciliacaoBancaria(reconc.Pk_ReconciliacaoBancaria, reconc.Mes, reconc.AnoEconomico, reconc.Fk_Escola)
            Return dalDTO
        End If
    End Function

    ''' <summary>
    ''' Returns the deposit lines of a reconciliation in key order. When it has none, the deposit
    ''' names of the same school's previous month are copied in with key 0 and value 0, so a new
    ''' month starts from last month's list; nothing is written until
    ''' SaveDepositosReconciliacaoBancaria runs.
    ''' </summary>
    Public Function GetListaDepositos(ByVal PKReconcilicacao As Integer, ByVal AnoEconomico As Integer, ByVal MesRec As Integer) As List(Of DALDTOsSASE.DTOReconciliacaoBancariaDeposito)
        Dim ldtos As New List(Of DALDTOsSASE.DTOReconciliacaoBancariaDeposito)
        Dim UTILSERV As New GLOBAL_.UtilService
        Dim dtDeposito As DataTable = DALSASE.DB.Select(DALSASE.ReconciliacaoBancariaDeposito.Columns.Pk_ReconciliacaoBancariaDeposito, DALSASE.ReconciliacaoBancariaDeposito.Columns.Deposito, DALSASE.ReconciliacaoBancariaDeposito.Columns.Valor, DALSASE.ReconciliacaoBancariaDeposito.Columns.Fk_ReconciliacaoBancaria).From(DALSASE.ReconciliacaoBancariaDeposito.Schema).Where(DALSASE.ReconciliacaoBancariaDeposito.Columns.Fk_ReconciliacaoBancaria).IsEqualTo(PKReconcilicacao).OrderAsc(DALSASE.ReconciliacaoBancariaDeposito.Columns.Pk_ReconciliacaoBancariaDeposito).ExecuteDataSet().Tables(0)
        dtDeposito.UnNullify()

        For Each dr As DataRow In dtDeposito.Rows
            ldtos.Add(New DALDTOsSASE.DTOReconciliacaoBancariaDeposito(dr.Try("Pk_ReconciliacaoBancariaDeposito", 0), dr.Try("Fk_ReconciliacaoBancaria", 0), dr.Try("Deposito", ""), dr.Try("Valor", CDbl(0))))
        Next

        If ldtos.Count = 0 Then
            Dim anoEconomicoAnterior As Integer = 0
            Dim mesAnterior As Integer = 0
            ' Month before MesRec: January rolls back to December of the previous year, e.g.
            ' MesRec=1 and AnoEconomico=2024 give 12 and 2023, while MesRec=5 gives 4 and 2024.
            Select Case MesRec
                Case 1
                    mesAnterior = 12
                    anoEconomicoAnterior = AnoEconomico - 1
                Case Else
                    mesAnterior = MesRec - 1
                    anoEconomicoAnterior = AnoEconomico

            End Select
            ' The current header is loaded only to learn its school, because the previous month's
            ' header is matched by school, year and month rather than by key.
            Dim reconcAtual As New DALSASE.ReconciliacaoBancarium(PKReconcilicacao)
            dtDeposito = DALSASE.DB.Select(DALSASE.ReconciliacaoBancariaDeposito.Columns.Pk_ReconciliacaoBancariaDeposito, DALSASE.ReconciliacaoBancariaDeposito.Columns.Deposito, DALSASE.ReconciliacaoBancariaDeposito.Columns.Valor, DALSASE.ReconciliacaoBancariaDeposito.Columns.Fk_ReconciliacaoBancaria).From(DALSASE.ReconciliacaoBancariaDeposito.Schema).InnerJoin(DALSASE.ReconciliacaoBancarium.Pk_ReconciliacaoBancariaColumn, DALSASE.ReconciliacaoBancariaDeposito.Fk_ReconciliacaoBancariaColumn).Where(DALSASE.ReconciliacaoBancarium.Columns.AnoEconomico).IsEqualTo(anoEconomicoAnterior).And(DALSASE.ReconciliacaoBancarium.Columns.Mes).IsEqualTo(mesAnterior).And(DALSASE.ReconciliacaoBancarium.Columns.Fk_Escola).IsEqualTo(reconcAtual.Fk_Escola).OrderAsc(DALSASE.ReconciliacaoBancariaDeposito.Columns.Pk_ReconciliacaoBancariaDeposito).ExecuteDataSet().Tables(0)
            dtDeposito.UnNullify()
            For Each dr As DataRow In dtDeposito.Rows
                ' Key 0 with the current reconciliation key makes these new lines of this month
                ' when saved; only the name is copied and the value restarts at 0.
                ldtos.Add(New DALDTOsSASE.DTOReconciliacaoBancariaDeposito(0, PKReconcilicacao, CStr(dr("Deposito")), CDbl(0)))
            Next
        End If

        Return ldtos

    End Function

    Public Function GetListaDiferencas(ByVal mes As Integer, ByVal anoEconomico As Integer, ByVal idEscola As Integer, ByVal TodosMovimentos As Boolean) As List(Of DALDTOsSASE.DTOReconciliacaoBancariaDiferenca)
        Dim lDtoDiferencas As New List(Of DALDTOsSASE.DTOReconciliacaoBancariaDiferenca)
        Dim u As New GLOBAL_.UtilService
        ' Rows need no annulment date and a DataDiferenca either in anoEconomico up to month mes
        ' or anywhere in the previous year, since MONTH <= 12 always holds. Example mes=3,
        ' anoEconomico=2024: January 2023 through March 2024. The school is matched through the
        ' joined header.
        Dim sSQL As String = DALSASE.DB.Select(DALSASE.ReconciliacaoBancariaDiferenca.Columns.Pk_ReconciliacaoBancariaDiferenca, DALSASE.ReconciliacaoBancariaDiferenca.Columns.DataDiferenca, DALSASE.ReconciliacaoBancariaDiferenca.Columns.Diferenca, DALSASE.ReconciliacaoBancariaDiferenca.Columns.Tipo, DALSASE.ReconciliacaoBancariaDiferenca.Columns.Valor, DALSASE.ReconciliacaoBancariaDiferenca.Columns.DataAnulacaoDiferenca, DALSASE.ReconciliacaoBancariaDiferenca.Columns.Fk_ReconciliacaoBancaria).From(DALSASE.ReconciliacaoBancariaDiferenca.Schema).InnerJoin(DALSASE.ReconciliacaoBancarium.Pk_ReconciliacaoBancariaColumn, DALSASE.ReconciliacaoBancariaDiferenca.Fk_ReconciliacaoBancariaColumn).BuildSqlStatement() +
            " WHERE (MONTH(" + DALSASE.ReconciliacaoBancariaDiferenca.Columns.DataDiferenca + ") <= @mes AND YEAR(" + DALSASE.ReconciliacaoBancariaDiferenca.Columns.DataDiferenca + ") = @anoEconomico OR  MONTH(" + DALSASE.ReconciliacaoBancariaDiferenca.Columns.DataDiferenca + ") <= 12 AND YEAR(" + DALSASE.ReconciliacaoBancariaDiferenca.Columns.DataDiferenca + ") = @anoEconomico1) " &
            " AND " & DALSASE.ReconciliacaoBancarium.Columns.Fk_Escola & " = @idEscola" & " AND (" + DALSASE.ReconciliacaoBancariaDiferenca.Columns.DataAnulacaoDiferenca + " IS NULL) " & " ORDER BY " & DALSASE.ReconciliacaoBancariaDiferenca.Columns.Pk_ReconciliacaoBancariaDiferenca


        ' anoEconomico1 carries the previous year, anoEconomico - 1.
        Dim dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Sase, sSQL, SQL.Parameter(Of Integer)("mes", mes), SQL.Parameter(Of Integer)("anoEconomico", anoEconomico), SQL.Parameter(Of Integer)("anoEconomico1", anoEconomico - 1), SQL.Parameter(Of Integer)("idEscola", idEscola))

        dt.UnNullify(False)

        Dim dataDiferenca As String = ""
        Dim dataAnulacaoDif As String = ""
        Dim LPkNaoListar As String = ""

        For Each dr As DataRow In dt.Rows
            ' Null dates become empty strings, which SaveDiferencasReconciliacaoBancaria reads as
            ' no date; other dates use the current culture's short date format.
            dataDiferenca = If(dr("DataDiferenca") Is DBNull.Value, "", dr.Try("DataDiferenca", New DateTime(1900, 1, 1)).ToShortDateString())
            dataAnulacaoDif = If(dr("DataAnulacaoDiferenca") Is DBNull.Value, "", dr.Try("DataAnulacaoDiferenca", New DateTime(1900, 1, 1)).ToShortDateString())
            lDtoDiferencas.Add(New DALDTOsSASE.DTOReconciliacaoBancariaDiferenca(dr.Try("Pk_ReconciliacaoBancariaDiferenca", 0), dr.Try("Fk_ReconciliacaoBancaria", 0), dr.Try("Diferenca", ""), dataDiferenca, dataAnulacaoDif, dr.Try("Tipo", False), dr.Try("Valor", CDbl(0))))
            If (Trim(LPkNaoListar) = "") Then
                LPkNaoListar = CStr(dr("Pk_ReconciliacaoBancariaDiferenca"))
            Else
                LPkNaoListar += (", " + CStr(dr("Pk_ReconciliacaoBancariaDiferenca")))
            End If

        Next

        ' -1 keeps the NOT IN list valid when the first pass found nothing; the second pass then
        ' appends to it, giving e.g. "-1, 8".
        If (Trim(LPkNaoListar) = "") Then
            LPkNaoListar = "-1"
        End If

        'ALT. DATA RECONC
        Dim d_Min As New Date(anoEconomico, mes, 1)
        Dim d_Max As Date

        ' d_Min is the month's first day and d_Max its last. December is set directly because New
        ' Date(anoEconomico, 13, 1) would throw; other months take the next month's first day
        ' minus one day, e.g. February 2024 gives 29 February.
        If (mes = 12) Then
            d_Max = New Date(anoEconomico, 12, 31)
        Else
            d_Max = New Date(anoEconomico, mes + 1, 1)
            d_Max = d_Max.AddDays(-1)
        End If

        ' Second pass: differences dated on or before the month's end and annulled after it, so
        ' still open on that day; the date comparisons are built by UtilService helpers with
        ' @maximomes as the bound.
        sSQL = DALSASE.DB.Select(DALSASE.ReconciliacaoBancariaDiferenca.Columns.Pk_ReconciliacaoBancariaDiferenca, DALSASE.ReconciliacaoBancariaDiferenca.Columns.DataDiferenca, DALSASE.ReconciliacaoBancariaDiferenca.Columns.Diferenca, DALSASE.ReconciliacaoBancariaDiferenca.Columns.Tipo, DALSASE.ReconciliacaoBancariaDiferenca.Columns.Valor, DALSASE.ReconciliacaoBancariaDiferenca.Columns.DataAnulacaoDiferenca, DALSASE.ReconciliacaoBancariaDiferenca.Columns.Fk_ReconciliacaoBancaria).From(DALSASE.ReconciliacaoBancariaDiferenca.Schema).InnerJoin(DALSASE.ReconciliacaoBancarium.Pk_ReconciliacaoBancariaColumn, DALSASE.ReconciliacaoBancariaDiferenca.Fk_ReconciliacaoBancariaColumn).BuildSqlStatement() +
            " WHERE " + u.SQLDateLessOrEqual(DALSASE.ReconciliacaoBancariaDiferenca.Columns.DataDiferenca, "@maximomes") + " AND " + u.SQLDateGreater(DALSASE.ReconciliacaoBancariaDiferenca.Columns.DataAnulacaoDiferenca, "@maximomes") & " AND " & DALSASE.ReconciliacaoBancarium.Columns.Fk_Escola & " = @idEscola" & " AND (" + DALSASE.ReconciliacaoBancariaDiferenca.Columns.Pk_ReconciliacaoBancariaDiferenca + " NOT IN (" + LPkNaoListar + "))  ORDER BY " + DALSASE.ReconciliacaoBancariaDiferenca.Columns.Pk_ReconciliacaoBancariaDiferenca


        dt = SQL.Q(ConnString.SubsonicProviderHelpers.Sase, sSQL, SQL.Parameter(Of Integer)("idEscola", idEscola), SQL.Parameter(Of Date)("maximomes", d_Max.Date))


        dataDiferenca = ""
        dataAnulacaoDif = ""


        dt.UnNullify(False)

        For Each dr As DataRow In dt.Rows

            dataDiferenca = If(dr("DataDiferenca") Is DBNull.Value, "", dr.Try("DataDiferenca", New DateTime(1900, 1, 1)).ToShortDateString())

            dataAnulacaoDif = If(dr("DataAnulacaoDiferenca") Is DBNull.Value, "", dr.Try("DataAnulacaoDiferenca", New DateTime(1900, 1, 1)).ToShortDateString())

            lDtoDiferencas.Add(New DALDTOsSASE.DTOReconciliacaoBancariaDiferenca(dr.Try("Pk_ReconciliacaoBancariaDiferenca", 0), dr.Try("Fk_ReconciliacaoBancaria", 0), dr.Try("Diferenca", ""), dataDiferenca, dataAnulacaoDif, dr.Try("Tipo", False), dr.Try("Valor", CDbl(0))))
            ' These keys are added so the third pass does not list the same rows again.
            If (Trim(LPkNaoListar) = "") Then
                LPkNaoListar = CStr(dr("Pk_ReconciliacaoBancariaDiferenca"))
            Else
                LPkNaoListar += (", " + CStr(dr("Pk_ReconciliacaoBancariaDiferenca")))
            End If
        Next

        'Alteradas no ano economico
        If (TodosMovimentos = False) Then
            Return lDtoDiferencas

        Else

            ' Third pass: dated by the month's end and annulled on or after its first day. Rows
            ' annulled after the month's end were taken by the second pass and sit in the
            ' exclusion list, so what this adds are the rows annulled during the month itself. Its
            ' keys are not collected because nothing follows.
            sSQL = DALSASE.DB.Select(DALSASE.ReconciliacaoBancariaDiferenca.Columns.Pk_ReconciliacaoBancariaDiferenca, DALSASE.ReconciliacaoBancariaDiferenca.Columns.DataDiferenca, DALSASE.ReconciliacaoBancariaDiferenca.Columns.Diferenca, DALSASE.ReconciliacaoBancariaDiferenca.Columns.Tipo, DALSASE.ReconciliacaoBancariaDiferenca.Columns.Valor, DALSASE.ReconciliacaoBancariaDiferenca.Columns.DataAnulacaoDiferenca, DALSASE.ReconciliacaoBancariaDiferenca.Columns.Fk_ReconciliacaoBancaria).From(DALSASE.ReconciliacaoBancariaDiferenca.Schema).InnerJoin(DALSASE.ReconciliacaoBancarium.Pk_ReconciliacaoBancariaColumn, DALSASE.ReconciliacaoBancariaDiferenca.Fk_ReconciliacaoBancariaColumn).BuildSqlStatement() +
               " WHERE " + u.SQLDateLessOrEqual(DALSASE.ReconciliacaoBancariaDiferenca.Columns.DataDiferenca, "@maximomes") + " AND " + u.SQLDateGreaterOrEqual(DALSASE.ReconciliacaoBancariaDiferenca.Columns.DataAnulacaoDiferenca, "@minimomes") & " AND " & DALSASE.ReconciliacaoBancarium.Columns.Fk_Escola & " = @idEscola" & " AND (" + DALSASE.ReconciliacaoBancariaDiferenca.Columns.Pk_ReconciliacaoBancariaDiferenca + " NOT IN (" + LPkNaoListar + "))  ORDER BY " + DALSASE.ReconciliacaoBancariaDiferenca.Columns.Pk_ReconciliacaoBancariaDiferenca

            dt = SQL.Q(ConnString.SubsonicProviderHelpers.Sase, sSQL, SQL.Parameter(Of Integer)("idEscola", idEscola), SQL.Parameter(Of Date)("maximomes", d_Max.Date), SQL.Parameter(Of Date)("minimomes", d_Min.Date))

            dataDiferenca = ""
            dataAnulacaoDif = ""

            dt.UnNullify(False)

            For Each dr As DataRow In dt.Rows

                dataDiferenca = If(dr("DataDiferenca") Is DBNull.Value, "", dr.Try("DataDiferenca", New DateTime(1900, 1, 1)).ToShortDateString())

                dataAnulacaoDif = If(dr("DataAnulacaoDiferenca") Is DBNull.Value, "", dr.Try("DataAnulacaoDiferenca", New DateTime(1900, 1, 1)).ToShortDateString())

                lDtoDiferencas.Add(New DALDTOsSASE.DTOReconciliacaoBancariaDiferenca(dr.Try("Pk_ReconciliacaoBancariaDiferenca", 0), dr.Try("Fk_ReconciliacaoBancaria", 0), dr.Try("Diferenca", ""), dataDiferenca, dataAnulacaoDif, dr.Try("Tipo", False), dr.Try("Valor", CDbl(0))))
            Next

            Return lDtoDiferencas
        End If

    End Function

    ''' <summary>
    ''' Writes a movement's reconciliation date from the DTO text: a non-empty string is parsed with
    ''' CDateMinha and cut to its date, an empty string clears the column. Save runs only when a
    ''' value changed, recording LogUtilizador.
    ''' </summary>
    Public Sub UpdateDataMovimento(ByVal folhaCofre As DALDTOsSASE.DTOFolhaDeCofreRecBancaria, ByVal LogUtilizador As String)
        Dim dalf As New DALSASE.FolhaCofreMovimento(folhaCofre.PK_FolhaCofreMovimento)
        If (folhaCofre.DataMovimento <> "") Then
            dalf.DataMovimento = GLOBAL_.UtilService.CDateMinha(folhaCofre.DataMovimento).Date
        Else
            dalf.DataMovimentoHasValue = False
        End If


        If (dalf.IsDirty) Then dalf.Save(LogUtilizador)

    End Sub

    ''' <summary>
    ''' Sets the reconciliation date of one movement by key and skips keys that load no record.
    ''' Unlike the DTO overload it stores DataReconciliacao as given, time part included, and never
    ''' clears the date.
    ''' </summary>
    Public Sub UpdateDataMovimento(ByVal PKFolhaCofreMovimento As Integer, ByVal DataReconciliacao As Date, ByVal LogUtilizador As String)
        Dim dalf As New DALSASE.FolhaCofreMovimento(PKFolhaCofreMovimento)

        If (dalf.IsNew = False) Then
            dalf.DataMovimento = DataReconciliacao
            If (dalf.IsDirty) Then dalf.Save(LogUtilizador)
        End If

    End Sub

    ''' <summary>
    ''' Stages each DTO as a difference record loaded by its key, so key 0 adds a row and an
    ''' existing key updates that row, then writes all of them in one BatchSave under LogUtilizador.
    ''' Every record is attached to IDReconciliacaoBancaria, whatever header it had before.
    ''' </summary>
    Public Sub SaveDiferencasReconciliacaoBancaria(ByVal ldif As List(Of DALDTOsSASE.DTOReconciliacaoBancariaDiferenca), ByVal IDReconciliacaoBancaria As Integer, ByVal LogUtilizador As String)

        Dim col1 As New DALSASE.ReconciliacaoBancariaDiferencaCollection

        For Each difdto In ldif

            Dim dif As New DALSASE.ReconciliacaoBancariaDiferenca(difdto.PK_ReconciliacaoBancariaDiferenca)

            'antes de inserir vamos verificar se ja existe um registo desta diferenca -> para nao duplicar registos na base de dados
            If (difdto.DataDiferenca = "") Then
                ' Empty date strings clear the column; other strings are parsed with CDateMinha
                ' and cut to the date.
                dif.DataDiferencaHasValue = False
            Else
                dif.DataDiferenca = GLOBAL_.UtilService.CDateMinha(difdto.DataDiferenca).Date

            End If
            If (difdto.DataAnulacaoDiferenca = "") Then
                dif.DataAnulacaoDiferencaHasValue = False
            Else
                dif.DataAnulacaoDiferenca = GLOBAL_.UtilService.CDateMinha(difdto.DataAnulacaoDiferenca).Date
            End If
            dif.Diferenca = difdto.Diferenca
            dif.Tipo = difdto.Tipo
            dif.Valor = difdto.Valor

            dif.Fk_ReconciliacaoBancaria = IDReconciliacaoBancaria
            col1.Add(dif)

        Next difdto


        ' One BatchSave covers the whole list; an empty list stages no records.
        col1.BatchSave(LogUtilizador)

    End Sub

    ''' <summary>
    ''' Same pattern for deposits: each DTO loads its record by key (0 for the lines copied in by
    ''' GetListaDepositos), takes the name and value, is attached to IDReconciliacaoBancaria and is
    ''' written with the others in one BatchSave under LogUtilizador.
    ''' </summary>
    Public Sub SaveDepositosReconciliacaoBancaria(ByVal ldep As List(Of DALDTOsSASE.DTOReconciliacaoBancariaDeposito), ByVal IDReconciliacaoBancaria As Integer, ByVal LogUtilizador As String)

        Dim col1 As New DALSASE.ReconciliacaoBancariaDepositoCollection

        For Each depdto In ldep

            Dim dif As New DALSASE.ReconciliacaoBancariaDeposito(depdto.PK_ReconciliacaoBancariaDeposito)

            'antes de inserir vamos verificar se ja existe um registo deste deposito -> para nao duplicar registos na base de dados
            dif.Deposito = depdto.Deposito

            dif.Fk_ReconciliacaoBancaria = IDReconciliacaoBancaria
            dif.Valor = depdto.Valor

            dif.Fk_ReconciliacaoBancaria = IDReconciliacaoBancaria
            col1.Add(dif)

        Next depdto

        col1.BatchSave(LogUtilizador)
    End Sub

    ''' <summary>
    ''' Deletes a deposit by key alone; the reconciliation it belongs to plays no part.
    ''' </summary>
    Public Sub DeleteDeposito(ByVal pk As Integer)
        DALSASE.ReconciliacaoBancariaDeposito.Delete(pk)
    End Sub

    ''' <summary>
    ''' Deletes a difference by key alone, the same way as DeleteDeposito.
    ''' </summary>
    Public Sub DeleteDiferenca(ByVal pk As Integer)
        DALSASE.ReconciliacaoBancariaDiferenca.Delete(pk)
    End Sub


#Region "Auxilios"

    ''' <summary>
    ''' Lists, for a combo box, the years of the school's cash sheets that still hold movements with
    ''' no reconciliation date, oldest first; each year is both value and text. The bank amounts are
    ''' not filtered here, so a year can appear for which Get_MovimentosParaReconciliar_Auxilio
    ''' returns no rows.
    ''' </summary>
    Public Function GetAnosEconomicosReconciliacao_Auxilio(ByVal pkEscola As Integer) As List(Of DALDTOs.DTOGenericoComboBoxListas)

        Dim LDtoAno As New List(Of DALDTOs.DTOGenericoComboBoxListas)
        ' GROUP BY YEAR yields one row per year; the school key is written into the SQL text.
        Dim sSQL As String = DALSASE.DB.Select("YEAR(" + DALSASE.FolhaCofrePrincipal.Columns.Data + ") AS Ano").From(DALSASE.FolhaCofrePrincipal.Schema).InnerJoin(DALSASE.FolhaCofreMovimento.Fk_FolhaCofrePrincipalColumn, DALSASE.FolhaCofrePrincipal.Pk_FolhaCofrePrincipalColumn).BuildSqlStatement() +
                       " Where " + DALSASE.FolhaCofrePrincipal.Columns.Fk_Escola + " = " + CStr(pkEscola) +
                       " AND (" + DALSASE.FolhaCofreMovimento.Columns.DataMovimento & " IS NULL) " &
                       " GROUP BY YEAR(" + DALSASE.FolhaCofrePrincipal.Columns.Data & ") " &
                       " Order By YEAR(" & DALSASE.FolhaCofrePrincipal.Columns.Data & ") "


        Dim UTILSERV As New GLOBAL_.UtilService

        Dim LdsReconc As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Sase, sSQL, SQL.Parameter(Of Integer)("pkEscola", pkEscola))

        For Each riReconc As DataRow In LdsReconc.Rows
            ' A sheet without a date gives a null year, and that row is skipped.
            If Not riReconc("Ano") Is DBNull.Value Then
                LDtoAno.Add(New DALDTOs.DTOGenericoComboBoxListas(CInt(riReconc("Ano")), CStr(riReconc("Ano"))))
            End If

        Next riReconc


        Return LDtoAno


    End Function

    ''' <summary>
    ''' Returns the school's still unreconciled movements with a bank debit or credit, on sheets of
    ''' the given year, ordered by sheet date and document number. Because the query keeps only null
    ''' DataMovimento, every DTO gets an empty date string. The list is returned in SQL order,
    ''' without the comparer sort used by Get_MovimentosReconciliacaoBancaria.
    ''' </summary>
    Public Function Get_MovimentosParaReconciliar_Auxilio(ByVal pkEscola As Integer, ByVal anoEconomico As Integer) As List(Of DALDTOsSASE.DTOFolhaDeCofreRecBancaria)


        Dim LDto As New List(Of DALDTOsSASE.DTOFolhaDeCofreRecBancaria)

        Dim LPkNaoListar As String = ""


        Dim sSQL As String = DALSASE.DB.Select(DALSASE.FolhaCofreMovimento.Columns.Pk_FolhaCofreMovimento & " Pk_FolhaCofreMovimento", DALSASE.FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento & " Fk_FolhaCofreMovimento", DALSASE.FolhaCofreMovimento.Columns.Fk_FolhaCofrePrincipal & " Fk_FolhaCofrePrincipal", DALSASE.FolhaCofreMovimento.Columns.DescricaoMovimento & " DescricaoMovimento", DALSASE.FolhaCofreMovimento.Columns.NumDoc & " NumDoc", DALSASE.FolhaCofreMovimento.Columns.Fk_Sector & " Fk_Sector", DALSASE.Sector.Columns.AbreviaturaSector & " AbreviaturaSector", DALSASE.Sector.Columns.DescricaoSector & " DescricaoSector", DALSASE.FolhaCofreMovimento.Columns.ReceitasDespesasDebito & " ReceitasDespesasDebito", DALSASE.FolhaCofreMovimento.Columns.ReceitasDespesasCredito & " ReceitasDespesasCredito", DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioDebito & " MovimentoBancarioDebito", DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioCredito & " MovimentoBancarioCredito", DALSASE.FolhaCofreMovimento.Columns.DataMovimento & " AS DataMovimento ", DALSASE.FolhaCofrePrincipal.Columns.Data & " Data").From(DALSASE.FolhaCofrePrincipal.Schema).InnerJoin(DALSASE.FolhaCofreMovimento.Fk_FolhaCofrePrincipalColumn, DALSASE.FolhaCofrePrincipal.Pk_FolhaCofrePrincipalColumn).LeftOuterJoin(DALSASE.Sector.Pk_SectorColumn, DALSASE.FolhaCofreMovimento.Fk_SectorColumn).BuildSqlStatement() +
               " Where " + DALSASE.FolhaCofrePrincipal.Columns.Fk_Escola + " = @pkEscola" & " AND YEAR(" & DALSASE.FolhaCofrePrincipal.Columns.Data & ") = @anoEconomico" &
               " AND (" & DALSASE.FolhaCofreMovimento.Columns.DataMovimento & " IS NULL)" &
               " AND ((" + DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioCredito & " <> 0) OR (" + DALSASE.FolhaCofreMovimento.Columns.MovimentoBancarioDebito & " <> 0)) " &
               " Order By " + DALSASE.FolhaCofrePrincipal.Columns.Data + " , " & DALSASE.FolhaCofreMovimento.Columns.NumDoc & " "

        Dim UTILSERV As New GLOBAL_.UtilService

        Dim LdsReconc As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Sase, sSQL, SQL.Parameter(Of Integer)("pkEscola", pkEscola), SQL.Parameter(Of Integer)("anoEconomico", anoEconomico))

        For Each riReconc As DataRow In LdsReconc.Rows
            Dim DataMovimento As String
            DataMovimento = If(riReconc("DataMovimento") Is DBNull.Value, "", CDate(riReconc("DataMovimento")).To_ddmmyyyy_ZeroPadded)
            LDto.Add(New DALDTOsSASE.DTOFolhaDeCofreRecBancaria(riReconc.Try("Pk_FolhaCofreMovimento", 0), riReconc.Try("Fk_FolhaCofreMovimento", 0), riReconc.Try("Fk_FolhaCofrePrincipal", 0), riReconc.Try("DescricaoMovimento", ""), riReconc.Try("NumDoc", 0), riReconc.Try("Fk_Sector", 0), riReconc.Try("AbreviaturaSector", ""), riReconc.Try("ReceitasDespesasDebito", CDbl(0)), riReconc.Try("ReceitasDespesasCredito", CDbl(0)), riReconc.Try("MovimentoBancarioDebito", CDbl(0)), riReconc.Try("MovimentoBancarioCredito", CDbl(0)), riReconc.Try("Data", New DateTime(1900, 1, 1)).Date, riReconc.Try("DescricaoSector", ""), DataMovimento, 0))
            If (Trim(LPkNaoListar) = "") Then
                LPkNaoListar = CStr(riReconc("Pk_FolhaCofreMovimento"))
            Else
                LPkNaoListar += (", " + CStr(riReconc("Pk_FolhaCofreMovimento")))
            End If

        Next riReconc
        Return LDto


    End Function

    ''' <summary>
    ''' Bulk reconciliation for earlier years: one UPDATE sets DataMovimento of the chosen movements
    ''' to the date of their own cash sheet, after an audit entry is written through
    ''' AuxiliosGalmelioService. Only movements of IDEscola are changed, so keys of another school's
    ''' movements have no effect.
    ''' </summary>
    Public Sub ReconciliaMovimentos_Auxilio(ByVal IDEscola As Integer, ByVal LPKs As String, ByVal Ano As Integer, ByVal UtilizadorLOG As String)

        Dim strLOG As String = ""
        Dim userName As String

        userName = "Auxilio Rec Mov Anterior-" + UtilizadorLOG
        ' The ModifiedBY value is the prefixed name cut to its first 50 characters with Mid; the
        ' audit entry receives UtilizadorLOG unchanged.
        userName = Mid(userName, 1, 50)

        Dim serv As New AuxiliosGalmelioService
        serv.SaveLog("AUXILIO RECONCILIAR MOVIMENTOS ANOS ANTERIORES", 0, "", "Reconciliar Movimentos Ano " + CStr(Ano) + "", Ano, "", UtilizadorLOG)
        'RECONCILIA MOVIMENTOS SELECIONADOS - SO OS MOVIMENTOS QUE ESTAO ESCOLHIDOS
        '--------------------------------------------------------------------------

        'Apenas numeros inteiros entram na lista de pks
        Dim pksValidos As New List(Of String)
        If (LPKs IsNot Nothing) Then
            ' Example: "12, 7;x 9" gives 12, 7 and 9; a leading minus sign is kept and every other
            ' character is dropped.
            For Each m As Match In Regex.Matches(LPKs, "-?\d+")
                pksValidos.Add(m.Value)
            Next
        End If
        ' With no keys the list becomes (-1), so IN ( ) stays valid SQL.
        If (pksValidos.Count = 0) Then pksValidos.Add("-1")
        Dim listaPKs As String = "(" + String.Join(", ", pksValidos) + ")"

        ' Each movement takes the Data of its own principal sheet, so the reconciliation date is
        ' the sheet date, not today; GETDATE() only stamps ModifiedON.
        strLOG = "UPDATE F_FolhaCofreMovimento SET " _
              + "F_FolhaCofreMovimento.DataMovimento = F_FolhaCofrePrincipal.Data, " _
              + "ModifiedON = GETDATE(), ModifiedBY = @Log "

        strLOG += "FROM F_FolhaCofreMovimento INNER JOIN F_FolhaCofrePrincipal ON " _
                + "F_FolhaCofreMovimento.FK_FolhaCofrePrincipal = F_FolhaCofrePrincipal.PK_FolhaCofrePrincipal " _
                + "WHERE (F_FolhaCofrePrincipal.FK_Escola = @IDEscola) AND " _
                + "(F_FolhaCofreMovimento.PK_FolhaCofreMovimento IN " + listaPKs + ")"

        Dim utilserv As New GLOBAL_.UtilService

        ' SQL.X runs the statement with @IDEscola and @Log bound as parameters, while the key list
        ' is part of the text.
        SQL.X(ConnString.SubsonicProviderHelpers.Sase, strLOG, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of String)("Log", userName))


    End Sub


    ''' <summary>
    ''' Clears the reconciliation date of each listed movement, loading it by the DTO's
    ''' FK_FolhaCofreMovimento and skipping keys with no record. Save is called for every record
    ''' found, without the IsDirty check used in UpdateDataMovimento.
    ''' </summary>
    Public Sub CancelDataMovimentoReconciliacao(ByVal Ldto As List(Of DALDTOsSASE.DTOReconciliacaoBancariaMovimento), ByVal LogUtilizador As String)
        For Each riCanc As DALDTOsSASE.DTOReconciliacaoBancariaMovimento In Ldto
            Dim dalf As New DALSASE.FolhaCofreMovimento(riCanc.FK_FolhaCofreMovimento)
            If (dalf.IsNew) Then Continue For
            dalf.DataMovimentoHasValue = False
            dalf.Save(LogUtilizador)
        Next
    End Sub

    ''' <summary>
    ''' Creates an opening movement for reconciliation: first a principal sheet for the school dated
    ''' Dia, then one movement under it that carries the bank debit and credit, with no receipts or
    ''' expenses and no reconciliation date, so the list methods treat it as unreconciled. The sheet
    ''' is saved first because its new key becomes the movement's Fk_FolhaCofrePrincipal; both saves
    ''' record the same fixed label.
    ''' </summary>
    Public Sub CreateMovimentosAnteriores(ByVal IDEscola As Integer, ByVal Dia As Date, ByVal NumeroDoc As Integer, ByVal TipoMovimento As Integer, ByVal Descricao As String, ByVal CaixaDebito As Double, ByVal CaixaCredito As Double)
        Dim firDAL As New DALSASE.FolhaCofrePrincipal(0)
        firDAL.Fk_Escola = IDEscola
        firDAL.Data = Dia.Date
        firDAL.Save("AUXILIO CRIAR MOVIMENTOS ANTERIORES REC. BANC.")


        Dim fimDAL As New DALSASE.FolhaCofreMovimento(0)
        fimDAL.Fk_FolhaCofreMovimento = 0
        fimDAL.Fk_FolhaCofrePrincipal = firDAL.Pk_FolhaCofrePrincipal
        fimDAL.Fk_TipoMovimentoFolhaCofre = TipoMovimento
        fimDAL.DescricaoMovimento = Descricao
        fimDAL.NumDoc = NumeroDoc
        fimDAL.Fk_Sector = 0
        fimDAL.ReceitasDespesasDebito = 0.0
        fimDAL.ReceitasDespesasCredito = 0.0
        ' CaixaDebito and CaixaCredito go into the bank columns, and the list queries keep a
        ' movement only when at least one of these is non-zero.
        fimDAL.MovimentoBancarioDebito = CaixaDebito
        fimDAL.MovimentoBancarioCredito = CaixaCredito
        fimDAL.DataMovimentoHasValue = False
        fimDAL.Save("AUXILIO CRIAR MOVIMENTOS ANTERIORES REC. BANC.")
    End Sub

#End Region


End Class

End Namespace
