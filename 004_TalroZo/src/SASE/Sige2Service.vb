' Synchronises data between the external Sige database, read and written through SQL.Q and SQL.X,
' and the SASE data layer. The subsidy methods list and look up Subsidios rows. They also push the
' Sige subsidy mapped from each candidatura's SASE tier into Utilizadores and Alunos.
' GetRefeicaoSige2 imports one day of Sige meals. For each meal row it finds or creates the meal
' type and menu type and stores the dishes. It then rebuilds the tickets through
' GetAndSaveSenhasSige and creates or updates the day record. The product methods list Sige
' products, link local products to them by name, and rebuild imported sales exits per day for a
' date range.
Imports InovarDal
Imports InovarDal.DALSASE
Imports InovarDal.SubSonicHelper.ConnString
Imports TalroZo.DALDTOsSASE
Imports SubSonic
Imports System.Data.SqlClient
Imports MilaLia
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.Sige3ws36

Namespace SASE
''' <summary>
''' Has no fields, so no state is shared between calls. Each method creates its own helper services
''' and opens its own queries, so methods can be called in any order.
''' </summary>
Public Class Sige2Service
    Implements ISigeService

    ''' <summary>
    ''' Returns the Subsidios rows whose TipoU is 'A', sorted by Designação, as DTOs. The PorDefeito
    ''' column goes through CBool and reaches the DTO as a plain Boolean.
    ''' </summary>
    Public Function DaListaEscaloesSige(ws3 As SIGE3WebServiceSoapClient) As List(Of DTOEscaloesSige) Implements ISigeService.DaListaEscaloesSige
        Dim oLista As New List(Of DTOEscaloesSige)
        Dim U As New TalroZo.GLOBAL_.UtilService
        Dim sSQL As String = ""
        'LISTA TIPOU = A
        sSQL = "SELECT IdSubsidio, Designação, TipoU, PorDefeito "
        sSQL &= "FROM Subsidios "
        sSQL &= "WHERE (TipoU = 'A') "
        sSQL &= "ORDER BY Designação"
        ' The query has no placeholders, so SQL.EmptyParam is passed instead of parameters.
        Dim DT As DataTable = SQL.Q(SubsonicProviderHelpers.Sige, sSQL, SQL.EmptyParam)
        For Each r As DataRow In DT.Rows
            Dim bPorDefeito As Boolean = False
            If CBool(r("PorDefeito")) Then bPorDefeito = True
            oLista.Add(New DTOEscaloesSige(CInt(r("IDSubsidio")), CStr(r("Designação")), CStr(r("TipoU")), bPorDefeito))
        Next
        Return oLista
    End Function

    ''' <summary>
    ''' Returns True only when Subsidios holds a row with this IdSubsidio. GROUP BY folds duplicate
    ''' IDs into one row, so Rows(0) stands for every match. For example, an ID with no row gives an
    ''' empty table and False.
    ''' </summary>
    Public Function VerificaEscalaoSigeExiste(IDEscalao As Integer, ws3 As SIGE3WebServiceSoapClient) As Boolean Implements ISigeService.VerificaEscalaoSigeExiste
        Dim U As New TalroZo.GLOBAL_.UtilService
        Dim sSQL As String = ""
        sSQL = "SELECT IdSubsidio "
        sSQL &= "FROM Subsidios "
        sSQL &= "WHERE (IdSubsidio = @IDEscalao) "
        sSQL &= "GROUP BY IdSubsidio"

        Dim DT As DataTable = SQL.Q(SubsonicProviderHelpers.Sige, sSQL, SQL.Parameter(Of Integer)("IDEscalao", IDEscalao))
        If DT.Rows.Count = 0 Then
            Return False
        Else
            If DT.Rows(0)(0) Is DBNull.Value Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the Designação of the subsidy with this IdSubsidio. It returns an empty string when
    ''' no row matches or when the name is NULL. Because the query groups by Designação, rows with
    ''' the same ID but different names would give several rows. Only the first returned row is
    ''' used.
    ''' </summary>
    Public Function DaNomeEscalaoSige(IDEscalao As Integer, ws3 As SIGE3WebServiceSoapClient) As String Implements ISigeService.DaNomeEscalaoSige
        Dim U As New TalroZo.GLOBAL_.UtilService
        Dim sSQL As String = ""
        sSQL = "SELECT Designação "
        sSQL &= "FROM Subsidios "
        sSQL &= "WHERE (IdSubsidio = @IDEscalao) "
        sSQL &= "GROUP BY Designação"
        Dim DT As DataTable = SQL.Q(SubsonicProviderHelpers.Sige, sSQL, SQL.Parameter(Of Integer)("IDEscalao", IDEscalao))
        If DT.Rows.Count = 0 Then
            Return ""
        Else
            If DT.Rows(0)(0) Is DBNull.Value Then
                Return ""
            Else
                Return CStr(DT.Rows(0)(0))
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the Sige subsidy for every candidatura of the school, school filter and school year.
    ''' The candidatura's SASE tier abbreviation, or "&lt;S/D&gt;" when it has no tier, is mapped
    ''' through the equivalence table to a Sige subsidy ID. A result of -1 skips the pupil. Pupils
    ''' without a process number, or without an Alunos row joined to Utilizadores, are also skipped.
    ''' The returned dictionary holds a single entry: its key is the number of pupils updated and
    ''' its value is an empty string.
    ''' </summary>
    Public Function ActualizaEscaloesSige(ByVal IDEscola As Integer, ByVal IDEscolaFiltro As Integer, ByVal AnoLectivo As Integer, ByVal ExportaValorLivros As Boolean, ByVal ExportaValorMaterial As Boolean, ByVal EscolaContinente As Boolean, ws3 As SIGE3WebServiceSoapClient, PBar As MilaLia.Core.Shared.ProgressReporter, ByVal ExportaValorVisitasEstudo As Boolean, ByVal UsaE360 As Boolean) As Dictionary(Of Integer, String) Implements ISigeService.ActualizaEscaloesSige
        Dim RD As New Dictionary(Of Integer, String)
        Dim IntActualizados As Integer = 0
        Dim U As New TalroZo.GLOBAL_.UtilService
        Dim CandService As New CandidaturasService
        Dim EscService As New EscaloesService
        Dim sSQL As String = ""

        For Each Candidatura As DTOCandidatura In CandService.DaListaCandidaturasAnoLectivoFiltroEscola(IDEscola, IDEscolaFiltro, AnoLectivo)
            'BUSCA OS DADOS DO UTILIZADOR ASSOCIADO AO ALUNO
            sSQL = ""
            ' Comparing with Nothing leaves out a process number of 0 or an unset one, so those
            ' candidaturas are never looked up or exported.
            If Candidatura.Numero_Processo <> Nothing Then
                sSQL = "SELECT Alunos.AlunoId, Utilizadores.UId "
                sSQL &= "FROM Alunos INNER JOIN Utilizadores ON Alunos.UId = Utilizadores.UId "
                sSQL &= "WHERE (Alunos.AlunoId = @Numero_Processo)"

                ' Column 0 is AlunoId and column 1 is UId. Only the UId in column 1 is used later,
                ' for the Utilizadores update. Because of the INNER JOIN, a pupil without a
                ' matching user row returns no rows and is skipped.
                Dim DT As DataTable = SQL.Q(SubsonicProviderHelpers.Sige, sSQL, SQL.Parameter(Of Integer)("Numero_Processo", Candidatura.Numero_Processo))
                If Not (DT.Rows.Count = 0) Then
                    Dim DEscalaoSasae As DALSASE.Escalo
                    Dim ValorSubsidio As Double = 0
                    Dim ValorMaterial As Double = 0
                    Dim ValorLivros As Double = 0
                    Dim TipoEscalao As String = ""
                    Dim IDEscalaoSige As Integer = 0
                    ' A candidatura with no tier still gets a key, "<S/D>", so the equivalence
                    ' table can map pupils without a tier to a Sige subsidy.
                    If Candidatura.FK_Escalao <> Nothing Then
                        DEscalaoSasae = New DALSASE.Escalo(Candidatura.FK_Escalao)
                        TipoEscalao = DEscalaoSasae.Abreviatura
                    Else
                        TipoEscalao = "<S/D>"
                    End If
                    ' The returned ID is checked against -1 below. Any other value, including 0,
                    ' is written to Sige as the subsidy.
                    IDEscalaoSige = EscService.DaIDEscalaoSigeTabelaEquivalencia(IDEscola, TipoEscalao, AnoLectivo)
                    '-------------------------------------------------------------------------------------------------------------------------
                    If ExportaValorLivros Or ExportaValorMaterial Then
                        'BUSCA O VALOR DAS BONIFICACOES SASE
                        For Each oBonificacao As DTOBonificacoesEscaloes In EscService.DaValoresBonificacoes(Candidatura.FK_Escalao, Candidatura.FK_AnoNaCandidatura)
                            ' The loop keeps only the last value seen for each code. If two
                            ' bonuses share code 2 or code 5, the later one in the list overwrites
                            ' the earlier one.
                            Select Case oBonificacao.FK_Bonificacao
                                Case 2 'AUXILIO MATERIAL
                                    ValorMaterial = oBonificacao.Valor_Bonificacao
                                Case 5 'LIVROS
                                    ValorLivros = oBonificacao.Valor_Bonificacao
                            End Select
                        Next

                        ' The two flags choose what is added. For example, with books at 30.5 and
                        ' material at 12.25: both flags give 42.75, only books gives 30.5, and
                        ' only material gives 12.25.
                        If ExportaValorLivros Then
                            ValorSubsidio = ValorLivros
                        End If
                        If ExportaValorMaterial Then
                            ValorSubsidio += ValorMaterial
                        End If
                    End If
                    'FAZ EXPORTACAO
                    If IDEscalaoSige <> -1 Then
                        'ATUALIZA TABELA UTILIZADORES
                        sSQL = "UPDATE Utilizadores SET SubsidioID = @IDEscalaoSige WHERE (UID = @uid) "
                        ' The user row is updated using the UId read from column 1 of the lookup,
                        ' so the user and the pupil both end up with the same SubsidioID.
                        SQL.X(SubsonicProviderHelpers.Sige, sSQL, SQL.Parameter(Of Integer)("IDEscalaoSige", IDEscalaoSige), _
                                           SQL.Parameter(Of Integer)("uid", CInt(DT.Rows(0)(1))))
                        'ATUALIZA TABELA ALUNOS
                        If ExportaValorLivros Or ExportaValorMaterial Then
                            ' When a value is exported, the account is also marked as subsidised
                            ' and SaldoSubs is overwritten with the computed total. Otherwise only
                            ' SubsidioID changes and the existing balance is left as it is.
                            sSQL = "UPDATE Alunos SET SubsidioID = @IDEscalaoSige , ContaSubsidiada = 1, SaldoSubs = @ValorSubsidio WHERE (AlunoID = @Numero_Processo )"
                        Else
                            sSQL = "UPDATE Alunos SET SubsidioID = @IDEscalaoSige WHERE (AlunoID = @Numero_Processo )"
                        End If

                        ' The same three parameters are passed whichever statement was chosen;
                        ' only the statement that sets the balance refers to @ValorSubsidio. The
                        ' value is rounded to two decimals, so for example 12.3456 becomes 12.35.
                        SQL.X(SubsonicProviderHelpers.Sige, sSQL, SQL.Parameter(Of Integer)("IDEscalaoSige", IDEscalaoSige), SQL.Parameter(Of Integer)("Numero_Processo", Candidatura.Numero_Processo), _
                                           SQL.Parameter(Of Double)("ValorSubsidio", Math.Round(ValorSubsidio, 2)))
                        ' The count includes only pupils whose tier had a Sige equivalence.
                        ' Skipped candidaturas add nothing.
                        IntActualizados += 1
                    End If
                End If
            End If

        Next
        ' The count is returned as the dictionary key. For example, 37 updated pupils give a
        ' single entry of 37 with an empty string.
        RD.Add(IntActualizados, "")
        Return RD
    End Function
    ''' <summary>
    ''' Runs the same steps as ActualizaEscaloesSige for one candidatura, loaded by its ID, using
    ''' IDEscola for the equivalence lookup. The result is a single entry with key 1 when the pupil
    ''' was updated and key 0 otherwise.
    ''' </summary>
    Public Function ActualizaEscaloesSigeUmAluno(ByVal idcandidatura As Integer, ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal ExportaValorLivros As Boolean, _
                                          ByVal ExportaValorMaterial As Boolean, ByVal EscolaContinente As Boolean, ws3 As SIGE3WebServiceSoapClient, PBar As MilaLia.Core.Shared.ProgressReporter, ByVal ExportaValorVisitasEstudo As Boolean, _
                                          ByVal UsaE360 As Boolean) As Dictionary(Of Integer, String) Implements ISigeService.ActualizaEscaloesSigeUmAluno
        Dim RD As New Dictionary(Of Integer, String)
        Dim IntActualizados As Integer = 0
        Dim U As New TalroZo.GLOBAL_.UtilService
        Dim CandService As New CandidaturasService
        Dim EscService As New EscaloesService
        Dim sSQL As String = ""
        Dim Candidatura As DTOCandidatura = CandService.DaDadosCandidaturaAluno(idcandidatura)
        'BUSCA OS DADOS DO UTILIZADOR ASSOCIADO AO ALUNO
        sSQL = ""
        If Candidatura.Numero_Processo <> Nothing Then
            sSQL = "SELECT Alunos.AlunoId, Utilizadores.UId "
            sSQL &= "FROM Alunos INNER JOIN Utilizadores ON Alunos.UId = Utilizadores.UId "
            sSQL &= "WHERE (Alunos.AlunoId = @Numero_Processo)"

            Dim DT As DataTable = SQL.Q(SubsonicProviderHelpers.Sige, sSQL, SQL.Parameter(Of Integer)("Numero_Processo", Candidatura.Numero_Processo))
            If Not (DT.Rows.Count = 0) Then
                Dim DEscalaoSasae As DALSASE.Escalo
                Dim ValorSubsidio As Double = 0
                Dim ValorMaterial As Double = 0
                Dim ValorLivros As Double = 0
                Dim TipoEscalao As String = ""
                Dim IDEscalaoSige As Integer = 0
                If Candidatura.FK_Escalao <> Nothing Then
                    DEscalaoSasae = New DALSASE.Escalo(Candidatura.FK_Escalao)
                    TipoEscalao = DEscalaoSasae.Abreviatura
                Else
                    TipoEscalao = "<S/D>"
                End If
                IDEscalaoSige = EscService.DaIDEscalaoSigeTabelaEquivalencia(IDEscola, TipoEscalao, AnoLectivo)
                '-------------------------------------------------------------------------------------------------------------------------
                If ExportaValorLivros Or ExportaValorMaterial Then
                    'BUSCA O VALOR DAS BONIFICACOES SASE
                    For Each oBonificacao As DTOBonificacoesEscaloes In EscService.DaValoresBonificacoes(Candidatura.FK_Escalao, Candidatura.FK_AnoNaCandidatura)
                        Select Case oBonificacao.FK_Bonificacao
                            Case 2 'AUXILIO MATERIAL
                                ValorMaterial = oBonificacao.Valor_Bonificacao
                            Case 5 'LIVROS
                                ValorLivros = oBonificacao.Valor_Bonificacao
                        End Select
                    Next

                    If ExportaValorLivros Then
                        ValorSubsidio = ValorLivros
                    End If
                    If ExportaValorMaterial Then
                        ValorSubsidio += ValorMaterial
                    End If
                End If
                'FAZ EXPORTACAO
                If IDEscalaoSige <> -1 Then
                    'ATUALIZA TABELA UTILIZADORES
                    sSQL = "UPDATE Utilizadores SET SubsidioID = @IDEscalaoSige WHERE (UID = @uid) "
                    SQL.X(SubsonicProviderHelpers.Sige, sSQL, SQL.Parameter(Of Integer)("IDEscalaoSige", IDEscalaoSige), _
                                       SQL.Parameter(Of Integer)("uid", CInt(DT.Rows(0)(1))))
                    'ATUALIZA TABELA ALUNOS
                    If ExportaValorLivros Or ExportaValorMaterial Then
                        sSQL = "UPDATE Alunos SET SubsidioID = @IDEscalaoSige , ContaSubsidiada = 1, SaldoSubs = @ValorSubsidio WHERE (AlunoID = @Numero_Processo )"
                    Else
                        sSQL = "UPDATE Alunos SET SubsidioID = @IDEscalaoSige WHERE (AlunoID = @Numero_Processo )"
                    End If

                    SQL.X(SubsonicProviderHelpers.Sige, sSQL, SQL.Parameter(Of Integer)("IDEscalaoSige", IDEscalaoSige), SQL.Parameter(Of Integer)("Numero_Processo", Candidatura.Numero_Processo), _
                                       SQL.Parameter(Of Double)("ValorSubsidio", Math.Round(ValorSubsidio, 2)))
                    IntActualizados += 1
                End If
            End If
        End If
        RD.Add(IntActualizados, "")
        Return RD
    End Function
    ''' <summary>
    ''' Finds or creates the school's meal type with the given external key. When no row matches, or
    ''' the stored ID reads as 0, a new active meal type named Nome is saved with that key and its
    ''' new ID is returned. GetRefeicaoSige2 passes the Sige meal title as both the key and the
    ''' name.
    ''' </summary>
    Private Function GetTipoRefeicao(ByVal PKProgramaExterno As String, ByVal IDEscola As Integer, ByVal Nome As String, ByVal UtilizadorLOG As String) As Integer
        Dim U As New TalroZo.GLOBAL_.UtilService
        'verifica se já existe o tipo de refeição no seu programa
        Dim DS As DataSet
        DS = DB.Select(TipoRefeicao.Columns.PK_TipoRefeicao).From(TipoRefeicao.Schema).Where(TipoRefeicao.Columns.FK_Escola).IsEqualTo(IDEscola).And(TipoRefeicao.Columns.FK_ProgramaExterno).IsEqualTo(PKProgramaExterno).ExecuteDataSet()

        Dim TipoRefeicaoID As Integer = 0
        If DS.Tables(0).Rows.Count <> 0 Then
            TipoRefeicaoID = U.TryGetValue(DS.Tables(0).Rows(0)(0), 0)
        End If
        ' For an Integer, comparing with Nothing is the same as comparing with 0. So both "no row"
        ' and a NULL ID (which TryGetValue turns into 0) lead to a new meal type being created.
        If TipoRefeicaoID = Nothing Then
            Dim DTOTipoRefe As New DTOTipoRefeicao(0, Nome, True, PKProgramaExterno)
            Dim RefServ As New RefeitorioService
            TipoRefeicaoID = RefServ.SaveTipoRefeicao(IDEscola, DTOTipoRefe, UtilizadorLOG)
        End If
        Return TipoRefeicaoID
    End Function
    ''' <summary>
    ''' Finds or creates the school's menu type, using the same pattern as GetTipoRefeicao. Here the
    ''' key is the Sige PeriodoID as text. A newly created menu type is linked to every dish type
    ''' that RefeitorioService.GetListaTipoPratos returns.
    ''' </summary>
    Private Function GetTipoEmenta(ByVal PKProgramaExterno As String, ByVal IDEscola As Integer, ByVal Nome As String, ByVal UtilizadorLOG As String) As Integer
        Dim U As New TalroZo.GLOBAL_.UtilService
        'verifica se já existe o tipo de ementa no seu programa
        Dim DS As DataSet
        DS = DB.Select(TipoEmentum.Columns.PK_TipoEmenta).From(TipoEmentum.Schema).Where(TipoEmentum.Columns.FK_Escola).IsEqualTo(IDEscola).And(TipoEmentum.Columns.FK_ProgramaExterno).IsEqualTo(PKProgramaExterno).ExecuteDataSet()

        Dim TipoEmentaID As Integer = 0
        If DS.Tables(0).Rows.Count <> 0 Then
            TipoEmentaID = U.TryGetValue(DS.Tables(0).Rows(0)(0), 0)
        End If
        If TipoEmentaID = Nothing Then
            Dim RefServ As New RefeitorioService
            Dim ListaTipoPratos As New List(Of DTOTipoEmentaTipoPrato)
            For Each TipoPrato As DTOTipoPrato In RefServ.GetListaTipoPratos
                ' Each link is built with ID 0 and the dish type's own key and names. This makes
                ' it a new link row when SaveTipoEmenta stores the menu type.
                ListaTipoPratos.Add(New DTOTipoEmentaTipoPrato(0, TipoPrato.PK_TipoPrato, TipoPrato.Tipo_Prato, TipoPrato.Nome_TipoPrato))
            Next
            Dim ListaTipoEmenta As New List(Of DTOTipoEmenta)
            ListaTipoEmenta.Add(New DTOTipoEmenta(0, Nome, True, PKProgramaExterno, ListaTipoPratos))
            TipoEmentaID = RefServ.SaveTipoEmenta(IDEscola, ListaTipoEmenta, UtilizadorLOG)
        End If
        Return TipoEmentaID
    End Function
    ''' <summary>
    ''' Imports one Sige day of meals into a day record and returns that record's PK. A
    ''' PKRefeicaoDia of 0 means create mode: dishes are stored under PK 0, the day is saved, and
    ''' the stored rows are then linked to the new PK. Any other value means overwrite mode: dishes
    ''' are kept and only the totals and tickets of the existing day are updated. When several Sige
    ''' meals are processed, the PK from the last one is returned.
    ''' </summary>
    Public Function GetRefeicaoSige2(ByVal IDEscola As Integer, ByVal IDEscolaAgrup As Integer, ByVal FKTipoCantina As Integer, ByVal AnoLetivo As Integer, ByVal Dia As String, _
                                      ByVal PKRefeicaoDia As Integer, ByVal DTORefDia As DTORefeitorioDia, ByVal UtilizadorLOG As String) As Integer
        Dim sSQL As String = ""
        Dim DSCand As New DataSet
        Dim U As New TalroZo.GLOBAL_.UtilService
        Dim RefServ As New RefeitorioService
        'OBTEM OS NIVEIS DE ENSINO --------------------------------------------------------------------------
        Dim Colleccao As New DALIDENT.NomeAnoEscolarCollection
        ' The year names are loaded once and passed to GetAndSaveSenhasSige. Each ticket can then
        ' find its education level in memory instead of running a query per row.
        Dim DAnos As List(Of DALIDENT.NomeAnoEscolar) = Colleccao.Load().ToList()
        '-----------------------------------------------------------------------------------------------------
        'DATA RECEBIDA EM STRING: new datetime(ANO, MES, DIA, 0, 0, 0)
        Dim DiaData As DateTime = TalroZo.GLOBAL_.UtilService.CDateMinha(Dia)
        'COMO EH O JS QUE FAZ O COD DA REFEICAO O 'IDREFEICAODIASIGE' ENVIADO SERA -1
        Dim Sobrep As Boolean = If(PKRefeicaoDia <> 0, True, False)

        ' Stays 0 when every Sige row is skipped, for example when no meal type or menu type can
        ' be resolved.
        Dim PKRefeicaoDiaFinal As Integer = 0
        '--------------------------------------------------------------------------------------------------------
        'carrega as candidaturas do ano letivo da escola
        Dim DSAlunos As DataSet = DB.Select(Candidatura.Columns.PK_Candidatura, Candidatura.Columns.FK_Aluno, Candidatura.Columns.FK_Escalao, Candidatura.Columns.FK_Ano) _
                                    .From(Candidatura.Schema).Where(Candidatura.Columns.FK_Escola).IsEqualTo(IDEscola).And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLetivo).ExecuteDataSet

        '--------------------------------------------------------------------------------------------------------
        'BUSCA REFEICOES ASSOCIADAS PARA OBTER OS TIPOS DE REFEICAO E TIPO DE EMENTA
        sSQL = "SELECT RefeicaoMarc.Prato, RefeicaoMarc.Sopa, RefeicaoMarc.Titulo, RefeicaoMarc.PeriodoID, RefeicaoMarc.Sobremesa, PeriodosRef.Designação AS NomeTipoRefeicao "
        sSQL &= "FROM RefeicaoMarc INNER JOIN PeriodosRef ON RefeicaoMarc.PeriodoID = PeriodosRef.PeriodoID "
        sSQL &= "WHERE (RefeicaoMarc.Dia = CONVERT(datetime, @Dia, 105)) "
        ' Returns one row per Sige meal on that day. Because of the inner join, meals whose
        ' PeriodoID has no PeriodosRef row are dropped.
        Dim DTRefSige As DataTable = SQL.Q(SubsonicProviderHelpers.Sige, sSQL, SQL.Parameter(Of String)("Dia", Dia))
        'limpa os pratos da refeicao
        If Sobrep = False Then
            ' Only in create mode, dishes already registered under this PK (0 here) are deleted
            ' before the dishes are saved again below. This stops a repeated import from
            ' duplicating them.
            RefServ.DeleteRegistosRefeicaoPratosSige(PKRefeicaoDia)
        End If
        Dim DTORefDiaUpdateSenhas As DTORefeitorioDia
        For Each row As DataRow In DTRefSige.Rows
            ' The list is recreated for each Sige row, so each save or update below handles
            ' exactly one day record.
            Dim ListaRefeicoes As New List(Of DTORefeitorioDia)
            Dim Prato As String = Trim(U.TryGetValue(Of String)(row("Prato"), ""))
            Dim Sopa As String = Trim(U.TryGetValue(Of String)(row("Sopa"), ""))
            Dim Sobremesa As String = Trim(U.TryGetValue(Of String)(row("Sobremesa"), ""))
            Dim TituloRefeicao As String = Trim(U.TryGetValue(Of String)(row("Titulo"), ""))
            Dim NomeTipoRefeicao As String = Trim(U.TryGetValue(Of String)(row("NomeTipoRefeicao"), ""))
            Dim PeriodoID As Integer = U.TryGetValue(Of Integer)(row("PeriodoID"), 0)
            ' The meal title is both the external key and the name of the meal type. For the menu
            ' type, the period ID is the key and the period's designation is the name.
            Dim FKTipoRef As Integer = GetTipoRefeicao(TituloRefeicao, IDEscola, TituloRefeicao, UtilizadorLOG)
            Dim FKTipoEmenta As Integer = GetTipoEmenta(CStr(PeriodoID), IDEscola, NomeTipoRefeicao, UtilizadorLOG)
            ' A Sige row is ignored when either lookup or creation returned 0, so no dishes,
            ' tickets or day record are written for it.
            If (FKTipoEmenta = 0) Or (FKTipoRef = 0) Then
                Continue For
            End If
            Dim PkRefeicaoDiaAuxSaveSenhas As Integer = PKRefeicaoDia
            ' In create mode with more than one Sige meal, the code looks up whether a day record
            ' already exists for this exact meal-type and menu-type pair.
            If PkRefeicaoDiaAuxSaveSenhas = 0 And DTRefSige.Rows.Count > 1 Then
                PkRefeicaoDiaAuxSaveSenhas = RefServ.GetPKRefeicaoDia(IDEscolaAgrup, DiaData.Year, DiaData.Month, Dia, FKTipoRef, FKTipoEmenta)
            End If

            ' When a day PK is known, only the Sige meal whose pair matches DTORefDia is
            ' processed. For example, while editing a day with menu type 4 and meal type 9, a row
            ' that maps to 4 and 10 is skipped.
            If PkRefeicaoDiaAuxSaveSenhas <> 0 And ((FKTipoEmenta <> DTORefDia.FK_TipoEmenta) Or (FKTipoRef <> DTORefDia.FK_TipoRefeicao)) Then
                Continue For
            End If

            ' Dishes are written only in create mode. They go under PKRefeicaoDia, which is 0
            ' here, and are later linked to the real day through UpdateFKRefeicaoDiaRefeicaoSige.
            If Sobrep = False Then
                'SOPA
                If Trim(Sopa) <> "" Then
                    ' The external key joins title and period. For example, title "Almoco" with
                    ' period 3 gives "Almoco#3". Soup, main dish and dessert pass 1, 2 and 3 in
                    ' the same argument position.
                    Dim DTOPratoSopa As New DTORefeitorioPratoSige(0, PKRefeicaoDia, TituloRefeicao & "#" & PeriodoID, FKTipoEmenta, CStr(PeriodoID), NomeTipoRefeicao, FKTipoRef, TituloRefeicao, TituloRefeicao, 1, "Sopa", "Sopa", Sopa)
                    RefServ.SaveRegistoRefeicaoPratoSige(DTOPratoSopa, UtilizadorLOG)
                End If
                'PRATO 
                If Trim(Prato) <> "" Then
                    Dim DTOPratoPP As New DTORefeitorioPratoSige(0, PKRefeicaoDia, TituloRefeicao & "#" & PeriodoID, FKTipoEmenta, CStr(PeriodoID), NomeTipoRefeicao, FKTipoRef, TituloRefeicao, TituloRefeicao, 2, "Prato", "Prato", Prato)
                    RefServ.SaveRegistoRefeicaoPratoSige(DTOPratoPP, UtilizadorLOG)
                End If
                'SOBREMESA
                If Trim(Sobremesa) <> "" Then
                    Dim DTOPratoSeg As New DTORefeitorioPratoSige(0, PKRefeicaoDia, TituloRefeicao & "#" & PeriodoID, FKTipoEmenta, CStr(PeriodoID), NomeTipoRefeicao, FKTipoRef, TituloRefeicao, TituloRefeicao, 3, "Sobremesa", "Sobremesa", Sobremesa)
                    RefServ.SaveRegistoRefeicaoPratoSige(DTOPratoSeg, UtilizadorLOG)
                End If
                'END BUSCA PRATOS
            End If

            'BUSCA SENHAS REFERENTE A REFEICAO E GRAVA
            GetAndSaveSenhasSige(PKRefeicaoDia, IDEscola, AnoLetivo, DAnos, DSAlunos, Dia, PeriodoID, TituloRefeicao, UtilizadorLOG)
            ' Dishes, tickets and fine values are read back for the same PK after the tickets were
            ' rebuilt, so the totals below reflect what was just stored.
            Dim ListaPratos As List(Of DTORefeitorioPrato) = RefServ.GetPratosRefeicaoSige(PKRefeicaoDia)
            Dim DTORS As List(Of DTORefeitorioSenha) = RefServ.GetRefeitorioSenhasSige(PKRefeicaoDia, AnoLetivo, DiaData, IDEscolaAgrup)
            Dim DTORDUpdateSenhas As DTORefeitorioDia = RefServ.GetValoresMultasRefeicaoSige(PKRefeicaoDia)
            Dim TotaldaRefeicao As Double = 0
            Dim CustoMedio As Double = 0
            Dim TotalRefeicoesMarcadas As Integer = 0
            ' The total starts from the pupil fines plus the other fines, then adds each ticket
            ' group's Receita_Marcadas. For example, fines of 3 and 2 plus receipts of 40 and 25.5
            ' give 70.5. Meal counts of 10 and 8 give 18.
            Dim TotalMultas As Double = DTORDUpdateSenhas.Valor_MultaAlunos + DTORDUpdateSenhas.Valor_MultaOutros
            For Each DTOR As DTORefeitorioSenha In DTORS
                TotalMultas += DTOR.Receita_Marcadas
                TotalRefeicoesMarcadas += DTOR.Refeicoes_Marcadas
            Next
            If (Not DTORefDia Is Nothing) AndAlso (TotalRefeicoesMarcadas <> 0) Then
                ' The average cost is the day's total cost divided by the number of booked meals,
                ' rounded to two decimals. For example, 90 over 18 gives 5.00. It stays 0 when
                ' DTORefDia is Nothing or no meals were booked.
                CustoMedio = Math.Round(DTORefDia.Custo_Total / TotalRefeicoesMarcadas, 2)
            End If
            ' TotaldaRefeicao is never changed from 0 in this method, so 0 goes into that
            ' position. The fine count, price and value fields are copied unchanged from
            ' GetValoresMultasRefeicaoSige.
            DTORefDiaUpdateSenhas = New DTORefeitorioDia(PKRefeicaoDia, Dia, FKTipoRef, TituloRefeicao, FKTipoEmenta, NomeTipoRefeicao, _
                                          Math.Round(TotalMultas, 2), TotalRefeicoesMarcadas, 0, TotaldaRefeicao, CustoMedio, DTORDUpdateSenhas.Numero_AlunosMulta, _
                                          DTORDUpdateSenhas.Preco_MultaAlunos, DTORDUpdateSenhas.Valor_MultaAlunos, DTORDUpdateSenhas.Numero_OutrosMulta, DTORDUpdateSenhas.Preco_MultaOutros, DTORDUpdateSenhas.Valor_MultaOutros, ListaPratos, DTORS)
            ListaRefeicoes.Add(DTORefDiaUpdateSenhas)
            '-------------------------------------------------------------------------------------------------------------------------------------------
            If PKRefeicaoDia = 0 Then
                'GRAVAR REFEICAO DIA
                RefServ.SaveRefeicoes(IDEscolaAgrup, FKTipoCantina, DiaData.Year, DiaData.Month, ListaRefeicoes, UtilizadorLOG)
                ' SaveRefeicoes does not return the new PK. It is found again by school group,
                ' year, month, day and type pair. That PK is then used to link the dish and ticket
                ' rows saved under 0.
                Dim PkRefeicaoDiaBudget As Integer = RefServ.GetPKRefeicaoDia(IDEscolaAgrup, DiaData.Year, DiaData.Month, Dia, FKTipoRef, FKTipoEmenta)
                RefServ.UpdateFKRefeicaoDiaRefeicaoSige(PkRefeicaoDiaBudget)
                PKRefeicaoDiaFinal = PkRefeicaoDiaBudget
            Else
                'PERMITIR TER VARIOS TIPOS DE REFEICAO/EMENTA NOS SIGE PARA CADA DIA
                If ListaRefeicoes.Count > 0 Then
                    'ACTUALIZA REFEICAODIA
                    Dim RefDia As New RefeicaoDium(PKRefeicaoDia)
                    ' IsNew means no day record was loaded for this PK. In that case only the
                    ' tickets are replaced and the day's counters are left as they are.
                    If Not RefDia.IsNew Then
                        RefDia.NumeroMultasAlunos = ListaRefeicoes(0).Numero_AlunosMulta
                        RefDia.PrecoMultaAlunos = ListaRefeicoes(0).Preco_MultaAlunos
                        RefDia.TotalMultasAlunos = ListaRefeicoes(0).Valor_MultaAlunos
                        RefDia.NumeroMultasOutros = ListaRefeicoes(0).Numero_OutrosMulta
                        RefDia.PrecoMultaOutros = ListaRefeicoes(0).Preco_MultaOutros
                        RefDia.TotalMultasOutros = ListaRefeicoes(0).Valor_MultaOutros
                        RefDia.NumeroRefeicoes = ListaRefeicoes(0).Numero_Refeicoes
                        RefDia.CustoMedio = ListaRefeicoes(0).Custo_Medio
                        RefDia.Save()
                    End If

                    'ACTUALIZA SENHAS                        
                    RefServ.DeleteRefeicaoSenhas(PKRefeicaoDia)
                    ' The existing tickets for the day are deleted first, then the recomputed list
                    ' is saved. A repeated import therefore replaces the tickets rather than
                    ' adding to them.
                    RefServ.SaveRefeitorioSenhas(PKRefeicaoDia, ListaRefeicoes(0).Refeitorio_Senhas, UtilizadorLOG)
                End If
                ' In overwrite mode the caller's PK is returned unchanged, whatever rows were
                ' processed.
                PKRefeicaoDiaFinal = PKRefeicaoDia
            End If
        Next row
        ' When the Sige day has several meals, each processed row overwrites this value, so the
        ' last one decides the result.
        Return PKRefeicaoDiaFinal
    End Function
    ''' <summary>
    ''' Rebuilds the ticket rows for one Sige meal. It first deletes the Sige tickets stored for
    ''' PKRefeicaoDia. It then reads the non-cancelled Refeicao rows matching the day, period and
    ''' title, and maps each one to a RefeicaoSenhasSige record. Each record gets the SASE pupil,
    ''' candidatura, year, education level and tier. All records are saved in one batch.
    ''' DSCandidaturas is the caller's candidatura set for the school and school year.
    ''' </summary>
    Private Sub GetAndSaveSenhasSige(ByVal PKRefeicaoDia As Integer, ByVal IDEscola As Integer, ByVal AnoLetivo As Integer, ByVal DAnos As List(Of DALIDENT.NomeAnoEscolar), ByVal DSCandidaturas As DataSet, _
                                   ByVal Dia As String, ByVal PeriodoID As Integer, ByVal TituloRefeicao As String, ByVal UtilizadorLOG As String)
        Dim sSQL As String = ""
        Dim U As New TalroZo.GLOBAL_.UtilService
        Dim RefServ As New RefeitorioService
        RefServ.DeleteRegistosSenhasSige(PKRefeicaoDia)
        ' The outer joins keep a meal even when its user is not a pupil, has no class or has no
        ' subsidy row. Those columns then come back NULL and fall back to the TryGetValue
        ' defaults.
        sSQL = "SELECT Refeicao.RefeicaoId, Refeicao.Preco, Refeicao.Servida, Refeicao.Uid, Refeicao.Multa, Refeicao.Titulo, Refeicao.EscalaoID, Refeicao.ValorMulta, Refeicao.PeriodoID, "
        sSQL &= "Utilizadores.TipoU, Utilizadores.Nome AS NomeUtilizador, Turmas.Ano, Turmas.Designacao, Alunos.Nome AS NomeAluno, Alunos.Alunoid, Subsidios.Designação AS NomeEscalao "
        sSQL &= "FROM  Subsidios RIGHT OUTER JOIN "
        sSQL &= "Refeicao INNER JOIN "
        sSQL &= "Utilizadores ON Refeicao.Uid = Utilizadores.UId ON Subsidios.IdSubsidio = Refeicao.EscalaoID LEFT OUTER JOIN "
        sSQL &= "Turmas RIGHT OUTER JOIN "
        sSQL &= "Alunos ON Turmas.TurmaId = Alunos.TurmaId ON Utilizadores.UId = Alunos.UId "
        sSQL &= "WHERE (Refeicao.Dia = CONVERT(datetime, @Dia, 105)) AND (Refeicao.Anulada = 0) AND (Refeicao.PeriodoID = @PeriodoID) AND (Refeicao.Titulo = @TituloRefeicao) "
        Dim DT As DataTable = SQL.Q(SubsonicProviderHelpers.Sige, sSQL, SQL.Parameter(Of String)("Dia", Dia), SQL.Parameter(Of Integer)("PeriodoID", PeriodoID), SQL.Parameter(Of String)("TituloRefeicao", TituloRefeicao))
        'SELECCIONAR OS PROCESSOS DE ALUNO DA DT RESULTANTE
        Dim ListaProcessosAlunos As List(Of Integer) = DT.Distinct("Alunoid").ToList()
        'DSIDENT: ALUNOS IDENT BASEADOS NOS PROC DO SIGE
        Dim DSIdentAlunos As DataSet = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.PK_IdentAluno, DALIDENT.IdentAluno.Columns.NumeroProcesso).From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.NumeroProcesso).In(ListaProcessosAlunos).ExecuteDataSet
        'CRIAR COLLECCAO SIGE
        Dim ListaSenhas As New RefeicaoSenhasSigeCollection
        'DICIONARIO PARA GUARDAR CAND.FKANO.FKESCALAOAGRUP E RESPECTIVO PKESCALAOAGRUP
        Dim DicFKEscalao As New Dictionary(Of String, Integer)
        ' DicFKEscalao caches tier lookups under the key "year#Sige tier". For example, year 7
        ' with Sige tier 2 gives "7#2", so GetFKEscalaoPeloAnoEscalaoSIGE runs once per pair
        ' rather than once per ticket.
        For Each rw As DataRow In DT.Rows
            Dim ObjectSenha As DALSASE.RefeicaoSenhasSige
            Dim TipoU As String = "V"
            Dim PkProcessoIdent As Integer = 0
            Dim PkCandidatura As Integer = 0
            Dim EscalaoSigeVariavel As Integer = 0
            Dim FKEscalaoAgrup As Integer = 0
            Dim FKAno As Integer = 0
            EscalaoSigeVariavel = U.TryGetValue(Of Integer)(rw("EscalaoID"), 0)
            'VALIDAR A CRIACAO DO UTILIZADOR SE VARIAVEL NAO EXISTIR 
            Select Case UCase(U.TryGetValue(Of String)(rw("TipoU"), ""))

                Case "A"
                    TipoU = "A"

                Case "P"
                    TipoU = "P"
                    EscalaoSigeVariavel = 0

                Case "F"
                    TipoU = "F"
                    EscalaoSigeVariavel = 0

                Case Else
                    EscalaoSigeVariavel = 0
            End Select
            Dim ProcessoAluno As Integer = U.TryGetValue(Of Integer)(rw("Alunoid"), 0)
            'OBTEM PK DO ALUNO NO IDENT CONSOANTE O PROCESSO DE ALUNO NO SIGE
            'OBTEM DADOS DA CANDIDATURA DO ALUNO DSCAND
            For Each RwPK As DataRow In DSIdentAlunos.Tables(0).Select("NumeroProcesso = " & ProcessoAluno & "")
                ' The first IDENT pupil with this process number is used. When there is none, the
                ' PK stays 0 and the candidatura search below then looks for FK_Aluno = 0.
                PkProcessoIdent = U.TryGetValue(Of Integer)(RwPK("Pk_IdentAluno"), 0)
                Exit For
            Next
            For Each RwCand As DataRow In DSCandidaturas.Tables(0).Select("FK_Aluno = " & PkProcessoIdent & "")
                ' The first candidatura for the pupil in the preloaded set provides the
                ' candidatura, the tier and the year. When none is found, all three stay 0.
                PkCandidatura = U.TryGetValue(Of Integer)(RwCand("Pk_Candidatura"), 0)
                FKEscalaoAgrup = U.TryGetValue(Of Integer)(RwCand("Fk_Escalao"), 0)
                FKAno = U.TryGetValue(Of Integer)(RwCand("Fk_Ano"), 0)
                Exit For
            Next
            ObjectSenha = New DALSASE.RefeicaoSenhasSige(0)
            ObjectSenha.FK_RefeicaoDia = PKRefeicaoDia
            ObjectSenha.FK_RefeicaoExterno = U.TryGetValue(Of String)(rw("RefeicaoId"), "0")
            ObjectSenha.TipoUtilizador = TipoU
            ObjectSenha.FK_UtilizadorExterno = U.TryGetValue(Of String)(rw("Uid"), "0")
            ObjectSenha.NomeUtilizadorExterno = U.TryGetValue(Of String)(rw("NomeUtilizador"), "")
            ObjectSenha.FK_Aluno = PkProcessoIdent
            ObjectSenha.AnoExterno = U.TryGetValue(Of String)(rw("Ano"), "")
            ' The year from the candidatura is preferred. Otherwise the Sige class year text is
            ' mapped, which gives 0 for unrecognised text.
            If FKAno <> 0 Then
                ObjectSenha.FK_Ano = FKAno
            Else
                ObjectSenha.FK_Ano = GetFKAnoPeloAnoSige(U.TryGetValue(Of String)(rw("Ano"), ""))
            End If
            'NIVEL DE ENSINO
            Dim oAno As DALIDENT.NomeAnoEscolar = DAnos.Find(Function(x) x.Pk_NomeAnoEscolar = ObjectSenha.FK_Ano)
            ' The education level is taken from the preloaded year list. It is 0 when the year is
            ' 0 or is not in the list.
            If Not oAno Is Nothing Then
                ObjectSenha.FK_NivelEnsino = oAno.Fk_NivelEnsino
            Else
                ObjectSenha.FK_NivelEnsino = 0
            End If
            ObjectSenha.FK_Candidatura = PkCandidatura
            ObjectSenha.FK_EscalaoExterno = CStr(EscalaoSigeVariavel)
            ObjectSenha.EscalaoExterno = U.TryGetValue(Of String)(rw("NomeEscalao"), "")
            'FKESCALAOAGRUP
            'DICFKESCALAO -> KEY AnoFKEscalao Value PKESCALAOAGRUP
            Dim strKey As String = ObjectSenha.FK_Ano & "#" & ObjectSenha.FK_EscalaoExterno
            ' A tier from the candidatura wins. Without one, the tier is derived from the year and
            ' the Sige tier, and the result (0 included) is cached for later tickets with the same
            ' pair.
            If FKEscalaoAgrup = 0 Then
                If DicFKEscalao.ContainsKey(strKey) Then
                    FKEscalaoAgrup = DicFKEscalao(strKey)
                Else
                    FKEscalaoAgrup = GetFKEscalaoPeloAnoEscalaoSIGE(IDEscola, ObjectSenha.FK_Ano, EscalaoSigeVariavel, AnoLetivo)
                    DicFKEscalao.Add(strKey, FKEscalaoAgrup)
                End If
            End If
            ObjectSenha.FK_Escalao = FKEscalaoAgrup
            ObjectSenha.RefeicaoServida = U.TryGetValue(Of Boolean)(rw("Servida"), False)
            ' The stored ticket price leaves out the fine, which is kept separately below. For
            ' example, a price of 2.50 with a fine of 1.00 gives 1.50.
            ObjectSenha.PrecoSenha = Math.Round(U.TryGetValue(Of Double)(rw("Preco"), 0) - U.TryGetValue(Of Double)(rw("ValorMulta"), 0), 2)
            ObjectSenha.SenhaComMulta = U.TryGetValue(Of Boolean)(rw("Multa"), False)
            ObjectSenha.ValorMulta = U.TryGetValue(Of Double)(rw("ValorMulta"), 0)
            ListaSenhas.Add(ObjectSenha)
        Next
        ' All tickets are written in one batch after the loop. When the query returned no rows,
        ' the batch is empty, but the earlier delete has already removed the old tickets.
        ListaSenhas.BatchSave(UtilizadorLOG)
    End Sub

    ''' <summary>
    ''' Maps the Sige class year text, after trimming, to the Anos values. "91" maps to the same
    ''' value as "9", and any other text returns 0.
    ''' </summary>
    Private Function GetFKAnoPeloAnoSige(ByVal AnoSige As String) As Integer
        Select Case Trim(AnoSige)
            Case "0"
                Return Anos.Infantario
            Case "1"
                Return Anos.Primeiro
            Case "2"
                Return Anos.Segundo
            Case "3"
                Return Anos.Terceiro
            Case "4"
                Return Anos.Quarto
            Case "5"
                Return Anos.Quinto
            Case "6"
                Return Anos.Sexto
            Case "7"
                Return Anos.Setimo
            Case "8"
                Return Anos.Oitavo
            Case "9"
                Return Anos.Nono
            Case "91"
                Return Anos.Nono
            Case "10"
                Return Anos.Decimo
            Case "11"
                Return Anos.Decimo_Primeiro
            Case "12"
                Return Anos.Decimo_Segundo
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Resolves a SASE tier in three steps. The Sige tier is mapped to a SASE tier name through
    ''' EscaloesSaseSige for the school year. The year is mapped to its education level.
    ''' DaIdEscalaoPeloTipo_Nivel then returns the ID. A Sige tier of 0, a missing mapping or an
    ''' unknown year each return 0 early.
    ''' </summary>
    Private Function GetFKEscalaoPeloAnoEscalaoSIGE(ByVal IDEscola As Integer, ByVal FKAno As Integer, ByVal FKEscalaoSige As Integer, ByVal AnoLetivo As Integer) As Integer
        If FKEscalaoSige = 0 Then
            Return 0
        End If
        Dim sSQL As String = ""
        Dim EscalaoSaseNome As String = ""
        Dim U As New TalroZo.GLOBAL_.UtilService
        Dim EscServ As New EscaloesService
        Dim DS As DataSet

        'buscar escalaoSase para a tabela de equivalencias pegando no Fk_EscalaoSige
        DS = DB.Select(EscaloesSaseSige.Columns.EscalaoSase).From(EscaloesSaseSige.Schema).Where(EscaloesSaseSige.Columns.AnoLectivo).IsEqualTo(AnoLetivo) _
                                      .And(EscaloesSaseSige.Columns.FK_EscalaoSige).IsEqualTo(FKEscalaoSige).ExecuteDataSet

        If DS.Tables(0).Rows.Count <> 0 Then
            ' When several equivalence rows exist for the year and Sige tier, the first returned
            ' row decides the name.
            EscalaoSaseNome = U.TryGetValue(DS.Tables(0).Rows(0)(0), "")
        End If
        If EscalaoSaseNome = "" Then
            Return 0
        End If
        'o nivel ensino ja tenho, carrego o ano
        Dim NAno As New DALIDENT.NomeAnoEscolar(FKAno)
        If NAno.IsNew Then
            Return 0
        End If
        Dim FKNivelEnsino As Integer = NAno.Fk_NivelEnsino
        'METODO ABAIXO FAZ INSERT CASO NAO EXISTA PARA DETERMINADO ANO O ESCALAO
        Return EscServ.DaIdEscalaoPeloTipo_Nivel(IDEscola, AnoLetivo, EscalaoSaseNome, FKNivelEnsino)

    End Function

    ''' <summary>
    ''' Returns True when the product ID exists in Sige, is not deleted and has a Familia row
    ''' through the inner join. The selected columns matter only for the row count.
    ''' </summary>
    Public Function VerificaProdutoSincronizado(ByVal idprodutooutroprograma As Integer) As Boolean
        Dim sSQL As String = ""
        'lista todos os produtos defenidos no inovar para ser importados para o sigeprogram
        sSQL = "SELECT Produto.ProdutoID, Produto.Codigo, Produto.Designação, Familia.Designação AS Setor, Produto.PreçoCompra, Produto.Preço, Produto.SubsidiadoValor,Produto.Stock, Familia.ValorIVA "
        sSQL &= "FROM Produto INNER JOIN Familia ON Produto.FamiliaID = Familia.FamiliaID "
        sSQL &= "WHERE (Produto.Deleted = 0) "
        sSQL &= "AND Produto.ProdutoID = @idprodutooutroprograma "

        Dim DT As DataTable = SQL.Q(SubsonicProviderHelpers.Sige, sSQL, SQL.Parameter(Of Integer)("idprodutooutroprograma", idprodutooutroprograma))
        Return DT.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Lists the non-deleted Sige products with a family as DTOs to import. Each product's sector
    ''' is taken from its family name and its IVA key from its family's rate. Products with a blank
    ''' name are left out.
    ''' </summary>
    Public Function GetListaProdutosSige2() As List(Of DTOProduto)
        Dim LProdutos As New List(Of DTOProduto)
        Dim U As New TalroZo.GLOBAL_.UtilService
        Dim sSQL As String = ""
        Dim DT As New DataTable
        'carrega dicionario com as percentagens de iva
        Dim DicIva As New Dictionary(Of Double, Integer)
        ' The local IVA table is loaded once into a dictionary keyed by rate. When two rows share
        ' a rate, the first PK is kept.
        DT = DB.Select(Iva.Columns.PK_Iva, Iva.Columns.IvaX).From(Iva.Schema).ExecuteDataSet.Tables(0)
        For Each row As DataRow In DT.Rows
            Dim TaxaIva As Double = U.TryGetValue(Of Double)(row("Iva"), 0)
            If Not (DicIva.ContainsKey(TaxaIva)) Then
                DicIva.Add(TaxaIva, U.TryGetValue(row("PK_Iva"), 0))
            End If
        Next
        '-------------------------------------------------------------------------------------------------
        'lista todos os produtos defenidos no inovar para ser importados para o sigeprogram
        sSQL = "SELECT Produto.ProdutoID, Produto.Codigo, Produto.Designação, Familia.Designação AS Setor, Produto.PreçoCompra, Produto.Preço, Produto.SubsidiadoValor,Produto.Stock, Familia.ValorIVA "
        sSQL &= "FROM Produto INNER JOIN Familia ON Produto.FamiliaID = Familia.FamiliaID "
        sSQL &= "WHERE (Produto.Deleted = 0) "
        sSQL &= "ORDER BY Produto.Designação"
        DT = SQL.Q(SubsonicProviderHelpers.Sige, sSQL, SQL.EmptyParam)
        For Each r As DataRow In DT.Rows
            Dim Setor As String = U.TryGetValue(Of String)(r("Setor"), "")
            Dim FK_Sector As Integer = 0
            Dim FK_Bufete As Boolean = False
            Dim FK_Papelaria As Boolean = False
            Dim FK_Refeitorio As Boolean = False
            Dim FK_Transportes As Boolean = False
            Dim FK_Auxilio As Boolean = False
            Dim FK_Leite As Boolean = False
            Dim FK_Seguros As Boolean = False
            ' Select Case True takes the first matching branch in order. For example, a family
            ' named "Papelaria e Bufete" becomes Bufete, because BUFETE is tested before
            ' PAPELARIA. A family that matches no branch gets sector 0 and all flags False.
            Select Case True
                Case UCase(Setor).Contains("AUXILIOS"), UCase(Setor).Contains("AUXÍLIOS")
                    FK_Auxilio = True
                    FK_Sector = ProgramaSetorProduto.Auxilio
                Case UCase(Setor).Contains("BUFETE")
                    FK_Bufete = True
                    FK_Sector = ProgramaSetorProduto.Bufete
                Case UCase(Setor).Contains("PAPELARIA")
                    FK_Papelaria = True
                    FK_Sector = ProgramaSetorProduto.Papelaria
                Case UCase(Setor).Contains("REFEITÓRIO"), UCase(Setor).Contains("REFEITORIO")
                    FK_Refeitorio = True
                    FK_Sector = ProgramaSetorProduto.Refeitorio
                Case UCase(Setor).Contains("SEGUROS")
                    FK_Seguros = True
                    FK_Sector = ProgramaSetorProduto.Seguros
                Case UCase(Setor).Contains("TRANSPORTES")
                    FK_Transportes = True
                    FK_Sector = ProgramaSetorProduto.Transporte
                Case UCase(Setor).Contains("LEITE")
                    FK_Leite = True
                    FK_Sector = ProgramaSetorProduto.Leite
            End Select


            Dim ValorIVA As Double = U.TryGetValue(Of Double)(r("ValorIVA"), 0)
            Dim IvaID As Integer = 0
            ' The family's rate must equal a local rate exactly as a Double. A rate missing from
            ' the local table gives IVA ID 0.
            If DicIva.ContainsKey(ValorIVA) Then
                IvaID = DicIva.Item(ValorIVA)
            End If
            Dim Descricao As String = U.TryGetValue(Of String)(r("Designação"), "")
            Dim Codigo As String = U.TryGetValue(Of String)(r("Codigo"), "")
            Dim PrecoCompra As Double = U.TryGetValue(Of Double)(r("PreçoCompra"), 0)
            Dim Preco As Double = U.TryGetValue(Of Double)(r("Preço"), 0)
            Dim Subsidiado As Double = U.TryGetValue(Of Double)(r("SubsidiadoValor"), 0)
            Dim Stock As Double = U.TryGetValue(Of Double)(r("Stock"), 0)

            If Trim(Descricao) <> "" Then
                ' The local ID is 0, which marks a new product, and the Sige ProdutoID is passed
                ' as the link to the external product.
                LProdutos.Add(New DTOProduto(0, CInt(r("ProdutoID")), Codigo, Descricao, True, FK_Sector, FK_Bufete, FK_Papelaria, FK_Refeitorio, FK_Leite, _
                                                   FK_Auxilio, True, PrecoCompra, Preco, Subsidiado, 0, IvaID, 0, 0, Stock, Nothing, Nothing, Nothing, FK_Seguros, FK_Transportes, ""))

            End If
        Next
        Return LProdutos
    End Function
    ''' <summary>
    ''' Links school products that are not yet linked (FK_ProdutoOutroPrograma = 0) to Sige products
    ''' by name, ignoring case. The first matching Sige product's FK_Produto is stored. Local
    ''' products with the same name all get that same match, and products with no match stay
    ''' unlinked.
    ''' </summary>
    Public Sub SincronizeProdutosSige2(ByVal IDEscola As Integer, ByVal ListaProdSige2 As List(Of DTOProduto))
        Dim U As New TalroZo.GLOBAL_.UtilService
        'ligação entre o produto do programa e produtoIDSige2
        '--------------------------------------------------------------------------------
        'obtém todos os produtos da escola
        Dim DSProdutos As DataSet = DB.Select(Produto.Columns.PK_Produto, Produto.Columns.NomeProduto) _
                                    .From(Produto.Schema).Where(Produto.Columns.FK_ProdutoOutroPrograma).IsEqualTo(0).And(Produto.Columns.FK_Escola).IsEqualTo(IDEscola).ExecuteDataSet
        For Each rw As DataRow In DSProdutos.Tables(0).Rows
            Dim NomeProd As String = U.TryGetValue(Of String)(rw("NomeProduto"), "")
            Dim L As List(Of DTOProduto) = ListaProdSige2.Where(Function(x) UCase(x.Nome_Produto) = UCase(NomeProd)).ToList
            If Not L Is Nothing Then
                If L.Count <> 0 Then
                    'existe o produto
                    Dim oProduto As DALSASE.Produto = New DALSASE.Produto(CInt(rw("PK_Produto")))
                    If Not oProduto.IsNew Then
                        oProduto.FK_ProdutoOutroPrograma = L(0).FK_Produto
                        oProduto.Save()
                    End If

                End If
            End If
        Next rw

    End Sub
    ''' <summary>
    ''' Replaces the imported sales exits of one product in one warehouse for a date range with
    ''' daily totals read from Sige receipts. Nothing happens when the product is not linked,
    ''' belongs to the canteen sector, or when IDArmazem is not the product's first warehouse.
    ''' </summary>
    Public Sub SincronizeSaidaProdutoSige2(ByVal IDProdutoInovar As Integer, ByVal IDArmazem As Integer, ByVal DataInicio As Date, ByVal DataFim As Date)
        Dim sSQL As String = ""
        Dim U As New TalroZo.GLOBAL_.UtilService
        Dim ArmServ As New ArmazensService
        Dim IDProdutoSige2 As Integer = 0
        Dim IDSectorProduto As Integer = 0
        Dim IDAgrupProdutoConfig As Integer = 0
        'PRESUPOE QUE UM PRODUTO SO TEM UM CONFIG. PARA DETERMINADO SETOR
        Dim DTPRODFIX As DataTable = DB.Select(Produto.Columns.FK_ProdutoOutroPrograma, ProdutoConfiguracao.Columns.PK_ProdutoConfiguracao, ProdutoConfiguracao.Columns.FK_Sector).From(Produto.Schema) _
                                     .InnerJoin(ProdutoConfiguracao.FK_ProdutoColumn, Produto.PK_ProdutoColumn).Where(Produto.Columns.PK_Produto).IsEqualTo(IDProdutoInovar) _
                                     .ExecuteDataSet.Tables(0)
        ' When the join returns several configuration rows, each one overwrites the previous, so
        ' the last row's values are used.
        For Each Row As DataRow In DTPRODFIX.Rows
            IDProdutoSige2 = U.TryGetValue(Row("FK_ProdutoOutroPrograma"), 0)
            IDSectorProduto = U.TryGetValue(Row("FK_Sector"), 0)
            IDAgrupProdutoConfig = U.TryGetValue(Row("PK_ProdutoConfiguracao"), 0)
        Next
        'se o produto não estiver sincronizado então não continua
        If IDProdutoSige2 = 0 Then
            Return
        End If
        'se o produto for refeitorio não continua porque no sige2 refeitorio é importado um a um pela cantina 
        If IDSectorProduto = ProgramaSetorProduto.Refeitorio Then
            Return
        End If
        'obtenho primeiro armazem do produto
        Dim IDFirstArmazemProduto As Integer = ArmServ.GetFirstArmazemProduto(IDProdutoInovar, IDSectorProduto)
        ' Exits are imported only for the product's first warehouse. A call for any other
        ' warehouse returns before anything is deleted.
        If IDFirstArmazemProduto = 0 Or IDFirstArmazemProduto <> IDArmazem Then
            Return
        End If
        'Seleciona as vendas do produto no Sige2 para sincronizar
        sSQL = "SELECT LinhaProduto.ProdutoID AS IDProduto, Recibo.Data, SUM(LinhaProduto.Qtd) AS SaidasQT, SUM(LinhaProduto.Qtd * Produto.Preço) AS ValorRecibo, Produto.Stock "
        sSQL &= "FROM Recibo INNER JOIN LinhaProduto ON Recibo.ReciboID = LinhaProduto.ReciboID INNER JOIN Produto ON LinhaProduto.ProdutoID = Produto.ProdutoID "
        sSQL &= "WHERE (Recibo.Data >= CONVERT(DATETIME, @DataInicio, 105) AND Recibo.Data < CONVERT(DATETIME, @DataFim, 105)) AND (LinhaProduto.ProdutoID = @FKProdutoSige) "
        sSQL &= "GROUP BY LinhaProduto.ProdutoID, Recibo.Data, Produto.Stock "
        sSQL &= "ORDER BY Recibo.Data"
        ' The sales window covers whole days. For 01-03 to 31-03 the query reads receipts from
        ' 01-03 up to, but not including, 01-04.
        Dim DT As DataTable = SQL.Q(SubsonicProviderHelpers.Sige, sSQL, SQL.Parameter(Of Date)("DataInicio", DataInicio.Date), _
                                    SQL.Parameter(Of Date)("DataFim", DateAdd(DateInterval.Day, 1, DataFim).Date), _
                                    SQL.Parameter(Of Integer)("FKProdutoSige", IDProdutoSige2))
        'copiar os movimentos obtidos para o programa
        '----------------------------------------------------------------------------------------------
        'DICIONARIO COM A DATA COMO chave E A STRING QTD##VALOR como valor
        Dim LogMovimentos As New Dictionary(Of String, String)
        ' Rows are grouped by Recibo.Data, so the same calendar day can appear more than once.
        ' These rows are summed under one day key. For example, "3##7.5" followed by quantity 2
        ' and value 5 becomes "5##12.5".
        For Each row As DataRow In DT.Rows
            Dim Data As String = U.TryGetValue(Of String)(row("Data"), "")
            Dim SaidasQTD As Double = Math.Round(U.TryGetValue(Of Double)(row("SaidasQT"), 0), 2)
            Dim SaidasValor As Double = Math.Round(U.TryGetValue(Of Double)(row("ValorRecibo"), 0), 2)
            Dim StockAtual As Double = U.TryGetValue(Of Double)(row("Stock"), 0)
            If Trim(Data) = "" Then
                Continue For
            End If
            ' The key is the date as zero-padded dd-mm-yyyy. It is parsed back with CDateMinha
            ' when the exit is created.
            Dim StrKey As String = MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(TalroZo.GLOBAL_.UtilService.CDateMinha(Data))
            If LogMovimentos.ContainsKey(StrKey) = False Then
                LogMovimentos.Add(StrKey, SaidasQTD & "##" & SaidasValor)
            Else
                'Obtem o valor se já existir no Dic para outro mov
                Dim _oAccaoPrecoSaida As String() = Split(LogMovimentos(StrKey), "##")
                Dim _SaidaQtAcumulada As Double = CDbl(_oAccaoPrecoSaida(0)) + SaidasQTD
                Dim _SaidaValorAcumulado As Double = CDbl(_oAccaoPrecoSaida(1)) + SaidasValor
                LogMovimentos(StrKey) = _SaidaQtAcumulada & "##" & _SaidaValorAcumulado
            End If

        Next
        'ELIMINA REGISTOS DE SAIDAS ASSOCIADAS A MOVIMENTOS DO SIGE
        sSQL = "DELETE FROM " & Tables.ProdutoSaida & " "
        ' Only imported exits (FK_MovimentoProgramaExterno other than 0) that are not manual, for
        ' this configuration and warehouse, are deleted. Manual exits and exits from other
        ' warehouses are kept. Here the range uses BETWEEN with DataInicio and DataFim as given.
        sSQL &= "WHERE (" & ProdutoSaida.Columns.FK_ProdutoConfiguracao & " = @PKProdutoConfiguracao ) AND "
        sSQL &= "(" & ProdutoSaida.Columns.FK_MovimentoProgramaExterno & " <> 0) AND "
        sSQL &= "(" & ProdutoSaida.Columns.FK_Armazem & " = @IDArmazem ) AND "
        sSQL &= "(" & ProdutoSaida.Columns.DataSaida & " BETWEEN CONVERT(datetime, @DataInicio , 105) AND CONVERT(datetime, @DataFim , 105)) AND "
        sSQL &= "(" & ProdutoSaida.Columns.SaidaManual & " = 0) "
        ' The delete runs on the Sase connection, while the sales query above runs on the Sige
        ' connection.
        SQL.X(SubsonicProviderHelpers.Sase, sSQL, SQL.Parameter(Of Integer)("PKProdutoConfiguracao", IDAgrupProdutoConfig), SQL.Parameter(Of Integer)("IDArmazem", IDArmazem), SQL.Parameter(Of Date)("DataInicio", DataInicio), _
                           SQL.Parameter(Of Date)("DataFim", DataFim))
        'passa os movimentos para registos de saidas dos respetivos produtos
        '-----------------------------------------------------------------------
        'CRIA UM OBJECTO PRODUTO SAIDA PASSANDO A ACÇÃO (SAIDA)
        For Each KeyStrDate As String In LogMovimentos.Keys
            Dim Total As String() = Split(LogMovimentos(KeyStrDate), "##")
            Dim _SaidastQT As Double = CDbl(Total(0))
            Dim _TotalSaida As Double = CDbl(Total(1))
            Dim oProdSaida As New DALSASE.ProdutoSaida(0)
            ' Every exit is tagged with the year of DataInicio, so in a range that crosses a year
            ' boundary the later days also carry the start year.
            oProdSaida.AnoEconomico = DataInicio.Year
            oProdSaida.FK_ProdutoConfiguracao = IDAgrupProdutoConfig
            oProdSaida.FK_Fornecedor = 0
            oProdSaida.FK_TipoSaida = ProgramaTipoSaidaProduto.ConsumoMovimento
            oProdSaida.FK_Armazem = IDFirstArmazemProduto
            oProdSaida.StockAtual = 0
            oProdSaida.QuantidadeSaida = Math.Round(_SaidastQT, 2)
            oProdSaida.DataSaida = TalroZo.GLOBAL_.UtilService.CDateMinha(KeyStrDate)
            ' Storing the Sige product ID makes this field nonzero, which is how the delete above
            ' recognises imported exits on the next run.
            oProdSaida.FK_MovimentoProgramaExterno = IDProdutoSige2
            oProdSaida.ValorTotalSaida = Math.Round(_TotalSaida, 2)
            oProdSaida.SaidaManual = False
            oProdSaida.Save()
        Next
    End Sub

End Class
End Namespace
