' Removes payroll records (vencimentos) and their dependent rows through SubSonic ActiveRecord
' deletes. ApagaDescontosQueNaoSaoUSados reconciles the stored discount rows of one vencimento
' against an in-memory list, deletes stored rows the list does not keep, and then clears the
' per-discount detail tables whose flags were raised. ApagaVencimento removes every child table
' keyed to a vencimento, copies its totals into a VencimentosApagado record, unlinks its absence
' rows, and only then deletes the vencimento itself. Each delete is issued as its own call, and
' these methods open no transaction of their own.
Imports TalroZo.DALDTOs
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports SubSonic
Imports System.Data
Imports InovarDal.DTO
Imports i9.Services
Imports ServiceStack.OrmLite
Imports MilaLia.Core.Utilities.Expressions
Imports MilaLia.Core
Imports OrmsData.Procedures
Imports OrmsData.DTOs
Imports TalroZo.DALDTOs.Consulta
Imports System.Linq.Expressions
Imports RestSharp
Imports MilaLia.Utilizadores.API2.Representations
Imports TalroZo.DALDTOs.Pessoal
Imports Newtonsoft.Json
Imports OrmsData.Consts
Imports ServiceStack.Text
Imports TalroZo.SharedServices
Imports System.Web
Imports MilaLia.Utilizadores.API2.Constants
Imports TalroZo.Auxilio
Imports TalroZo.EfasyMobility
Imports TalroZo.ADSE
Imports TalroZo.Common
Imports TalroZo.GLOBAL_
Imports PaginationResult = MilaLia.Reporting.PaginationResult
Imports TalroZo.Recorrente
Imports Relatorios
Imports MilaLia.E360WsProxy
Imports MilaLia.Reporting

