Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>The payslip's head: the person's bond, index, schedule and pay for the month.</summary>
Partial Public Class VencimentosService

    ''' <summary>
    ''' The payslip's head. A stored payslip gives its own (Vencimento); a new one is taken from the staff
    ''' record: the bond and index, the base pay of the index in the year's pay table (or the forced base),
    ''' the weekly schedule of the funding source and the full schedule from the person's service-time row
    ''' of the month (or the values given for a recalculation), and the pay for that schedule.
    ''' </summary>
    Public Function DaVencimento_DadosFunc(ByVal IDEscola As Integer, ByVal IDVencimento As Integer, ByVal PKPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer,
                                           ByVal FonteFinanc As Integer, ByVal AtividadePorDefeito As Integer, ByVal HorarioSemanalParaRecalculo As Double, ByVal EscolaContinente As Boolean,
                                           ByVal TipoProcessamento As String, ByVal HorarioCompletoParaRecalculo As Double, ByVal VencimentoBaseForcado As Double,
                                           ByVal NIFEscola As String) As DTOVencimentosDadosFunc
        If IDVencimento > 0 Then
            Dim V As New Vencimento(IDVencimento)
            If Not V.IsNew Then
                Return New DTOVencimentosDadosFunc(V.Pk_Vencimento, V.Nome, V.Fk_Vinculo, NomeVinculo(V.Fk_Vinculo), CInt(V.Indice), V.Actividade, V.HorarioSemanal, V.HorarioCompleto, V.VencimentoBase, V.VencimentoHorario,
                                                   0, 0, 0, V.TotalAbonos, V.TotalDescontos, V.TotalReceber, If(V.Observacoes, ""), If(V.TipoProcessamento, TipoProcessamento),
                                                   If(V.CreatedOnHasValue, V.CreatedOn.ToString("dd-MM-yyyy"), ""), If(V.ModifiedOnHasValue, V.ModifiedOn.ToString("dd-MM-yyyy"), ""), "",
                                                   V.ValorAbonosParaRetroactivo, V.TaxaIRSParaRetroactivo, V.TaxaIRSVencimento, V.FonteFinanciamento, V.TaxaReducaoSalarial, V.TaxaEntidadeSS,
                                                   V.TaxaEntidadeCGA, If(V.SitFiscal_EstadoCivil, ""), V.SitFiscal_Titulares, V.SitFiscal_Dependentes, False, If(V.TipoReducaoTaxaIRS, ""),
                                                   V.TipoReducaoTaxaIRSValor, If(V.CategoriaProfissionalVenc, ""), V.GravouSemRecalcularDesc, If(V.TipoProcessamentoAngola, ""), 0)
            End If
        End If

        Dim P As New InovarDal.DALPESSOAL.Pessoal(PKPessoal)
        Dim Docente As Boolean = (Trim(P.Docente) = "S")
        Dim Indice As Integer = If(P.IndiceHasValue, CInt(P.Indice), 0)
        Dim VencimentoBase As Double = VencimentoBaseForcado
        If VencimentoBase <= 0 Then
            Dim VS2 As New VencimentosServiceNew2
            VencimentoBase = If(Docente, VS2.GetVencBaseDoIndiceDoAno_Docente(Ano, Indice, 0), VS2.GetVencBaseDoIndiceDoAno_NaoDocente(Ano, Indice, 0))
        End If

        Dim TS As DataRow = LinhaTempoServicoDoMes(PKPessoal, Ano, Mes)
        Dim ColunaFF As String = If(FonteFinanc = 111, PessoalTempoServico.Columns.HorarioFonteFinanc111, If(FonteFinanc = 123, PessoalTempoServico.Columns.HorarioFonteFinanc123, PessoalTempoServico.Columns.HorarioFonteFinanc242))
        Dim HorarioSemanal As Double = If(HorarioSemanalParaRecalculo > 0, HorarioSemanalParaRecalculo, If(TS Is Nothing, 0, TS.Try(Of Double)(ColunaFF, 0)))
        Dim HorarioCompleto As Double = HorarioCompletoParaRecalculo
        If HorarioCompleto <= 0 AndAlso TS IsNot Nothing Then HorarioCompleto = TS.Try(Of Double)(PessoalTempoServico.Columns.HorarioCompleto, 0)
        ' No full schedule recorded: the teaching component of 22 hours (Teaching Career Statute, art. 77) or the public service's 35 hours (Law 35/2014, art. 105).
        If HorarioCompleto <= 0 Then HorarioCompleto = If(Docente, 22, 35)
        If HorarioSemanal <= 0 Then HorarioSemanal = HorarioCompleto
        Dim NovoPosto As Boolean = TS IsNot Nothing AndAlso TS.Try(PessoalTempoServico.Columns.NovoPostoDeTrabalho, False)
        Dim Categoria As String = If(P.Id_CategoriaHasValue, New CategoriaProfissional(P.Id_Categoria).Categoria, "")

        Dim Vinculo As Integer = If(P.VinculoHasValue, P.Vinculo, 0)
        Return New DTOVencimentosDadosFunc(0, P.Nome, Vinculo, NomeVinculo(Vinculo), Indice, AtividadePorDefeito, HorarioSemanal, HorarioCompleto, VencimentoBase,
                                           VencimentoProporcionalHorario(VencimentoBase, HorarioSemanal, HorarioCompleto),
                                           HorarioDaFonte(TS, PessoalTempoServico.Columns.HorarioFonteFinanc111), HorarioDaFonte(TS, PessoalTempoServico.Columns.HorarioFonteFinanc123), HorarioDaFonte(TS, PessoalTempoServico.Columns.HorarioFonteFinanc242),
                                           0, 0, 0, "", TipoProcessamento, Date.Today.ToString("dd-MM-yyyy"), "", "", 0, 0, 0, FonteFinanc, 0, UtilVencimentosService.DaTaxaEntidadeSS_FuncDescontamCGA(Ano, Docente, PKPessoal, Mes),
                                           UtilVencimentosService.GetTaxaCGAEntidadePatronal(Ano) * 100, "", If(P.NumtitHasValue, P.Numtit, 0), If(P.NumfilHasValue, P.Numfil, 0), NovoPosto,
                                           "", 0, If(Categoria, ""), False, "", 0)
    End Function

    Private Shared Function HorarioDaFonte(ByVal TS As DataRow, ByVal Coluna As String) As Double
        Return If(TS Is Nothing, 0, TS.Try(Of Double)(Coluna, 0))
    End Function

    ''' <summary>The bond's abbreviation (ME_Acessos); "" without a bond.</summary>
    Private Shared Function NomeVinculo(ByVal FKVinculo As Integer) As String
        If FKVinculo = 0 Then Return ""
        Return If(New Me_Acesso(FKVinculo).Abreviatura, "")
    End Function

    ''' <summary>The person's service-time row (PessoalTempoServico) in force on the month's first day: the latest begun by then.</summary>
    Private Shared Function LinhaTempoServicoDoMes(ByVal PKPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As DataRow
        Dim Dia As New Date(Ano, UtilVencimentosService.GetMesNormalDoMesAdicional(Mes), 1)
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT TOP 1 * FROM " & Tables.PessoalTempoServico & " WHERE (" & PessoalTempoServico.Columns.Fk_Pessoal & " = @PK) AND (" &
                                   PessoalTempoServico.Columns.DataInicio & " IS NULL OR " & PessoalTempoServico.Columns.DataInicio & " <= @Dia) ORDER BY " &
                                   PessoalTempoServico.Columns.DataInicio & " DESC", SQL.Parameter("PK", PKPessoal), SQL.Parameter("Dia", Dia))
        Return If(T.Rows.Count = 0, Nothing, T.Rows(0))
    End Function

End Class
End Namespace
