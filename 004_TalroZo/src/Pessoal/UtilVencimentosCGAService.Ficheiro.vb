Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>
''' The CGA file (the monthly statement of pay, quotas and employer contributions): a header per school
''' and month (FicheiroCGA) and a line per payslip CGA line (FicheiroCGAValores), split by funding source.
''' </summary>
Partial Public Class UtilVencimentosCGAService

    ''' <summary>
    ''' Connection string of the Pessoal provider, shared by every query and delete in this class.
    ''' </summary>
    Private Shared ReadOnly CnCGA As String = SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal

    ''' <summary>The stored CGA file of the school and month; 0 when none.</summary>
    Public Function DaIDFicheiroCGA(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As Integer
        ' TOP 1 has no ORDER BY, so if several headers exist for the same school, year and month,
        ' the database decides which key is returned.
        Dim T As DataTable = SQL.Q(CnCGA, "SELECT TOP 1 " & FicheiroCGA.Columns.Pk_FicheiroCGA & " FROM " & Tables.FicheiroCGA & " WHERE (" & FicheiroCGA.Columns.Fk_Escola & " = @IDEscola) AND (" &
                                   FicheiroCGA.Columns.Ano & " = @Ano) AND (" & FicheiroCGA.Columns.Mes & " = @Mes)",
                                   SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
        ' No header yields 0, which is also the value ApagaFicheiroCGA treats as nothing to
        ' delete.
        If T.Rows.Count = 0 Then Return 0
        Return T.Rows(0).Try(FicheiroCGA.Columns.Pk_FicheiroCGA, 0)
    End Function

    ''' <summary>
    ''' The file's lines: one per CGA line of the month's payslips (FKPessoal 0: everyone), its pay, quota
    ''' and employer contribution put in the column of the payslip's funding source (111, 123 or 242) and
    ''' in the totals. Angola's schools keep the same layout.
    ''' </summary>
    Public Function CalculaValoresFicheiroCGA(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FKPessoal As Integer, ByVal Angola As Boolean) As List(Of DTOLinhaFicheiroCGA)
        Dim V As String = Tables.Vencimento, P As String = Tables.Pessoal, C As String = Tables.VencimentosDescontosCGA, CS As String = Tables.CodigosSituacaoCGA
        ' Each CGA line of a payslip gives one row, so a payslip with two CGA lines gives two file
        ' lines. The inner joins drop payslips with no CGA line or no matching person. The left
        ' join keeps lines whose situation code is missing, and their code and designation are
        ' then read as "". "@FKPessoal = 0 OR" makes 0 select everyone, and rows come back ordered
        ' by name.
        Dim S As String = "SELECT " & V & "." & Vencimento.Columns.Pk_Vencimento & " AS FK_Vencimento, " & V & "." & Vencimento.Columns.Fk_Pessoal & " AS FK_Pessoal, " & V & "." & Vencimento.Columns.FonteFinanciamento & " AS FF, " &
                          P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & " AS Numproc, " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & " AS Nome, " &
                          C & "." & VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " AS FKSituacao, " & CS & "." & CodigosSituacaoCGA.Columns.Codigo & " AS CodigoSituacao, " & CS & "." & CodigosSituacaoCGA.Columns.Designacao & " AS Designacao, " &
                          C & "." & VencimentosDescontosCGA.Columns.DataEfeito & " AS DataEfeito, " & C & "." & VencimentosDescontosCGA.Columns.CodigoMovimento & " AS Movimento, " &
                          C & "." & VencimentosDescontosCGA.Columns.NumeroDias & " AS Dias, " & C & "." & VencimentosDescontosCGA.Columns.HorarioParcial & " AS HorarioParcial, " &
                          C & "." & VencimentosDescontosCGA.Columns.CategoriaProfissional & " AS Categoria, " & C & "." & VencimentosDescontosCGA.Columns.Remuneracao & " AS Remuneracao, " &
                          C & "." & VencimentosDescontosCGA.Columns.Desconto & " AS Quota, " & C & "." & VencimentosDescontosCGA.Columns.EntidadePatronal & " AS Contribuicao, " &
                          C & "." & VencimentosDescontosCGA.Columns.InseriuRegistoManual & " AS Manual" &
                          " FROM " & V & " INNER JOIN " & C & " ON " & C & "." & VencimentosDescontosCGA.Columns.Fk_Vencimento & " = " & V & "." & Vencimento.Columns.Pk_Vencimento &
                          " INNER JOIN " & P & " ON " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " = " & V & "." & Vencimento.Columns.Fk_Pessoal &
                          " LEFT JOIN " & CS & " ON " & CS & "." & CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA & " = " & C & "." & VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA &
                          " WHERE (" & V & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & V & "." & Vencimento.Columns.Mes & " = @Mes)" &
                          " AND (@FKPessoal = 0 OR " & V & "." & Vencimento.Columns.Fk_Pessoal & " = @FKPessoal) ORDER BY Nome"
        Dim T As DataTable = SQL.Q(CnCGA, S, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FKPessoal", FKPessoal))
        ' The three funding-source codes, looked up once for the whole file; the 123 code also
        ' depends on the month. Each row's FF is compared against them.
        Dim FF111 As Integer = GLOBAL_.FFService.GetFF_111(Ano), FF123 As Integer = GLOBAL_.FFService.GetFF_123(Ano, Mes), FF242 As Integer = UtilVencimentosService.GetFF242(Ano)
        ' The employer rate is turned into a percentage (a fraction such as 0.2 becomes 20), and
        ' every line carries the same value.
        Dim TaxaEnt As Double = UtilVencimentosService.GetTaxaCGAEntidadePatronal(Ano) * 100
        Dim Lista As New List(Of DTOLinhaFicheiroCGA)
        For Each R As DataRow In T.Rows
            Dim FF As Integer = R.Try("FF", 0)
            Dim Remun As Double = R.Try(Of Double)("Remuneracao", 0), Quo As Double = R.Try(Of Double)("Quota", 0), Con As Double = R.Try(Of Double)("Contribuicao", 0)
            ' 111 is checked first and 123 second. Any other FF, including 0 or an unknown code,
            ' falls into the 242 columns. If the 111 and 123 codes were equal, 111 would win.
            Dim Em111 As Boolean = (FF = FF111), Em123 As Boolean = (FF = FF123 AndAlso Not Em111), Em242 As Boolean = Not Em111 AndAlso Not Em123
            ' A null effect date becomes "", and GravaFicheiroCGA then leaves the stored date
            ' unset.
            Dim Data As String = If(IsDBNull(R("DataEfeito")), "", CDate(R("DataEfeito")).ToString("dd-MM-yyyy"))
            Dim Movimento As Integer = 0
            ' A movement code that is not a whole number leaves Movimento at 0.
            Integer.TryParse(R.Try("Movimento", ""), Movimento)
            ' The first argument 0 marks a line not yet stored. Val reads the leading number of
            ' the part-time hours text, giving 0 when there is none. The totals always take the
            ' full amounts, whatever the source. The worker rate is Quota / Remuneracao * 100,
            ' rounded to 2 places: a quota of 110 on pay of 1000 gives 11. Pay of 0 gives a rate
            ' of 0 and avoids dividing by zero.
            Lista.Add(New DTOLinhaFicheiroCGA(0, CStr(FF), R.Try("FK_Vencimento", 0), R.Try("FK_Pessoal", 0), R.Try("Numproc", 0), R.Try("Nome", ""),
                                              DescontosService.DaNumeroDescontoPessoal(R.Try("FK_Pessoal", 0), DTOVencimentoDesconto.eTipoDesconto.CGA),
                                              R.Try("FKSituacao", 0), R.Try("CodigoSituacao", ""), R.Try("Designacao", ""), Data, Movimento, R.Try(Of Double)("Dias", 0), 0,
                                              Val(R.Try("HorarioParcial", "")), R.Try("Categoria", ""),
                                              If(Em111, Remun, 0), If(Em111, Quo, 0), If(Em111, Con, 0), If(Em242, Remun, 0), If(Em242, Quo, 0), If(Em242, Con, 0),
                                              Remun, Quo, Con, If(Remun = 0, 0, GLOBAL_.UtilService.Arredonda(Quo / Remun * 100, 2)), TaxaEnt, R.Try("Manual", False), False,
                                              If(Em123, Remun, 0), If(Em123, Quo, 0), If(Em123, Con, 0)))
        Next
        ' The lines keep the query's order by name.
        Return Lista
    End Function

    ''' <summary>Stores the file's header and its lines; returns the header's key.</summary>
    Public Function GravaFicheiroCGA(ByVal PKFicheiroCGA As Integer, ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal Linhas As List(Of DTOLinhaFicheiroCGA), ByVal LogUtilizadorIP As String) As Integer
        ' The header is saved before its lines, so that Pk_FicheiroCGA holds the key the lines
        ' point to, including when the header is new.
        Dim F As New FicheiroCGA(PKFicheiroCGA)
        F.Fk_Escola = IDEscola
        F.Ano = Ano
        F.Mes = Mes
        F.Save(LogUtilizadorIP)
        ' Each line is loaded by its own key, so lines built by CalculaValoresFicheiroCGA (key 0)
        ' are handled as new and previously stored ones are overwritten.
        For Each L As DTOLinhaFicheiroCGA In Linhas
            Dim V As New FicheiroCGAValore(L.PK_FicheiroCGAValor)
            V.Fk_FicheiroCGA = F.Pk_FicheiroCGA
            V.Fk_Vencimento = L.FK_Vencimento
            V.Fk_Pessoal = L.FK_Pessoal
            V.NomeBeneficiario = L.Nome_Beneficiario
            V.NumeroCGA = L.Numero_CGA
            V.CodigoSituacao = L.Codigo_Situacao
            ' An empty date is skipped rather than converted, so DataEfeito keeps whatever the
            ' record already had.
            If L.Data_Efeito <> "" Then V.DataEfeito = GLOBAL_.UtilService.CDateMinha(L.Data_Efeito)
            ' Movement and part-time hours are stored as text; a movement of 0 is written as "0".
            V.Movimento = CStr(L.Codigo_Movimento)
            V.NumeroDias = L.Numero_Dias
            V.HorarioParcial = CStr(L.Horario_Parcial)
            V.CategoriaProfissional = L.Categoria_Profissional
            V.Remuneracao111Valor = L.Remuneracao_111
            V.Quota111Valor = L.Quota_111
            V.Contribuicao111Valor = L.Contribuicao_111
            V.Remuneracao123Valor = L._Remuneracao123
            V.Quota123Valor = L._Quota123
            V.Contribuicao123Valor = L._Contribuicao123
            V.Remuneracao242Valor = L.Remuneracao_242
            V.Quota242Valor = L.Quota_242
            V.Contribuicao242Valor = L.Contribuicao_242
            V.Remuneracao = L.Remuneracao_Final
            V.Quota = L.Quota_Final
            V.Contribuicao = L.Contribuicao_Final
            V.TaxaFuncionario = L.Taxa_Beneficiario
            V.TaxaEntidade = L.Taxa_Entidade
            V.RegistoManual = L.Registo_Manual
            V.Save(LogUtilizadorIP)
        Next
        ' The header's key, used by callers to find the file again.
        Return F.Pk_FicheiroCGA
    End Function

    ''' <summary>Deletes a stored CGA file (its lines, then its header).</summary>
    Public Sub ApagaFicheiroCGA(ByVal IDFicheiroCGA As Integer, ByVal Utilizador As String)
        ' 0 is the "no file" value returned by DaIDFicheiroCGA.
        If IDFicheiroCGA = 0 Then Exit Sub
        ' The lines are deleted before the header, so no line is left referring to a header that
        ' no longer exists.
        SQL.X(CnCGA, "DELETE FROM " & Tables.FicheiroCGAValore & " WHERE (" & FicheiroCGAValore.Columns.Fk_FicheiroCGA & " = @ID)", SQL.Parameter("ID", IDFicheiroCGA))
        SQL.X(CnCGA, "DELETE FROM " & Tables.FicheiroCGA & " WHERE (" & FicheiroCGA.Columns.Pk_FicheiroCGA & " = @ID)", SQL.Parameter("ID", IDFicheiroCGA))
    End Sub

    ''' <summary>
    ''' Corrects a payslip whose CGA file line differs from the sum of its sources: the payslip's CGA line of
    ''' that situation and movement takes the variations (pay, quota, employer contribution), and the file's
    ''' line takes the corrected totals. With TemVencimentoFF111 false the variation stays on the line as given.
    ''' </summary>
    Public Sub RectificaVencimentoDiferencasFicheiroCGA(ByVal PKFicheiroCGAValor As Integer, ByVal FKPessoal As Integer, ByVal FKVencimento As Integer, ByVal TemVencimentoFF111 As Boolean,
                                                       ByVal VariacaoRemuneracao As Double, ByVal VariacaoQuota As Double, ByVal VariacaoContribuicao As Double,
                                                       ByVal Remuneracao As Double, ByVal Quota As Double, ByVal Contribuicao As Double,
                                                       ByVal FKCodigoSituacao As Integer, ByVal CodigoMovimento As Integer, ByVal DataEfeito As String, ByVal LogUtilizadorIP As String,
                                                       Optional ByVal FF As Integer = 0)
        ' The payslip's CGA line is matched only on the payslip and the situation code. If several
        ' lines match, TOP 1 picks one without a defined order.
        Dim T As DataTable = SQL.Q(CnCGA, "SELECT TOP 1 " & VencimentosDescontosCGA.Columns.Pk_VencimentoDescontoCGA & " FROM " & Tables.VencimentosDescontosCGA & " WHERE (" &
                                   VencimentosDescontosCGA.Columns.Fk_Vencimento & " = @FKVencimento) AND (" & VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " = @FKSituacao)",
                                   SQL.Parameter("FKVencimento", FKVencimento), SQL.Parameter("FKSituacao", FKCodigoSituacao))
        ' When no payslip line matches, the payslip is left as it is, but the file line below is
        ' still corrected.
        If T.Rows.Count > 0 Then
            Dim L As New VencimentosDescontosCGA(T.Rows(0).Try(VencimentosDescontosCGA.Columns.Pk_VencimentoDescontoCGA, 0))
            ' The variations are added to the stored amounts and rounded to 2 places. For example,
            ' pay of 1000.00 with a variation of -12.50 becomes 987.50.
            L.Remuneracao = GLOBAL_.UtilService.Arredonda(L.Remuneracao + VariacaoRemuneracao, 2)
            L.Desconto = GLOBAL_.UtilService.Arredonda(L.Desconto + VariacaoQuota, 2)
            L.EntidadePatronal = GLOBAL_.UtilService.Arredonda(L.EntidadePatronal + VariacaoContribuicao, 2)
            L.Save(LogUtilizadorIP)
        End If
        ' A key of 0 means there is no stored file line to correct.
        If PKFicheiroCGAValor <> 0 Then
            Dim V As New FicheiroCGAValore(PKFicheiroCGAValor)
            ' The file line's pay takes Remuneracao as given, with no variation added. Quota and
            ' contribution add their variations only when TemVencimentoFF111 is True: a quota of
            ' 100 with VariacaoQuota 5 becomes 105, or stays 100 when it is False.
            V.Remuneracao = GLOBAL_.UtilService.Arredonda(Remuneracao, 2)
            V.Quota = GLOBAL_.UtilService.Arredonda(Quota + If(TemVencimentoFF111, VariacaoQuota, 0), 2)
            V.Contribuicao = GLOBAL_.UtilService.Arredonda(Contribuicao + If(TemVencimentoFF111, VariacaoContribuicao, 0), 2)
            ' Flags the file line as changed by hand, separate from RegistoManual, which
            ' GravaFicheiroCGA copies from the payslip.
            V.AlteracaoManual = True
            V.Save(LogUtilizadorIP)
        End If
    End Sub

End Class
End Namespace
