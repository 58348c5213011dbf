Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>
''' The ADSE file (the monthly statement of the health scheme's deductions and employer contributions): a
''' header per school and month (FicheiroADSE) and a line per payslip ADSE line, split by funding source.
''' </summary>
Public Class ADSEService

    ''' <summary>
    ''' Every query in this class runs against this one connection string, which is read once when
    ''' the class is first used.
    ''' </summary>
    Private Shared ReadOnly Cn As String = SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal

    ''' <summary>The stored ADSE file of the school and month; 0 when none.</summary>
    Public Function DaIDFicheiroADSE(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As Integer
        ' If several headers exist for the same school, year and month, TOP 1 without an ORDER BY
        ' does not fix which of them comes back.
        Dim T As DataTable = SQL.Q(Cn, "SELECT TOP 1 " & FicheiroADSE.Columns.Pk_FicheiroADSE & " FROM " & Tables.FicheiroADSE & " WHERE (" & FicheiroADSE.Columns.Fk_Escola & " = @IDEscola) AND (" &
                                   FicheiroADSE.Columns.Ano & " = @Ano) AND (" & FicheiroADSE.Columns.Mes & " = @Mes)", SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
        ' A result of 0 means "no stored file". DaFicheiroADSE and ApagaFicheiroADSE both treat 0
        ' that way.
        If T.Rows.Count = 0 Then Return 0
        Return T.Rows(0).Try(FicheiroADSE.Columns.Pk_FicheiroADSE, 0)
    End Function

    ''' <summary>
    ''' The file's lines: one per ADSE line of the month's payslips (FKPessoal 0: everyone), the pay, the
    ''' deduction and the employer's contribution put in the column of the payslip's funding source and in the
    ''' totals; the month reported is the line's own (a back-pay line reports its month).
    ''' </summary>
    Public Function CalculaValoresFicheiroADSE(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FKPessoal As Integer, ByVal Angola As Boolean) As List(Of DTOLinhaFicheiroADSE)
        Dim V As String = Tables.Vencimento, P As String = Tables.Pessoal, A As String = Tables.VencimentosDescontosADSE
        ' The inner joins drop payslips that have no ADSE line or no staff row. A payslip with
        ' several ADSE lines, for example back pay for two earlier months, gives one row per line.
        ' @FKPessoal = 0 lets a single query serve both one person and everyone.
        Dim S As String = "SELECT " & V & "." & Vencimento.Columns.Pk_Vencimento & " AS FK_Vencimento, " & V & "." & Vencimento.Columns.Fk_Pessoal & " AS FK_Pessoal, " & V & "." & Vencimento.Columns.FonteFinanciamento & " AS FF, " &
                          P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & " AS Numproc, " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & " AS Nome, " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Cf & " AS CF, " &
                          A & "." & VencimentosDescontosADSE.Columns.TipoMovimento & " AS Tipo, " & A & "." & VencimentosDescontosADSE.Columns.AnoDesconto & " AS AnoD, " & A & "." & VencimentosDescontosADSE.Columns.MesDesconto & " AS MesD, " &
                          A & "." & VencimentosDescontosADSE.Columns.Remuneracao & " AS Remun, " & A & "." & VencimentosDescontosADSE.Columns.ValorDesconto & " AS Desconto, " & A & "." & VencimentosDescontosADSE.Columns.ValorEntidade & " AS Entidade" &
                          " FROM " & V & " INNER JOIN " & A & " ON " & A & "." & VencimentosDescontosADSE.Columns.Fk_Vencimento & " = " & V & "." & Vencimento.Columns.Pk_Vencimento &
                          " INNER JOIN " & P & " ON " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " = " & V & "." & Vencimento.Columns.Fk_Pessoal &
                          " WHERE (" & V & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & V & "." & Vencimento.Columns.Mes & " = @Mes)" &
                          " AND (@FKPessoal = 0 OR " & V & "." & Vencimento.Columns.Fk_Pessoal & " = @FKPessoal) ORDER BY Nome"
        Dim T As DataTable = SQL.Q(Cn, S, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FKPessoal", FKPessoal))
        ' The source codes come from FFService for the year, and for 123 also for the month. They
        ' are looked up once, outside the loop.
        Dim FF111 As Integer = GLOBAL_.FFService.GetFF_111(Ano), FF123 As Integer = GLOBAL_.FFService.GetFF_123(Ano, Mes)
        Dim Lista As New List(Of DTOLinhaFicheiroADSE)
        For Each R As DataRow In T.Rows
            Dim FF As Integer = R.Try("FF", 0)
            ' Exactly one flag is true. A source equal to FF111 counts as 111 even if it also
            ' equals FF123, and any source matching neither code falls to 242.
            Dim E111 As Boolean = (FF = FF111), E123 As Boolean = (FF = FF123 AndAlso Not E111), E242 As Boolean = Not E111 AndAlso Not E123
            ' Missing amounts read as 0, so a line with a null contribution still appears, with 0
            ' in its contribution columns.
            Dim Rm As Double = R.Try(Of Double)("Remun", 0), De As Double = R.Try(Of Double)("Desconto", 0), Co As Double = R.Try(Of Double)("Entidade", 0)
            ' A null year or month falls back to the file's year and to the month that
            ' GetMesNormalDoMesAdicional gives for Mes.
            Dim AnoD As Integer = R.Try("AnoD", Ano), MesD As Integer = R.Try("MesD", UtilVencimentosService.GetMesNormalDoMesAdicional(Mes))
            ' A stored 0 gets the same fallback as a null. For example, AnoD 0 in a 2023 file
            ' becomes 2023.
            If AnoD = 0 Then AnoD = Ano
            If MesD = 0 Then MesD = UtilVencimentosService.GetMesNormalDoMesAdicional(Mes)
            ' New Date throws if MesD is outside 1 to 12, so a bad stored month stops the whole
            ' calculation.
            Dim Inicio As New Date(AnoD, MesD, 1)
            ' Both keys are 0 because the line is not stored yet. The period runs from the first
            ' to the last day of the line's month: AnoD 2024 and MesD 2 give 01-02-2024 to
            ' 29-02-2024 and the code "202402". CF is capped at Integer.MaxValue before CInt, so a
            ' large value cannot overflow. Each amount goes into the column of its one flagged
            ' source and into the total.
            Lista.Add(New DTOLinhaFicheiroADSE(0, 0, R.Try("FK_Vencimento", 0), R.Try("FK_Pessoal", 0), R.Try("Numproc", 0), R.Try("Nome", ""), CInt(Math.Min(R.Try(Of Double)("CF", 0), Integer.MaxValue)),
                                               DescontosService.DaNumeroDescontoPessoal(R.Try("FK_Pessoal", 0), 3), "", "", Inicio.AddMonths(1).AddDays(-1).ToString("dd-MM-yyyy"),
                                               AnoD.ToString("0000") & MesD.ToString("00"), "", R.Try("Tipo", 1), Inicio.ToString("dd-MM-yyyy"), Inicio.AddMonths(1).AddDays(-1).ToString("dd-MM-yyyy"), CStr(FF),
                                               If(E111, Rm, 0), If(E123, Rm, 0), If(E242, Rm, 0), Rm, If(E111, De, 0), If(E123, De, 0), If(E242, De, 0), De,
                                               If(E111, Co, 0), If(E123, Co, 0), If(E242, Co, 0), Co, 0, 0, False, 0, 0, 0, 0, False))
        Next
        ' The list keeps the query's order by name.
        Return Lista
    End Function

    ''' <summary>Stores the file's header (service code, NIPC, name, DUC reference, withholding, file number) and a line per beneficiary.</summary>
    Public Function GravaFicheiroADSE(ByVal PKFicheiroADSE As Integer, ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal CodigoServico As String, ByVal Nipc As String,
                                      ByVal Nome As String, ByVal ReferenciaDUC As String, ByVal RetencaoOE As String, ByVal NumeroFicheiro As Integer, ByVal Linhas As List(Of DTOLinhaFicheiroADSE),
                                      ByVal Utilizador As String) As Integer
        Dim F As New FicheiroADSE(PKFicheiroADSE)
        F.Fk_Escola = IDEscola
        F.Ano = Ano
        F.Mes = Mes
        F.CodigoServico = CodigoServico
        F.Nipc = Nipc
        F.Nome = Nome
        F.ReferenciaDUC = ReferenciaDUC
        ' Val reads only the leading number and always uses '.' as the decimal point. So "12.5"
        ' gives 12.5, "12,5" gives 12, and empty text gives 0.
        F.RetencaoOE = Val(RetencaoOE)
        F.NumeroFicheiro = CStr(NumeroFicheiro)
        ' The header is saved first so that its key exists before the lines point to it.
        F.Save(Utilizador)
        For Each L As DTOLinhaFicheiroADSE In Linhas
            ' Each line keeps only the beneficiary's NIF and the header key. The amounts are
            ' recalculated by CalculaValoresFicheiroADSE each time rather than read back.
            Dim V As New FicheiroADSEValore(L.PK_LinhaFicheiroADSE)
            V.Fk_FicheiroADSE = F.Pk_FicheiroADSE
            V.Nif = CStr(L.NIF_Beneficiario)
            V.Save(Utilizador)
            ' The stored keys are written back into the caller's DTOs, so the same list can be
            ' saved again as updates.
            L.PK_LinhaFicheiroADSE = V.Pk_FicheiroADSEValore
            L.FK_FicheiroADSE = F.Pk_FicheiroADSE
        Next
        Return F.Pk_FicheiroADSE
    End Function

    ''' <summary>Deletes a stored ADSE file (its lines, then its header).</summary>
    Public Sub ApagaFicheiroADSE(ByVal IDFicheiroADSE As Integer, ByVal Utilizador As String)
        ' 0 is DaIDFicheiroADSE's "none stored" result, so there is nothing to delete.
        If IDFicheiroADSE = 0 Then Exit Sub
        ' The lines go before the header so that no line is left pointing at a removed header.
        SQL.X(Cn, "DELETE FROM " & Tables.FicheiroADSEValore & " WHERE " & FicheiroADSEValore.Columns.Fk_FicheiroADSE & " = @ID", SQL.Parameter("ID", IDFicheiroADSE))
        SQL.X(Cn, "DELETE FROM " & Tables.FicheiroADSE & " WHERE " & FicheiroADSE.Columns.Pk_FicheiroADSE & " = @ID", SQL.Parameter("ID", IDFicheiroADSE))
    End Sub

    ''' <summary>
    ''' The month's ADSE file: the stored header (made now when the month is open and there is none) with the
    ''' lines worked out from the payslips.
    ''' </summary>
    Public Function DaFicheiroADSE(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal MesBloqueado As Boolean,
                                   Optional ByVal LogUtilizadorIP As String = "", Optional ByVal Angola As Boolean = False) As DTOFicheiroADSE
        ' The lines are always recalculated from the payslips for all staff, whether or not a file
        ' is stored.
        Dim Linhas As List(Of DTOLinhaFicheiroADSE) = CalculaValoresFicheiroADSE(IDEscola, Ano, Mes, 0, Angola)
        Dim ID As Integer = DaIDFicheiroADSE(IDEscola, Ano, Mes)
        ' A header is created only when none exists, the month is open, and there is at least one
        ' line. A blocked month with no stored file returns ID 0 along with the calculated lines.
        If ID = 0 AndAlso Not MesBloqueado AndAlso Linhas.Count > 0 Then
            ' The new header starts with empty text fields and a withholding of "0". Saving also
            ' gives the lines their keys.
            ID = GravaFicheiroADSE(0, IDEscola, Ano, Mes, "", "", "", "", "0", 0, Linhas, LogUtilizadorIP)
        End If
        ' Every line takes the header key, which is 0 when no header exists.
        Linhas.ForEach(Sub(l) l.FK_FicheiroADSE = ID)
        ' Only the key, school, year and month of the header are returned. The stored service
        ' code, NIPC and other header fields are not read here.
        Return New DTOFicheiroADSE With {.PK_FicheiroADSE = ID, .FK_Escola = IDEscola, .Ano_Ficheiro = Ano, .Mes_Ficheiro = Mes, .FicheiroADSE_Valores = Linhas}
    End Function

    ''' <summary>
    ''' Corrects a payslip whose ADSE line differs from the file: the payslip's ADSE line of that movement and
    ''' month takes the variations of the deduction and of the employer's contribution.
    ''' </summary>
    Public Sub RectificaVencimentoDiferencasFicheiroADSE(ByVal PKLinhaFicheiroADSE As Integer, ByVal FKVencimento As Integer, ByVal VariacaoDesconto As Double, ByVal VariacaoContribuicao As Double,
                                                        ByVal TipoMovimento As Integer, ByVal AnoLinha As Integer, ByVal MesLinha As Integer, ByVal Utilizador As String)
        ' The payslip's ADSE line is matched by payslip, movement type, year and month. These are
        ' the same values a file line carries as Tipo, AnoD and MesD.
        Dim T As DataTable = SQL.Q(Cn, "SELECT TOP 1 " & VencimentosDescontosADSE.Columns.Pk_VencimentosDescontosADSE & " FROM " & Tables.VencimentosDescontosADSE & " WHERE (" &
                                   VencimentosDescontosADSE.Columns.Fk_Vencimento & " = @FKV) AND (" & VencimentosDescontosADSE.Columns.TipoMovimento & " = @Tipo) AND (" &
                                   VencimentosDescontosADSE.Columns.AnoDesconto & " = @Ano) AND (" & VencimentosDescontosADSE.Columns.MesDesconto & " = @Mes)",
                                   SQL.Parameter("FKV", FKVencimento), SQL.Parameter("Tipo", TipoMovimento), SQL.Parameter("Ano", AnoLinha), SQL.Parameter("Mes", MesLinha))
        ' When no ADSE line matches, nothing changes and no error is raised.
        If T.Rows.Count = 0 Then Exit Sub
        Dim L As New VencimentosDescontosADSE(T.Rows(0).Try(VencimentosDescontosADSE.Columns.Pk_VencimentosDescontosADSE, 0))
        ' The variation is added and the sum rounded to 2 decimals. For example, 35.20 plus 1.234
        ' gives 36.43, and a negative variation lowers the deduction.
        L.ValorDesconto = GLOBAL_.UtilService.Arredonda(L.ValorDesconto + VariacaoDesconto, 2)
        L.ValorEntidade = GLOBAL_.UtilService.Arredonda(L.ValorEntidade + VariacaoContribuicao, 2)
        ' The deduction and the contribution are saved together in one Save.
        L.Save(Utilizador)
    End Sub

End Class
End Namespace