Namespace Pessoal
#Enable Warning BC42353
#Enable Warning BC42353
#Enable Warning BC42353
    Partial Public Class VencimentosService

        ''' <summary>
        ''' Keeps only the stored VencimentosDesconto rows that LVD still points to by primary key,
        ''' deleting the rest; detail tables are cleared for the discount kinds whose rows were
        ''' dropped or replaced.
        ''' </summary>
        Public Sub ApagaDescontosQueNaoSaoUSados(LVD As List(Of DTOVencimentoDesconto), IDVencimento As Integer)

            ' Maps each FK_Desconto in LVD to its PK_DescontoVencimento. If LVD holds the same
            ' discount twice, only the first entry's key is kept.
            Dim DicVen As New Dictionary(Of Integer, Integer)
            ' Each flag is raised while scanning stored rows, and the matching detail table is
            ' deleted once after the loop, so several dropped rows still cause a single delete per
            ' table.
            Dim Apaga_IR As Boolean = False
            Dim Apaga_IRS_Suplment As Boolean = False
            Dim Apaga_CGA As Boolean = False
            Dim Apaga_SegSocial As Boolean = False
            Dim ApagaADSE As Boolean = False
            Dim ApagaADSE_ES As Boolean

            Dim UService As New UtilService

            ' A PK_DescontoVencimento of 0 is stored as-is and is treated below as a row that has
            ' not been saved yet.
            For Each DR In LVD
                If DicVen.ContainsKey(DR.FK_Desconto) = False Then
                    DicVen.Add(DR.FK_Desconto, DR.PK_DescontoVencimento)
                End If
            Next
            ' query dos descontos a apagar
            Dim DS = DB.Select(VencimentosDesconto.Columns.Pk_VencimentoDesconto, VencimentosDesconto.Columns.Fk_Desconto, Desconto.Columns.TipoDesconto).From(VencimentosDesconto.Schema).LeftOuterJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn).Where(VencimentosDesconto.Columns.Fk_Vencimento).IsEqualTo(IDVencimento).ExecuteDataSet()

            ' Example: LVD = {FK 3 → 0, FK 5 → 41}, stored rows (PK 40, FK 3), (PK 41, FK 5), (PK
            ' 42, FK 5). Row 40 is deleted and Apaga_IR is raised because its list entry is
            ' unsaved. Row 42 is deleted with no flag because its key differs from 41. Row 41 is
            ' kept.
            For Each DR As DataRow In DS.Tables(0).Rows
                ' A discount absent from LVD is dropped entirely, so its detail table must also be
                ' cleared.
                If DicVen.ContainsKey(CInt(DR.Item("FK_Desconto"))) = False Then
                    Select Case CInt(DR.Item("FK_Desconto"))
                        Case 1 ' ADSE
                            ApagaADSE = True
                        Case 2
                            Apaga_CGA = True
                        Case 3 ' IR
                            Apaga_IR = True
                        Case 21
                            Apaga_SegSocial = True
                        Case 23
                            ApagaADSE_ES = True
                        Case Else
                            ' TipoDesconto can be null from the left join, so it falls back to 0
                            ' and the IRS supplement flag then stays false.
                            Dim NovoTD = UService.TryGetValue(Of Integer)(DR.Item("TipoDesconto"), 0)
                            If NovoTD = 555 Then
                                Apaga_IRS_Suplment = True
                            End If
                    End Select
                    ActiveRecord(Of VencimentosDesconto).Delete(CInt(DR.Item("Pk_VencimentoDesconto")))
                Else ' pode nao ter dado match e agora é uma situacao erronea
                    If DicVen.ContainsKey(CInt(DR.Item("FK_Desconto"))) = True Then
                        ' The list still has this discount, but with key 0, so it will be
                        ' re-created. The stored row and its detail table are removed the same way
                        ' as for an absent discount.
                        If DicVen.Item(CInt(DR.Item("FK_Desconto"))) = 0 Then
                            Select Case CInt(DR.Item("FK_Desconto"))
                                Case 1 ' ADSE
                                    ApagaADSE = True
                                Case 2
                                    Apaga_CGA = True
                                Case 3 ' IR
                                    Apaga_IR = True
                                Case 21
                                    Apaga_SegSocial = True
                                Case 23
                                    ApagaADSE_ES = True
                                Case Else
                                    Dim NovoTD = UService.TryGetValue(Of Integer)(DR.Item("TipoDesconto"), 0)
                                    If NovoTD = 555 Then
                                        Apaga_IRS_Suplment = True
                                    End If
                            End Select
                            ActiveRecord(Of VencimentosDesconto).Delete(CInt(DR.Item("Pk_VencimentoDesconto")))


                        Else
                            ' Same discount with a different stored key: a leftover duplicate.
                            ' Only that row is deleted, and the detail tables stay because the
                            ' kept row still needs them.
                            If DicVen.Item(CInt(DR.Item("FK_Desconto"))) <> CInt(DR.Item("PK_VencimentoDesconto")) Then
                                ActiveRecord(Of VencimentosDesconto).Delete(CInt(DR.Item("Pk_VencimentoDesconto")))
                            End If
                        End If

                    End If


                End If
            Next
            ' The detail tables are cleared by vencimento, not by discount row, so every detail
            ' row of that kind for this vencimento goes.
            If Apaga_IR Then
                ActiveRecord(Of VencimentosDescontosIR).Delete(VencimentosDescontosIR.Columns.Fk_Vencimento, IDVencimento)
            End If
            If Apaga_IRS_Suplment Then
                ActiveRecord(Of VencimentosDescontosIRSSupl).Delete(VencimentosDescontosIRSSupl.Columns.Fk_Vencimento, IDVencimento)
            End If
            If Apaga_CGA Then
                ActiveRecord(Of VencimentosDescontosCGA).Delete(VencimentosDescontosCGA.Columns.Fk_Vencimento, IDVencimento)
            End If
            If Apaga_SegSocial Then
                ActiveRecord(Of VencimentosDescontosSegSocial).Delete(VencimentosDescontosSegSocial.Columns.Fk_Vencimento, IDVencimento)
            End If
            ' Both ADSE flags clear the same ADSE detail table.
            If ApagaADSE Or ApagaADSE_ES Then
                ActiveRecord(Of VencimentosDescontosADSE).Delete(VencimentosDescontosADSE.Columns.Fk_Vencimento, IDVencimento)
            End If

        End Sub

        ''' <summary>
        ''' Deletes a vencimento with all its child data, records a summary in VencimentosApagado,
        ''' and keeps the linked absences by clearing their vencimento link.
        ''' </summary>
        Public Sub ApagaVencimento(IDVencimento As Integer, Utilizador As String, LogUtilizadorIP As String)


            ' Loads the base record by vencimento; IsNew stays true when none exists, and then
            ' none of the deletes inside the block run.
            Dim VB As New VencimentosBase(VencimentosBase.Columns.Fk_Vencimento, IDVencimento)

            If Not VB.IsNew Then

                ' These three absence tables are keyed by vencimento, yet they are only cleared
                ' when a base record exists.
                ActiveRecord(Of VencimentosBaseFaltasGreve).Delete(VencimentosBaseFaltasGreve.Columns.Fk_Vencimento, IDVencimento)
                ActiveRecord(Of VencimentosBaseFaltasInjustificada).Delete(VencimentosBaseFaltasInjustificada.Columns.Fk_Vencimento, IDVencimento)
                ActiveRecord(Of VencimentosBaseFaltasJustificada).Delete(VencimentosBaseFaltasJustificada.Columns.Fk_Vencimento, IDVencimento)
                ' Rows keyed by Pk_VencimentoBase can only be found through VB, so they are
                ' deleted before the base row itself.
                ActiveRecord(Of VencimentosBaseTipoFalta).Delete(VencimentosBaseTipoFalta.Columns.Fk_VencimentoBase, VB.Pk_VencimentoBase)
                ActiveRecord(Of VencimentosBaseRetroactivo).Delete(VencimentosBaseRetroactivo.Columns.Fk_VencimentoBase, VB.Pk_VencimentoBase)

                ActiveRecord(Of VencimentosBase).Delete(VB.Pk_VencimentoBase)


            End If
            ActiveRecord(Of VencimentosPessoalLimpeza).Delete(VencimentosPessoalLimpeza.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosEmpregoInsercao).Delete(VencimentosEmpregoInsercao.Columns.Fk_Vencimento, IDVencimento)

            ' The parental-leave record provides the key for its month and day rows, which are
            ' removed before the parent row.
            Dim VP As New VencimentosParentalidade(VencimentosParentalidade.Columns.Fk_Vencimento, IDVencimento)

            If Not VP.IsNew Then
                ActiveRecord(Of VencimentosParentalidadeMese).Delete(VencimentosParentalidadeMese.Columns.Fk_VencimentoParentalidade, VP.Pk_VencimentoParentalidade)
                ActiveRecord(Of VencimentosParentalidadeDia).Delete(VencimentosParentalidadeDia.Columns.Fk_VencimentoParentalidade, VP.Pk_VencimentoParentalidade)
                ActiveRecord(Of VencimentosParentalidade).Delete(VencimentosParentalidade.Columns.Fk_Vencimento, IDVencimento)
                ' Parental absence rows are keyed by vencimento but only cleared when a parental
                ' record exists.
                ActiveRecord(Of VencimentosParentalidadeFalta).Delete(VencimentosParentalidadeFalta.Columns.Fk_Vencimento, IDVencimento)
            End If

            ActiveRecord(Of VencimentosSuplemento).Delete(VencimentosSuplemento.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosGratificaco).Delete(VencimentosGratificaco.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosPremioDesempenho).Delete(VencimentosPremioDesempenho.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosOutrasPenso).Delete(VencimentosOutrasPenso.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosPrestacoesFamiliare).Delete(VencimentosPrestacoesFamiliare.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosBolsaEstudo).Delete(VencimentosBolsaEstudo.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosOutrosAbono).Delete(VencimentosOutrosAbono.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosCessacaoFunco).Delete(VencimentosCessacaoFunco.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosTrabalhoNocturno).Delete(VencimentosTrabalhoNocturno.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosAbonoFalha).Delete(VencimentosAbonoFalha.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosHorasExtraordinaria).Delete(VencimentosHorasExtraordinaria.Columns.Fk_Vencimento, IDVencimento)
            ' Person, school, year and month must be read while the vencimento row still exists,
            ' because the retroactive overtime service identifies its records by them rather than
            ' by vencimento id.
            Dim Venc As New Vencimento(IDVencimento)
            If Venc.IsNew = False Then
                ' The literal "Sistema" is passed as the user here, not the Utilizador argument.
                RetroativosHorasExtraService.ApagaRetroativosHorasExtra(Venc.Fk_Pessoal, Venc.Fk_Escola, Venc.Ano, Venc.Mes, "Sistema")
            End If
            ActiveRecord(Of VencimentosSubsidioFamiliar).Delete(VencimentosSubsidioFamiliar.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosDoenca).Delete(VencimentosDoenca.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosDoencaFalta).Delete(VencimentosDoencaFalta.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosDoencaFaltasPerdaVenc).Delete(VencimentosDoencaFaltasPerdaVenc.Columns.Fk_Vencimento, IDVencimento)

            ActiveRecord(Of VencimentosSubFeriasNatal).Delete(VencimentosSubFeriasNatal.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosSubsidioRefeicao).Delete(VencimentosSubsidioRefeicao.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosSubsidioRefeicaoFalta).Delete(VencimentosSubsidioRefeicaoFalta.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosAcidente).Delete(VencimentosAcidente.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosAcidentesFalta).Delete(VencimentosAcidentesFalta.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosSubsidioDesemprego).Delete(VencimentosSubsidioDesemprego.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosAjudasCusto).Delete(VencimentosAjudasCusto.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosAjudasCustoExame).Delete(VencimentosAjudasCustoExame.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosOperacoesExtra).Delete(VencimentosOperacoesExtra.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosSubResidencium).Delete(VencimentosSubResidencium.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosSubTurno).Delete(VencimentosSubTurno.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosIsencaoHorario).Delete(VencimentosIsencaoHorario.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosSubRepresentacao).Delete(VencimentosSubRepresentacao.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosOrgaosSociai).Delete(VencimentosOrgaosSociai.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosColaboracaoTecnica).Delete(VencimentosColaboracaoTecnica.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosAbonoGenerico).Delete(VencimentosAbonoGenerico.Columns.Fk_Vencimento, IDVencimento)
            ' Discount detail tables go unconditionally here, unlike the flag-driven deletes in
            ' ApagaDescontosQueNaoSaoUSados.
            ActiveRecord(Of VencimentosDescontosCGA).Delete(VencimentosDescontosCGA.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosDescontosIR).Delete(VencimentosDescontosIR.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosDescontosIRSRetroDetalhe).Delete(VencimentosDescontosIRSRetroDetalhe.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosDescontosIRSSupl).Delete(VencimentosDescontosIRSSupl.Columns.Fk_Vencimento, IDVencimento)


            ActiveRecord(Of VencimentosDescontosIRSSuplRetroDetalhe).Delete(VencimentosDescontosIRSSuplRetroDetalhe.Columns.Fk_Vencimento, IDVencimento)

            ActiveRecord(Of VencimentosDescontosADSE).Delete(VencimentosDescontosADSE.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosDescontosSegSocial).Delete(VencimentosDescontosSegSocial.Columns.Fk_Vencimento, IDVencimento)
            ActiveRecord(Of VencimentosAbono).Delete(VencimentosAbono.Columns.Fk_Vencimento, IDVencimento)
            ' The discount rows are removed after all of their detail tables.
            ActiveRecord(Of VencimentosDesconto).Delete(VencimentosDesconto.Columns.Fk_Vencimento, IDVencimento)

            ' Loaded again after the child deletes but before the vencimento row is removed, so
            ' its totals and audit fields can still be copied.
            Dim VenOrig As New Vencimento(IDVencimento)

            ' Key 0 makes a new archive row that stores the deleted vencimento's id, period,
            ' totals, funding source and original creation data.
            Dim V As New VencimentosApagado(0)
            V.Fk_Escola = VenOrig.Fk_Escola
            V.Fk_Vencimento = IDVencimento
            V.Fk_Pessoal = VenOrig.Fk_Pessoal
            V.Ano = VenOrig.Ano
            V.Mes = VenOrig.Mes
            V.TotalAbonos = VenOrig.TotalAbonos
            V.TotalDescontos = VenOrig.TotalDescontos
            V.TotalReceber = VenOrig.TotalReceber
            V.DataCriacaoVencimento = VenOrig.CreatedOn
            V.CreatedByCriacaoVencimento = VenOrig.CreatedBy
            V.FonteFinanciamento = VenOrig.FonteFinanciamento

            ' The archive row is saved under Utilizador, while the absence updates below use
            ' LogUtilizadorIP.
            V.Save(Utilizador)


            ' Absences are kept and only unlinked, because each FaltasFuncionario row is loaded
            ' and saved one at a time.
            Dim DS = DB.Select(FaltasFuncionario.Columns.Pk_FaltaFuncionario).From(FaltasFuncionario.Schema).Where(FaltasFuncionario.Columns.Fk_Vencimento).IsEqualTo(IDVencimento).ExecuteDataSet
            For Each DR As DataRow In DS.Tables(0).Rows
                Dim FF As New FaltasFuncionario(CInt(DR.Item("Pk_FaltaFuncionario")))
                If Not FF.IsNew Then
                    ' Setting Fk_Vencimento to 0 leaves the absence with no vencimento, so it is
                    ' no longer found by lookups on this id.
                    FF.Fk_Vencimento = 0
                    FF.Save(LogUtilizadorIP)
                End If
            Next


            ' The main row goes last, after its children, the archive copy and the absence links
            ' are handled.
            ActiveRecord(Of Vencimento).Delete(IDVencimento)


            ' VenOrig still holds the values read before the delete. The auxiliary overtime
            ' cleanup runs only for this exact year and month value pair.
            If VenOrig.Ano = 2025 AndAlso VenOrig.Mes = 312 Then
                Dim service As New IGEFEAuxiliosService
                service.DeleteVencimento_AuxHorasExtras(IDVencimento, LogUtilizadorIP)
            End If
        End Sub

    End Class

End Namespace
