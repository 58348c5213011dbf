Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>The payroll's one-off start-up tasks and repairs.</summary>
Partial Public Class AuxiliosService

    Private Shared ReadOnly CnAux As String = SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal

    ''' <summary>
    ''' Records that the one-off start-up task of that name has run (the tasks table, TarefasArranque, is created
    ''' when missing, as the other auxiliary tables are); true when it had run before, so it runs once per name.
    ''' </summary>
    Public Function CheckTarefasCorridasArranque(ByVal NomeTarefa As String, ByVal UtilizadorLOG As String) As Boolean
        SQL.X(CnAux, "IF OBJECT_ID('dbo.TarefasArranque', 'U') IS NULL CREATE TABLE dbo.TarefasArranque (PK_TarefaArranque INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
                     "Nome VARCHAR(200) NOT NULL, DataExecucao DATETIME NOT NULL, Utilizador VARCHAR(100) NULL)")
        Dim T As DataTable = SQL.Q(CnAux, "SELECT COUNT(*) AS Total FROM dbo.TarefasArranque WHERE (Nome = @Nome)", SQL.Parameter("Nome", NomeTarefa))
        If T.Rows(0).Try("Total", 0) > 0 Then Return True
        SQL.X(CnAux, "INSERT INTO dbo.TarefasArranque (Nome, DataExecucao, Utilizador) VALUES (@Nome, GETDATE(), @Utilizador)",
              SQL.Parameter("Nome", NomeTarefa), SQL.Parameter("Utilizador", Left(If(UtilizadorLOG, ""), 100)))
        Return False
    End Function

    ''' <summary>Deletes a person's duplicated payslips of the month: of those of one funding source only the latest stays.</summary>
    Public Sub DeleteVencimentosDuplicados(ByVal IDEscola As Integer, ByVal FKPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer)
        Dim T As DataTable = SQL.Q(CnAux, "SELECT " & Vencimento.Columns.Pk_Vencimento & ", " & Vencimento.Columns.FonteFinanciamento & " FROM " & Tables.Vencimento & " WHERE (" &
                                   Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Vencimento.Columns.Fk_Pessoal & " = @FKPessoal) AND (" & Vencimento.Columns.Ano & " = @Ano) AND (" &
                                   Vencimento.Columns.Mes & " = @Mes) ORDER BY " & Vencimento.Columns.Pk_Vencimento & " DESC",
                                   SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("FKPessoal", FKPessoal), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
        Dim Vistas As New HashSet(Of Integer)
        Dim VS As New VencimentosService
        For Each R As DataRow In T.Rows
            If Not Vistas.Add(R.Try(Vencimento.Columns.FonteFinanciamento, 0)) Then
                VS.ApagaVencimento(R.Try(Vencimento.Columns.Pk_Vencimento, 0), "AUXILIO - DUPLICADOS", "AUXILIO - DUPLICADOS")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds to the month's CGA file a code "00" line (pay made up to the national minimum wage) for each of the
    ''' payslips given whose pay is below it, in the column of its funding source, dated DataEfeito, as the
    ''' October 2014 repair does; SoSeNaoExiste leaves people who already have such a line.
    ''' </summary>
    Public Sub CreateCodigosCGA00(ByVal LVencimentos As List(Of DTOVencimentosDadosFunc), ByVal Ano As Integer, ByVal Mes As Integer, ByVal UtilizadorLOG As String, ByVal TipoLog As String,
                                  ByVal SoSeNaoExiste As Boolean, ByVal DataEfeito As Date)
        Dim IDFicheiro As Integer = SQL.Q(CnAux, "SELECT TOP 1 " & FicheiroCGA.Columns.Pk_FicheiroCGA & " FROM " & Tables.FicheiroCGA & " WHERE (" & FicheiroCGA.Columns.Ano & " = @Ano) AND (" & FicheiroCGA.Columns.Mes & " = @Mes)",
                                          SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes)).Rows.Cast(Of DataRow).Select(Function(r) r.Try(FicheiroCGA.Columns.Pk_FicheiroCGA, 0)).FirstOrDefault()
        If IDFicheiro = 0 Then Exit Sub
        Dim Minimo As Double = (New UtilVencimentosNew).GetValorSalarioMinimoNacional(Ano)
        Dim FF111 As Integer = GLOBAL_.FFService.GetFF_111(Ano)
        For Each V As DTOVencimentosDadosFunc In LVencimentos.Where(Function(x) x.Vencimento_Horario > 0 AndAlso x.Vencimento_Horario < Minimo)
            Dim FKPessoal As Integer = New Vencimento(V.PK_Vencimento).Fk_Pessoal
            If SoSeNaoExiste Then
                Dim Ja As Integer = SQL.Q(CnAux, "SELECT COUNT(*) AS Total FROM " & Tables.FicheiroCGAValore & " WHERE (" & FicheiroCGAValore.Columns.Fk_FicheiroCGA & " = @ID) AND (" &
                                         FicheiroCGAValore.Columns.Fk_Pessoal & " = @FKPessoal) AND (" & FicheiroCGAValore.Columns.CodigoSituacao & " = '00')",
                                         SQL.Parameter("ID", IDFicheiro), SQL.Parameter("FKPessoal", FKPessoal)).Rows(0).Try("Total", 0)
                If Ja > 0 Then Continue For
            End If
            Dim L As New FicheiroCGAValore()
            L.Fk_FicheiroCGA = IDFicheiro
            L.Fk_Vencimento = 0
            L.Fk_Pessoal = FKPessoal
            L.NomeBeneficiario = V.Nome_Pessoal
            L.NumeroCGA = DescontosService.DaNumeroDescontoPessoal(FKPessoal, 4)
            L.CodigoSituacao = "00"
            L.DataEfeito = DataEfeito
            L.Movimento = "0"
            L.CategoriaProfissional = Left(If(V._CategoriaProfissional, ""), 25)
            If V.Fonte_Financiamento = FF111 Then L.Remuneracao111Valor = Minimo Else L.Remuneracao242Valor = Minimo
            L.Remuneracao = Minimo
            L.RegistoManual = False
            L.Save(UtilizadorLOG)
        Next
    End Sub

    ''' <summary>
    ''' The retroactive IRS detail lines (and supplementary IRS ones) stored with the person's November 2013
    ''' payslips of the funding source, added to the lists given.
    ''' </summary>
    Public Sub CalculaDiferencasIRSNovembro2013(ByVal FKPessoal As Integer, ByVal Docente As Boolean, ByVal FF As Integer, ByVal IDEscola As Integer,
                                                ByVal LIRS As List(Of DTOVencimentoDescontoIRSRetroDetail), ByVal LIRSSupl As List(Of DTOVencimentoDescIRSRetroSuplDetail))
        Dim T As DataTable = SQL.Q(CnAux, "SELECT " & Vencimento.Columns.Pk_Vencimento & " FROM " & Tables.Vencimento & " WHERE (" & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" &
                                   Vencimento.Columns.Fk_Pessoal & " = @FKPessoal) AND (" & Vencimento.Columns.Ano & " = 2013) AND (" & Vencimento.Columns.Mes & " = 11) AND (" & Vencimento.Columns.FonteFinanciamento & " = @FF)",
                                   SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("FKPessoal", FKPessoal), SQL.Parameter("FF", FF))
        Dim VS As New VencimentosService
        For Each R As DataRow In T.Rows
            Dim PK As Integer = R.Try(Vencimento.Columns.Pk_Vencimento, 0)
            If LIRS IsNot Nothing Then LIRS.AddRange(VS.GetIRSRetroativoDetalhes(PK))
            If LIRSSupl IsNot Nothing Then LIRSSupl.AddRange(VS.GetIRSSuplRetroativoDetalhes(PK))
        Next
    End Sub

End Class
End Namespace
