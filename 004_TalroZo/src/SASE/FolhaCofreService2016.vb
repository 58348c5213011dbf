' Records daily cash-sheet movements for a school: entries, withdrawals, charge payments,
' deposits, reversals and deletions. Each movement is a FolhaCofreMovimento row under a header for
' one day and one school, which Get_PKFolhaCofrePrincipal finds or creates. A row holds its amount
' in one of four columns: receipts/expenses debit or credit, or bank debit or credit. Related rows
' form a group by pointing Fk_FolhaCofreMovimento at a parent movement. Payment saving also stamps
' the linked Encargo records and, for sectors in group "S", the matching claim invoices. Reversal
' and deletion walk the same parent/child links to negate or remove a whole group.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALSASE
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports TalroZo.DALDTOsSASE
Imports SubSonic

Namespace SASE
''' <summary>
''' The class has no fields, and each method builds its own data objects, so an instance carries no
''' state between calls.
''' </summary>
Public Class FolhaCofreService2016

    ''' <summary>
    ''' Saves an entry as a receipts/expenses debit of Valor, plus a FolhaCofreEntrada row that
    ''' points at it, and returns the key of that first movement. The movement is saved first
    ''' because the entry row needs its Pk_FolhaCofreMovimento, which is only known after Save.
    ''' </summary>
    Public Function Save_FolhaCofreEntrada(IDEscola As Integer, nDoc As Integer, FKTipoMovimentoFolhaCofre As Integer, FKSetor As Integer, NProp As Integer, Observacoes As String, Valor As Double, Data As DateTime, UtilizadorLOG As String) As Integer
        Dim ServiceSase As New FolhaCofreService
        ' Resolves or creates the header for the day of Data; the helper drops the time part.
        Dim PKFolhaCofrePrincipal As Integer = Me.Get_PKFolhaCofrePrincipal(Data, IDEscola)
        Dim ObservacoesLocal As String = ""
        ' Observations are kept only for movement types 2, 12 and 13; any other type is saved with
        ' an empty string, whatever the caller passed.
        Select Case FKTipoMovimentoFolhaCofre
            Case 2
                ObservacoesLocal = Observacoes
            Case 12
                ObservacoesLocal = Observacoes
            Case 13
                ObservacoesLocal = Observacoes
        End Select
        ' The description comes from the FolhaCofreService class, not from this class's own
        ' Get_DescricaoMovimento.
        Dim Des As String = ServiceSase.Get_DescricaoMovimento(FKTipoMovimentoFolhaCofre)
        Dim prm As New DALSASE.FolhaCofreMovimento(0)
        prm.DescricaoMovimento = Des
        prm.Fk_FolhaCofreMovimento = 0
        prm.Fk_FolhaCofrePrincipal = PKFolhaCofrePrincipal
        prm.Fk_Sector = FKSetor
        prm.Fk_TipoMovimentoFolhaCofre = FKTipoMovimentoFolhaCofre
        prm.MovimentoBancarioDebito = 0
        prm.MovimentoBancarioCredito = 0
        prm.NumDoc = nDoc
        prm.ReceitasDespesasCredito = 0
        prm.ReceitasDespesasDebito = Valor
        prm.Observacoes = ObservacoesLocal
        prm.Save(UtilizadorLOG)

        Dim prmEntFoCo As New DALSASE.FolhaCofreEntrada(0)
        prmEntFoCo.Fk_FolhaCofreMovimento = prm.Pk_FolhaCofreMovimento
        prmEntFoCo.Fk_Sector = FKSetor
        prmEntFoCo.Fk_TipoMovimentoFolhaCofre = FKTipoMovimentoFolhaCofre
        prmEntFoCo.NProp = NProp
        prmEntFoCo.Valor = Valor
        prmEntFoCo.Save(UtilizadorLOG)

        ' Captured before prm is reused below, so the value returned stays the entry movement and
        ' not the bank copy.
        Dim PkFolhaCofreMovimento As Integer = prm.Pk_FolhaCofreMovimento

        '--------------------------------------------------------------------------------------------
        If FKTipoMovimentoFolhaCofre = 1 Then ' gravar tambem no bancario
            ' For type 1 only, a second movement records the same Valor as a bank credit and takes
            ' the entry movement as its parent, so deletion and reversal treat both rows as one
            ' group. Example: Valor 50 gives one row with ReceitasDespesasDebito 50 and a child
            ' with MovimentoBancarioCredito 50.
            prm = New DALSASE.FolhaCofreMovimento(0)
            prm.DescricaoMovimento = Des
            prm.Fk_FolhaCofreMovimento = PkFolhaCofreMovimento
            prm.Fk_FolhaCofrePrincipal = PKFolhaCofrePrincipal
            prm.Fk_Sector = FKSetor
            prm.Fk_TipoMovimentoFolhaCofre = FKTipoMovimentoFolhaCofre
            prm.MovimentoBancarioDebito = 0
            prm.MovimentoBancarioCredito = Valor
            prm.NumDoc = nDoc
            prm.ReceitasDespesasCredito = 0
            prm.ReceitasDespesasDebito = 0
            prm.Save(UtilizadorLOG)
        End If
        '--------------------------------------------------------------------------------------------
        Return PkFolhaCofreMovimento

    End Function

    ''' <summary>
    ''' Records a withdrawal as a bank debit of valor with no sector and returns the new movement
    ''' key.
    ''' </summary>
    Public Function Save_FolhaCofreLevantamento(pkTipo As Integer, nCheque As String, valor As Double, data As DateTime, pkEscola As Integer, ndoc As Integer, UtilizadorLOG As String, DescricaoExtra As String) As Integer
        Dim pkFC As Integer = Me.Get_PKFolhaCofrePrincipal(data, pkEscola)
        ' Unlike the other save methods, the text here is the type's Tipo field rather than its
        ' Descricao.
        Dim des As String = Me.Get_TipoMovimento(pkTipo)
        Dim prm As New DALSASE.FolhaCofreMovimento
        ' Only type 10 gets the cheque number appended, for example " (cheque nº 123)"; for other
        ' types nCheque is ignored.
        If pkTipo = 10 Then des += " (cheque nº " & nCheque & ")"

        ' Blank or whitespace-only extra text is skipped, so no trailing space is added.
        If Trim(DescricaoExtra) <> "" Then
            des += " " & DescricaoExtra
        End If

        prm.DescricaoMovimento = des
        prm.Fk_FolhaCofreMovimento = 0
        prm.Fk_FolhaCofrePrincipal = pkFC
        prm.Fk_Sector = 0
        prm.Fk_TipoMovimentoFolhaCofre = pkTipo
        prm.MovimentoBancarioDebito = valor
        prm.MovimentoBancarioCredito = 0
        prm.NumDoc = ndoc
        prm.ReceitasDespesasCredito = 0
        prm.ReceitasDespesasDebito = 0
        prm.Save(UtilizadorLOG)

        Return prm.Pk_FolhaCofreMovimento
    End Function

    ''' <summary>
    ''' Pays a list of charges in one operation and returns one DTOEncargo per row written. For
    ''' non-cash types the list starts with an entry for the bank movement, which has charge key -1,
    ''' followed by one entry per paid charge.
    ''' </summary>
    Public Function Save_FolhaCofrePagamentos(pkTipo As Integer, nCheque As String, dPagamentos As List(Of DTOFolhaCofrePagamentoEncargo), data As DateTime, pkEscola As Integer, ndoc As Integer, DescricaoTransferencia As String, UtilizadorLOG As String) As List(Of DTOEncargo)

        Dim pkFC As Integer = Me.Get_PKFolhaCofrePrincipal(data, pkEscola)
        Dim des As String = Me.Get_DescricaoMovimento(pkTipo)

        Dim pkFormaPagamento As Integer = 0

        ' Maps the movement type to the charge's payment form: 7 gives 1, 8 gives 2 and 9 gives 3;
        ' any other type leaves the form at 0.
        Select Case pkTipo
            Case 7
                pkFormaPagamento = 1 '-------------------------------------DINHEIRO
            Case 8
                pkFormaPagamento = 2 '-------------------------------------CHEQUE
                ' For cheques the number is appended only when the type has a description, whereas
                ' the transfer case appends " Nº " and the number in every case.
                If String.IsNullOrEmpty(des) = False Then
                    des += " (Nº " & nCheque & ")"
                End If

                If Trim(DescricaoTransferencia) <> "" Then
                    des += " " & DescricaoTransferencia
                End If
            Case 9
                pkFormaPagamento = 3 '-------------------------------------TRANSFERENCIA BANCARIA
                des += " Nº " & nCheque
        End Select


        Dim pkEC As Integer = 0
        Dim DtoEncargoLstResult As New List(Of DTOEncargo)
        ' Cash payments (type 7) write no bank movement. Every other type writes one bank debit
        ' for the sum of all payment values, and that row becomes the parent of the sector rows.
        ' Example: payments of 30 and 20 give a bank debit of 50.
        If pkTipo <> 7 Then

            ' 1 Debitar o valor da folha cofre
            Dim prm As New DALSASE.FolhaCofreMovimento
            prm.DescricaoMovimento = des
            prm.Fk_FolhaCofreMovimento = 0
            prm.Fk_FolhaCofrePrincipal = pkFC
            prm.Fk_Sector = 0
            prm.Fk_TipoMovimentoFolhaCofre = pkTipo
            prm.MovimentoBancarioDebito = (From x In dPagamentos Select x.Valor).Sum()
            prm.MovimentoBancarioCredito = 0
            prm.NumDoc = ndoc
            prm.ReceitasDespesasCredito = 0
            prm.ReceitasDespesasDebito = 0
            prm.Save(UtilizadorLOG)

            pkEC = prm.Pk_FolhaCofreMovimento

            ' The bank row's DTO uses -1 as the charge key and carries the movement key, the type,
            ' the movement date and the built description.
            Dim DtoEncargo As New DTOEncargo(-1, 0, "", 0, "", "", "", 0, "", 0, 0, 0, prm.Pk_FolhaCofreMovimento, 0, "", "", pkTipo, prm.DataMovimento.To_ddmmyyyy_ZeroPadded(), "", 0, "", 0, "", New List(Of DTODocumentosEncargo), 0, "", "", "", 0, "", des, 0, False, 0, 0, 0, 0, 0, 0)
            DtoEncargoLstResult.Add(DtoEncargo)
        End If
        ' 2 Creditar as contas dos setores
        For Each pg In dPagamentos
            ' Each payment becomes a receipts/expenses credit for its own sector, linked to the
            ' bank movement when one was written.
            Dim prm2 As New DALSASE.FolhaCofreMovimento
            prm2.DescricaoMovimento = pg.Descricao
            prm2.Fk_FolhaCofreMovimento = pkEC
            prm2.Fk_FolhaCofrePrincipal = pkFC
            prm2.Fk_Sector = pg.FK_Sector
            prm2.Fk_TipoMovimentoFolhaCofre = pkTipo
            prm2.MovimentoBancarioDebito = 0
            prm2.MovimentoBancarioCredito = 0
            prm2.NumDoc = ndoc
            prm2.ReceitasDespesasCredito = pg.Valor
            prm2.ReceitasDespesasDebito = 0
            prm2.Save(UtilizadorLOG)

            ' With no bank movement (the cash case), the first sector row has no parent and its
            ' key becomes the parent of the remaining rows. Example: three cash payments give row
            ' A with parent 0, and rows B and C both with parent A.
            If pkEC = 0 Then pkEC = prm2.Pk_FolhaCofreMovimento

            '- ALTERAR DATA DE PAGAMENTO e a FORMA DE PAGAMENTO DO ENCARGO --------
            With New Encargo(pg.PK_Encargo)
                .DataPagamento = data.Date
                .Fk_FormaPagamento = pkFormaPagamento
                .Fk_FolhaCofreMovimento = prm2.Pk_FolhaCofreMovimento
                .Save(UtilizadorLOG)

                ' Runs after the charge is saved and passes the date as a zero-padded
                ' day-month-year string, which the helper parses back.
                CheckDataPagamentoSeguroEscolar(.NumeroRDF, data.To_ddmmyyyy_ZeroPadded(), .Fk_Setor, .AnoEconomico, True, UtilizadorLOG)
                '-----------------------------------------------------------------------
                Dim DtoEncargo As New DTOEncargo(.Pk_Encargo, 0, "", pg.N_Doc, "", "", "", 0, pg.N_Fornecedor, .ValorTotalSemIva, .ValorTotalIva, .ValorTotalComIva, .Fk_FolhaCofreMovimento, 0, "", "", .Fk_FormaPagamento, .DataPagamento.To_ddmmyyyy_ZeroPadded(), "", .Fk_Setor, "", 0, "", New List(Of DTODocumentosEncargo), .Fk_ClEconomica, .ClEconomica, .Ff, .Atividade, .NumAutorizacao, "", pg.Descricao, .Fk_RubricaColuna6, .ExtraOrcamental, .Fk_Folio, .Fk_EncargoEstornado, .NumExtraO, .ValorTotalSemIvaInicial, .ValorTotalIvaInicial, .ValorTotalComIvaInicial)
                DtoEncargoLstResult.Add(DtoEncargo)
            End With
        Next
        Return DtoEncargoLstResult
    End Function

    ''' <summary>
    ''' Records a deposit as a bank credit of valor with no sector and returns its key.
    ''' </summary>
    Public Function Save_FolhaCofreDeposito(pkTipo As Integer, valor As Double, data As DateTime, pkEscola As Integer, ndoc As Integer, Observacoes As String, UtilizadorLOG As String, DescricaoExtra As String) As Integer
        Dim pkFC As Integer = Me.Get_PKFolhaCofrePrincipal(data, pkEscola)
        Dim des As String = Me.Get_DescricaoMovimento(pkTipo)

        If Trim(DescricaoExtra) <> "" Then
            des += " " & DescricaoExtra
        End If

        Dim prm As New DALSASE.FolhaCofreMovimento
        ' Observacoes is joined to the description with no separator, after any extra text.
        prm.DescricaoMovimento = des & Observacoes
        prm.Fk_FolhaCofreMovimento = 0
        prm.Fk_FolhaCofrePrincipal = pkFC
        prm.Fk_Sector = 0
        prm.Fk_TipoMovimentoFolhaCofre = pkTipo
        prm.MovimentoBancarioDebito = 0
        prm.MovimentoBancarioCredito = valor
        prm.NumDoc = ndoc
        prm.ReceitasDespesasCredito = 0
        prm.ReceitasDespesasDebito = 0
        prm.Save(UtilizadorLOG)
        Return prm.Pk_FolhaCofreMovimento
    End Function

    ''' <summary>
    ''' Reverses a movement group by writing negated copies under the header for Dia, not under the
    ''' original movement's day.
    ''' </summary>
    Public Sub Save_EstornoCheque(FKEscola As Integer, PKFolhaCofreMov As Integer, nDoc As Integer, EstornoApenasMovCheque As Boolean, Dia As DateTime, LogUtilizadorIP As String)

        Dim FCM As New FolhaCofreMovimento(PKFolhaCofreMov)
        Dim pkMovimento As Integer = PKFolhaCofreMov
        Dim pkFC As Integer = Me.Get_PKFolhaCofrePrincipal(Dia, FKEscola)


        ' If the given movement is a child, the reversal starts from its parent, so reversing any
        ' member of a group works from the head.
        If FCM.Fk_FolhaCofreMovimentoHasValue Then
            If FCM.Fk_FolhaCofreMovimento <> 0 Then pkMovimento = FCM.Fk_FolhaCofreMovimento
        End If

        Dim prmItemOrigem As New DALSASE.FolhaCofreMovimento(pkMovimento)
        '------------------------------------------------
        Dim prm As New DALSASE.FolhaCofreMovimento(0)
        prm.Fk_FolhaCofreMovimento = 0
        prm.Fk_FolhaCofrePrincipal = pkFC
        prm.Fk_TipoMovimentoFolhaCofre = 9
        prm.DescricaoMovimento = prmItemOrigem.DescricaoMovimento & " (Estorno)"
        prm.NumDoc = nDoc
        prm.Fk_Sector = prmItemOrigem.Fk_Sector
        prm.ReceitasDespesasDebito = -1 * prmItemOrigem.ReceitasDespesasDebito
        prm.ReceitasDespesasCredito = -1 * prmItemOrigem.ReceitasDespesasCredito
        prm.MovimentoBancarioDebito = -1 * prmItemOrigem.MovimentoBancarioDebito
        prm.MovimentoBancarioCredito = -1 * prmItemOrigem.MovimentoBancarioCredito
        prm.Observacoes = ""
        prm.Save(LogUtilizadorIP)
        '------------------------------------------------
        If EstornoApenasMovCheque = False Then
            ' Unless only the head is reversed, every child of the origin, in NumDoc order, gets a
            ' negated copy whose parent is the new reversal row, so the copies form their own
            ' group.
            Dim dsMovimentosFolhaCofre As DataSet = DALSASE.DB.Select().From(DALSASE.FolhaCofreMovimento.Schema).Where(DALSASE.FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento).IsEqualTo(pkMovimento).OrderAsc(DALSASE.FolhaCofreMovimento.Columns.NumDoc).ExecuteDataSet
            For Each rMovimento As DataRow In dsMovimentosFolhaCofre.Tables(0).Rows
                Dim fc_mov As New FolhaCofreMovimento(0)
                fc_mov.Fk_FolhaCofreMovimento = prm.Pk_FolhaCofreMovimento
                fc_mov.Fk_FolhaCofrePrincipal = pkFC
                fc_mov.Fk_TipoMovimentoFolhaCofre = 9
                fc_mov.DescricaoMovimento = rMovimento.Try(Of String)("DescricaoMovimento", "") & " (Estorno)"
                fc_mov.NumDoc = nDoc
                fc_mov.Fk_Sector = rMovimento.Try(Of Integer)("Fk_Sector", 0)
                fc_mov.ReceitasDespesasDebito = -1 * rMovimento.Try(Of Double)("ReceitasDespesasDebito", 0)
                fc_mov.ReceitasDespesasCredito = -1 * rMovimento.Try(Of Double)("ReceitasDespesasCredito", 0)
                fc_mov.MovimentoBancarioDebito = -1 * rMovimento.Try(Of Double)("MovimentoBancarioDebito", 0)
                fc_mov.MovimentoBancarioCredito = -1 * rMovimento.Try(Of Double)("MovimentoBancarioCredito", 0)
                fc_mov.Observacoes = ""
                fc_mov.Save(LogUtilizadorIP)
                '-------------------------------------------------------------------------------------------------------------------
                Dim encargo As New Encargo(Encargo.Columns.Fk_FolhaCofreMovimento, rMovimento.Try("Pk_FolhaCofreMovimento"))
                If encargo.IsNew = False Then
                    encargo.DataPagamentoHasValue = False
                    encargo.Save(LogUtilizadorIP)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets the same document number on each listed movement; an empty list does nothing.
    ''' </summary>
    Public Sub SaveNumDocFolhaCofreSASE(ndoc As Integer, ListaIdsFolhaCofre As List(Of Integer), UtilizadorLOG As String)

        For Each pk_fcm As Integer In ListaIdsFolhaCofre
            Dim fc_mov As New FolhaCofreMovimento(pk_fcm)
            fc_mov.NumDoc = ndoc
            fc_mov.Save(UtilizadorLOG)
        Next
    End Sub

    ''' <summary>
    ''' Finds the header for the date part of data and the given school, creating and saving one on
    ''' first use, so callers always get a key for the day.
    ''' </summary>
    Private Function Get_PKFolhaCofrePrincipal(data As DateTime, pkEscola As Integer) As Integer
        Dim ResultFC As FolhaCofrePrincipal = DALSASE.DB.Select().From(DALSASE.FolhaCofrePrincipal.Schema).Where(DALSASE.FolhaCofrePrincipal.Columns.Data).IsEqualTo(data.Date).And(DALSASE.FolhaCofrePrincipal.Columns.Fk_Escola).IsEqualTo(pkEscola).ExecuteSingle(Of FolhaCofrePrincipal)()
        If ResultFC Is Nothing Then
            ResultFC = New FolhaCofrePrincipal
            ResultFC.Data = data.Date
            ResultFC.Fk_Escola = pkEscola
            ResultFC.Save()
        End If
        Return ResultFC.Pk_FolhaCofrePrincipal
    End Function

    ''' <summary>
    ''' Reads the Descricao of the movement type with key pk.
    ''' </summary>
    Public Function Get_DescricaoMovimento(pk As Integer) As String
        Dim prm As New DALSASE.TipoMovimentoFolhaCofre(pk)
        Return prm.Descricao
    End Function

    ''' <summary>
    ''' Reads the Tipo field of the movement type with key pk; only the withdrawal description uses
    ''' it.
    ''' </summary>
    Public Function Get_TipoMovimento(pk As Integer) As String
        Dim prm As New DALSASE.TipoMovimentoFolhaCofre(pk)
        Return prm.Tipo
    End Function

    ''' <summary>
    ''' Keeps claim invoices in step with a charge payment, but only for sectors whose GrupoSector
    ''' is "S". It sets the payment date (ColocarData True) or clears it on invoices whose
    ''' NumeroDocumentoGeral equals NumeroRDF and whose requisition date falls in the year
    ''' AnoEconomico.
    ''' </summary>
    Private Sub CheckDataPagamentoSeguroEscolar(NumeroRDF As Integer, DataPagamento As String, IDSetor As Integer, AnoEconomico As Integer, ColocarData As Boolean, UtilizadorLOG As String)
        Dim S As New Sector(IDSetor)
        If S.GrupoSector <> "S" Then Exit Sub

        Dim UtilService As New GLOBAL_.UtilService

        'PAGAMENTO
        If ColocarData Then
            ' Only invoices still without a payment date are selected, so an invoice that is
            ' already paid keeps its date. Values are passed as query parameters, while table and
            ' column names come from the data layer.
            Dim DT As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase,
                                    "SELECT " & FacturaDeRequisicaoPorSinistro.Columns.Pk_FacturaDeRequisicaoPorSinistro & " AS IdFactura" &
                                    " FROM " & DALSASE.Tables.FacturaDeRequisicaoPorSinistro &
                                    " JOIN " & DALSASE.Tables.RequisicaoPorSinistro & " ON " & FacturaDeRequisicaoPorSinistro.Columns.Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro & " = " & RequisicaoPorSinistro.Columns.Pk_RequisicaoPorSinistro &
                                    " WHERE (YEAR(" & RequisicaoPorSinistro.Columns.Data & ") = @AnoEconomico )" &
                                    " AND (" & FacturaDeRequisicaoPorSinistro.Columns.DataPagamento & " IS NULL)" &
                                    " AND (" & FacturaDeRequisicaoPorSinistro.Columns.NumeroDocumentoGeral & " = @NumeroRDF ) ",
                                    Parameter("AnoEconomico", AnoEconomico),
                                    Parameter("NumeroRDF", NumeroRDF)
                                    )
            If DT.Rows.Count = 0 Then Exit Sub
            For Each r As DataRow In DT.Rows
                ' A row with key 0 is skipped. An invoice that fails to load ends the whole
                ' method, leaving any later rows unchanged.
                Dim IdFactura As Integer = r.Try(Of Integer)("IdFactura", 0)
                If IdFactura = 0 Then
                Else
                    Dim F As New FacturaDeRequisicaoPorSinistro(IdFactura)
                    If F.IsNew Then Exit Sub
                    ' DataPagamento arrives as text and is parsed back to a date, keeping only the
                    ' date part.
                    F.DataPagamento = GLOBAL_.UtilService.CDateMinha(DataPagamento).Date
                    F.Save(UtilizadorLOG)
                End If
            Next
        Else
            'DESCOLOCAR DATA DE PAGAMENTO
            Dim DT As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase,
                                    "SELECT " & FacturaDeRequisicaoPorSinistro.Columns.Pk_FacturaDeRequisicaoPorSinistro & " AS IdFactura" &
                                    " FROM " & DALSASE.Tables.FacturaDeRequisicaoPorSinistro &
                                    " JOIN " & DALSASE.Tables.RequisicaoPorSinistro & " ON " & FacturaDeRequisicaoPorSinistro.Columns.Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro & " = " & RequisicaoPorSinistro.Columns.Pk_RequisicaoPorSinistro &
                                    " WHERE (YEAR(" & RequisicaoPorSinistro.Columns.Data & ") = @AnoEconomico )" &
                                    " AND (NOT " & FacturaDeRequisicaoPorSinistro.Columns.DataPagamento & " IS NULL)" &
                                    " AND (" & FacturaDeRequisicaoPorSinistro.Columns.NumeroDocumentoGeral & " = @NumeroRDF ) ",
                                    Parameter("AnoEconomico", AnoEconomico),
                                    Parameter("NumeroRDF", NumeroRDF)
                                    )
            ' The clearing branch mirrors the one above but selects only invoices that already
            ' have a payment date.
            If DT.Rows.Count = 0 Then Exit Sub
            For Each r As DataRow In DT.Rows
                Dim IdFactura As Integer = r.Try(Of Integer)("IdFactura", 0)
                If IdFactura = 0 Then
                Else
                    Dim F As New FacturaDeRequisicaoPorSinistro(IdFactura)
                    ' As above, an invoice that fails to load stops processing of the remaining
                    ' rows.
                    If F.IsNew Then Exit Sub
                    F.DataPagamentoHasValue = False
                    F.Save(UtilizadorLOG)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Looks the type up by its internal code rather than by its key, and returns the key found.
    ''' </summary>
    Public Function Get_PkTipoMovimentoPorCodigoInterno(id As Integer) As Integer
        Dim prm As New DALSASE.TipoMovimentoFolhaCofre(DALSASE.TipoMovimentoFolhaCofre.Columns.CodigoInternoTipoMovimento, id)
        Return prm.Pk_TipoMovimentoFolhaCofre
    End Function

    ''' <summary>
    ''' remover movimento
    ''' </summary>
    Public Sub Del_Movimento(pk As Integer, anoeconomico As Integer, user As String)
        ' Key 0 is ignored; elsewhere in this class, 0 in Fk_FolhaCofreMovimento means no parent.
        If pk = 0 Then Exit Sub
        Dim ServiceSase As New FolhaCofreService
        ' Loaded before any deletion, so its parent key and header key can still be read at the
        ' end.
        Dim prm As New DALSASE.FolhaCofreMovimento(pk)

        Dim folhacofreprinc As New DALSASE.FolhaCofrePrincipal(prm.Fk_FolhaCofrePrincipal)
        '--------------------------------------------------------------------------------------------------
        If prm.Fk_FolhaCofreMovimento > 0 Then
            Dim FolhaCofreMovimentoCol As New FolhaCofreMovimentoCollection
            ' Sibling rows are read into memory here, so they can still be logged after the parent
            ' is deleted.
            FolhaCofreMovimentoCol.Where(FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento, prm.Fk_FolhaCofreMovimento).Load()

            ' The charges of the parent and every sibling are handled before anything is deleted,
            ' while the group's movement rows still exist.
            For Each row As FolhaCofreMovimento In FolhaCofreMovimentoCol
                ServiceSase.Set_EncargoPorPagar(row.Pk_FolhaCofreMovimento, False, user)
            Next
            ServiceSase.Set_EncargoPorPagar(prm.Fk_FolhaCofreMovimento, False, user)

            ' Entry rows and bank reconciliation rows that refer to the parent are removed before
            ' the parent itself.
            ActiveRecord(Of FolhaCofreEntrada).Delete(FolhaCofreEntrada.Columns.Fk_FolhaCofreMovimento, prm.Fk_FolhaCofreMovimento)

            ActiveRecord(Of ReconciliacaoBancariaMovimento).Delete(ReconciliacaoBancariaMovimento.Columns.Fk_FolhaCofreMovimento, prm.Fk_FolhaCofreMovimento)

            Dim prm3 As New DALSASE.FolhaCofreMovimento(prm.Fk_FolhaCofreMovimento)
            ' The parent is logged only if it still exists.
            If prm3.IsNew = False Then ServiceSase.GeraLog(prm3, anoeconomico, user)

            ActiveRecord(Of FolhaCofreMovimento).Delete(prm.Fk_FolhaCofreMovimento)

            For Each row As FolhaCofreMovimento In FolhaCofreMovimentoCol
                ServiceSase.GeraLog(row, anoeconomico, user)
            Next

            ' Removes every child of the parent, which includes the movement pk itself.
            ActiveRecord(Of FolhaCofreMovimento).Delete(FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento, prm.Fk_FolhaCofreMovimento)
        End If
        ' The movement's own charges are handled with True, unlike the group members above, which
        ' use False.
        ServiceSase.Set_EncargoPorPagar(pk, True, user)

        ActiveRecord(Of FolhaCofreEntrada).Delete(FolhaCofreEntrada.Columns.Fk_FolhaCofreMovimento, pk)

        ActiveRecord(Of ReconciliacaoBancariaMovimento).Delete(ReconciliacaoBancariaMovimento.Columns.Fk_FolhaCofreMovimento, pk)

        ' Each child of pk is logged before all of them are deleted in one statement.
        For Each row As FolhaCofreMovimento In New FolhaCofreMovimentoCollection().Where(FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento, pk).Load()
            ServiceSase.GeraLog(row, anoeconomico, user)
        Next
        ActiveRecord(Of FolhaCofreMovimento).Delete(FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento, pk)

        ActiveRecord(Of FolhaCofreMovimento).Delete(pk)

        ' Uses the header key read at the start, after all rows are gone, so the header can be
        ' checked for being left with no movements.
        ServiceSase.CheckFolhaCofrePrincipalSemRegistos(prm.Fk_FolhaCofrePrincipal)

    End Sub

End Class
End Namespace
