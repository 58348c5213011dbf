' Reads, saves and soft-deletes a staff member's performance evaluations, their escalão
' mobilizations and observed lessons, and lists the staff records that share one user. Reads query
' the Pessoal database, keep only rows without a deletion mark, and turn dates that fall in 1900
' or earlier into empty strings or leave them as dates. Saves write the DTOs back through the
' InovarDal record classes, saving each parent before its children so that the children can take
' the parent's key. Deleting an evaluation or an observed lesson first writes a change-log line
' through SaveAlteracaoIdentificacao and then stamps DeletedOn/DeletedBy instead of removing the
' row.
Imports TalroZo.DALDTOs
Imports TalroZo.InovarAvaliacoesRef
Imports TalroZo.GLOBAL_.UtilService
Imports System.Data.SqlClient
Imports TalroZo.MilaLia_Utilizadores
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.WebApp

Namespace Pessoal
Partial Public Class PessoalServiceNew

    ''' <summary>
    ''' Returns the non-deleted staff records that point to the same user as FKPessoal and also
    ''' share its CF value. An empty list comes back when FKPessoal is not positive, or when the
    ''' loaded record lacks a positive CF or user key.
    ''' </summary>
    Public Function GetUtilizador_D_ND_DoFKUtilizador(FKPessoal As Integer) As List(Of DALDTOs.DTOLeFuncionario.DTOPessoalDoUtilizador)
        Dim Res As New List(Of DALDTOs.DTOLeFuncionario.DTOPessoalDoUtilizador)

        If FKPessoal <= 0 Then Return Res
        Dim currentPessoaLog As New InovarDal.DALPESSOAL.Pessoal(FKPessoal)

        If Not currentPessoaLog.CfHasValue OrElse currentPessoaLog.Cf <= 0 Then Return Res
        If Not currentPessoaLog.Fk_TabelaUtilizadoresHasValue OrElse currentPessoaLog.Fk_TabelaUtilizadores <= 0 Then Return Res


        Dim SQL As String
        SQL = "SELECT " + InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName + ", " + InovarDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName +
              ", " + InovarDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName + ", " + InovarDal.DALPESSOAL.Pessoal.CfColumn.QualifiedName + ", "
        SQL = SQL + InovarDal.DALPESSOAL.Pessoal.DataCessacaoFuncaoColumn.QualifiedName + "," + InovarDal.DALPESSOAL.Pessoal.ActivoColumn.QualifiedName + "," +
              InovarDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName + " "
        SQL = SQL + "FROM " + InovarDal.DALPESSOAL.Tables.Pessoal + " "
        SQL = SQL + "WHERE (" & InovarDal.DALPESSOAL.Pessoal.Fk_TabelaUtilizadoresColumn.QualifiedName & " = @Fk_TabelaUtilizadores) AND (ISNULL(" + InovarDal.DALPESSOAL.Pessoal.DeletedColumn.QualifiedName + ",0) = 0) "
        ' With ascending order, SQL Server puts NULL cessation dates first, so records still in
        ' office come before ended ones. Ties are broken by the newest creation date.
        SQL = SQL + "ORDER BY " + InovarDal.DALPESSOAL.Pessoal.DataCessacaoFuncaoColumn.QualifiedName + " ASC, " + InovarDal.DALPESSOAL.Pessoal.CreatedOnColumn.QualifiedName + " DESC "

        Dim TabP As DataTable = MilaLia.Core.SQL.Q(BdItem.Pessoal, SQL, MilaLia.Core.SQL.Parameter("Fk_TabelaUtilizadores", currentPessoaLog.Fk_TabelaUtilizadores))

        For Each R As DataRow In TabP.Rows
            Dim Cf As String = R.Try("CF", "0")
            ' CF is compared as text, so the record's integer Cf is converted with CStr. For
            ' example, Cf 3 keeps only rows whose CF reads "3". A row with no CF takes the "0"
            ' fallback and is dropped, because Cf is already known to be positive.
            If Cf <> CStr(currentPessoaLog.Cf) Then Continue For
            Dim DataCessacaoFuncao As String = ""
            ' 1900-01-01 is the fallback for a missing date, so any year of 1900 or earlier is
            ' shown as an empty cessation date rather than a real one.
            Dim DataC As Date = R.Try("DataCessacaoFuncao", New Date(1900, 1, 1)).Date
            If DataC.Year > 1900 Then DataCessacaoFuncao = DataC.Date.To_ddmmyyyy_ZeroPadded()
            Res.Add(New DALDTOs.DTOLeFuncionario.DTOPessoalDoUtilizador(R.Try("PK_Pessoal", 0), R.Try("NumProc", 0), R.Try("Nome", ""),
                                                                        DataCessacaoFuncao, R.Try("Activo", 0) <> 0, R.Try("Docente", "")))
        Next

        Return Res
    End Function

    ''' <summary>
    ''' Loads every non-deleted evaluation of FKPessoal, newest school year first and newest
    ''' evaluation date within each year. Each evaluation carries its code description and its
    ''' non-deleted escalão mobilizations. Attachments are returned as empty placeholders with key
    ''' -1.
    ''' </summary>
    Public Function GetPessoalAvaliacaoDesempenho(FKPessoal As Integer) As List(Of DALDTOs.DTOPessoalAvalDesempenho)
        Dim Res As New List(Of DALDTOs.DTOPessoalAvalDesempenho)
        ' The pairs are (code, description) and are used to turn CodAvaliacao into readable text.
        ' A code with no match shows "--".
        Dim Ts As List(Of Tuple(Of String, String)) = (New TabelasGeraisService).GetTiposAvaliacaoDesempenho

        Dim SQL As String
        SQL = "SELECT * FROM " + InovarDal.DALPESSOAL.Tables.PessoalAvaliacaoDesempenho + " "
        SQL = SQL + "WHERE (" + InovarDal.DALPESSOAL.PessoalAvaliacaoDesempenho.Fk_PessoalColumn.QualifiedName + " = @FKPessoal) AND (" +
              InovarDal.DALPESSOAL.PessoalAvaliacaoDesempenho.DeletedOnColumn.QualifiedName + " IS NULL) "
        SQL = SQL + "ORDER BY " + InovarDal.DALPESSOAL.PessoalAvaliacaoDesempenho.AnoLetivoColumn.QualifiedName + " DESC, " + InovarDal.DALPESSOAL.PessoalAvaliacaoDesempenho.DataAvaliacaoColumn.QualifiedName & " DESC "

        Dim Tab As DataTable = MilaLia.Core.SQL.Q(BdItem.Pessoal, SQL, MilaLia.Core.SQL.Parameter("FKPessoal", FKPessoal))
        Dim TabEsc As New DataTable

        Dim ll As List(Of Integer) = New List(Of Integer)
        ' The mobilization table is queried only when evaluations exist, with one IN list built
        ' from all their keys. This gives one query for every evaluation instead of one per
        ' evaluation.
        If Tab.Rows.Count > 0 Then
            ll = Tab.ColumnAsList("PK_PessoalAvalDesempenho")

            SQL = "SELECT * FROM PessoalAvalDesempenhoMobilizaEsc "
            SQL = SQL + "WHERE (" + InovarDal.DALPESSOAL.PessoalAvalDesempenhoMobilizaEsc.Fk_PessoalAvalDesempenhoColumn.QualifiedName + " IN " + GLOBAL_.UtilService.BuildIN(ll, "") + ") AND (" +
                  InovarDal.DALPESSOAL.PessoalAvalDesempenhoMobilizaEsc.DeletedOnColumn.QualifiedName + " IS NULL) "

            TabEsc = MilaLia.Core.SQL.Q(BdItem.Pessoal, SQL, MilaLia.Core.SQL.EmptyParam)
        End If

        For Each R As DataRow In Tab.Rows()

            Dim CodAvaliacao As String = R.Try("CodAvaliacao", "")
            Dim CodAvalDesc As String = "--"
            Dim CodAvalTup As Tuple(Of String, String) = Ts.FirstOrDefault(Function(x) x.Item1 = CodAvaliacao)
            If CodAvalTup IsNot Nothing Then CodAvalDesc = CodAvalTup.Item2

            ' The -1 key with Nothing content matches the guard in SavePessoalAvaliacaoDesempenho,
            ' so saving these DTOs back unchanged writes no attachment row.
            Dim AnexoAvalDesemp As New DALDTOs.DTOPessoalAvalDesempAnexo(-1, "", Nothing)
            Dim DataPlanoFormacao As String = ""
            Dim DateAux As Date = R.Try("DataPlanoFormacao", New Date(1900, 1, 1)).Date
            If DateAux.Year > 1900 Then DataPlanoFormacao = DateAux.To_ddmmyyyy_ZeroPadded
            Dim PKPessoalAvalDesempenho As Integer = R.Try("PK_PessoalAvalDesempenho", 0)

            Dim EscalaoMobiliza As New List(Of DTOPessoalAvalDesempEscalaoMobiliza)
            ' Filters the prefetched mobilization rows in memory by parent key. When Tab has no
            ' rows, TabEsc stays a table without columns, but this loop never runs, so Select is
            ' never reached.
            Dim RowsE As DataRow() = TabEsc.Select("Fk_PessoalAvalDesempenho = " & PKPessoalAvalDesempenho & "")
            For Each RE As DataRow In RowsE
                Dim AnexoAvalDesE As New DALDTOs.DTOPessoalAvalDesempAnexo(-1, "", Nothing)
                EscalaoMobiliza.Add(New DTOPessoalAvalDesempEscalaoMobiliza(RE.Try("PK_PessoalAvalDesempenhoMobilizaEsc", 0),
                                                                       RE.Try("MobilizaEscalao", 0),
                                                                       RE.Try("DataMobilizacao", New Date(1900, 1, 1)).Date,
                                                                       AnexoAvalDesE,
                                                                       RE.Try("Observacoes", "")))
            Next


            Res.Add(New DALDTOs.DTOPessoalAvalDesempenho(PKPessoalAvalDesempenho,
                                             R.Try("AnoLetivo", 0),
                                             R.Try("DataAvaliacao", New Date(1900, 1, 1)).Date,
                                         CodAvaliacao,
                                         CodAvalDesc,
                                         R.Try("AvaliacaoQuantitativa", 0.0),
                                         R.Try("EscalaoAtual", "0"),
                                         EscalaoMobiliza,
                                         AnexoAvalDesemp,
                                         DataPlanoFormacao))
        Next
        Return Res
    End Function

    ''' <summary>
    ''' Returns the non-deleted observed lessons of FKPessoal, newest observation first. Only a key
    ''' of exactly 0 short-circuits to an empty list.
    ''' </summary>
    Public Function GetPessoalAvaliacaoDesempAulasOBS(FKPessoal As Integer) As List(Of DALDTOs.DTOPessoalAvalDesempAulasObs)
        Dim Res As New List(Of DALDTOs.DTOPessoalAvalDesempAulasObs)
        If FKPessoal = 0 Then Return Res

        Dim SQL As String
        SQL = "SELECT * FROM " + InovarDal.DALPESSOAL.Tables.PessoalAulasObservada + " "
        SQL = SQL + "WHERE (" + InovarDal.DALPESSOAL.PessoalAulasObservada.Fk_PessoalColumn.QualifiedName + " = @FKPessoal) AND (" +
              InovarDal.DALPESSOAL.PessoalAulasObservada.DeletedOnColumn.QualifiedName & " IS NULL) "
        SQL = SQL + "ORDER BY " + InovarDal.DALPESSOAL.PessoalAulasObservada.DataObservacaoColumn.QualifiedName & " DESC "

        Dim Tab As DataTable = MilaLia.Core.SQL.Q(BdItem.Pessoal, SQL, MilaLia.Core.SQL.Parameter("FKPessoal", FKPessoal))

        For Each R As DataRow In Tab.Rows()
            Dim AnexoAvalDesemp As New DALDTOs.DTOPessoalAvalDesempAulasObsAnexo(-1, "", Nothing)
            Dim DataDisp As String = ""
            ' The dispensation date becomes dd/mm/yyyy only when its year is after 1900, otherwise
            ' it is "". SavePessoalAulasObservadas reads "" back as no date.
            If R.Try("DataDaDispensa", New Date(1900, 1, 1)).Year > 1900 Then DataDisp = R.Try("DataDaDispensa", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded()

            Res.Add(New DALDTOs.DTOPessoalAvalDesempAulasObs(R.Try("PK_PessoalAulasObservada", 0),
                                             R.Try("DataObservacao", New Date(1900, 1, 1)).Date,
                                                       R.Try("EscalaoObservacao", 0),
                                             R.Try("DispensadoObservacao", False),
                                             R.Try("MobilizaEscalaoObservacao", 0),
                                             R.Try("OutrasObservacoes", ""),
                                             AnexoAvalDesemp,
                                                       DataDisp))
        Next

        Return Res
    End Function

    ''' <summary>
    ''' Inserts or updates each evaluation in L for FKPessoal, and then its attachment and
    ''' mobilizations. The record class is built from the DTO key, so a key of 0 gives a new
    ''' evaluation. UtilizadorLOG is passed to every Save.
    ''' </summary>
    Public Sub SavePessoalAvaliacaoDesempenho(L As List(Of DALDTOs.DTOPessoalAvalDesempenho), FKPessoal As Integer, UtilizadorLOG As String)
        For Each Avaliacao In L
            Dim currentAvaliacaoR As New InovarDal.DALPESSOAL.PessoalAvaliacaoDesempenho(Avaliacao._PKPessoalAvalDesempenho)
            currentAvaliacaoR.Fk_Pessoal = FKPessoal
            currentAvaliacaoR.AnoLetivo = Avaliacao._AnoLetivo
            currentAvaliacaoR.DataAvaliacao = Avaliacao._DataAvaliacao.Date
            currentAvaliacaoR.CodAvaliacao = Avaliacao._CodAvaliacao
            currentAvaliacaoR.EscalaoAtual = Avaliacao._EscalaoAtual
            currentAvaliacaoR.AvaliacaoQuantitativa = Avaliacao._AvaliacaoQuantitativa
            ' A plan-of-training string shorter than 8 characters after trimming clears the date.
            ' "01/02/2020" (10 characters) is parsed by CDateMinha, while "" or "--" leaves the
            ' column without a value.
            If Trim(Avaliacao._DataPlanoFormacao).Length >= 8 Then
                currentAvaliacaoR.DataPlanoFormacao = GLOBAL_.UtilService.CDateMinha(Avaliacao._DataPlanoFormacao).Date
            Else
                currentAvaliacaoR.DataPlanoFormacaoHasValue = False
            End If
            ' The evaluation must be saved before its children, because the attachment and
            ' mobilization rows below read currentAvaliacaoR.Pk_PessoalAvalDesempenho after this
            ' call.
            currentAvaliacaoR.Save(UtilizadorLOG)

            'Anexo
            Dim currentAnexoAvalDesempenho As DTOPessoalAvalDesempAnexo = Avaliacao._Anexo
            If currentAnexoAvalDesempenho IsNot Nothing Then
                ' An attachment is written only when its key is not negative and it has file
                ' content. This skips the -1/Nothing placeholders that the read methods build.
                If currentAnexoAvalDesempenho._PKAnexo >= 0 Then
                    If currentAnexoAvalDesempenho._Anexo IsNot Nothing Then
                        Dim currentAnexoAR As New InovarDal.DALIMAGENS.Pessoal_AvaliacaoDesempenho(currentAnexoAvalDesempenho._PKAnexo)
                        currentAnexoAR.Fk_AvaliacaoDesempenho = currentAvaliacaoR.Pk_PessoalAvalDesempenho
                        currentAnexoAR.NomeFicheiro = currentAnexoAvalDesempenho._NomeFicheiro
                        currentAnexoAR.Ficheiro = currentAnexoAvalDesempenho._Anexo
                        currentAnexoAR.Save(UtilizadorLOG)
                    End If
                End If
            End If
            ' Each mobilization is saved and then linked to the evaluation through its foreign
            ' key. A DTO key of 0 adds a new row. No existing mobilization is removed here,
            ' because removal goes through DeletePessoalAvalDesempMobiliEscalao.
            For Each mEsc In Avaliacao._MobilizaEscalao
                Dim currentEscalaoR As New InovarDal.DALPESSOAL.PessoalAvalDesempenhoMobilizaEsc(mEsc._PKPessoalAvalDesemEscMobi)
                currentEscalaoR.Fk_PessoalAvalDesempenho = currentAvaliacaoR.Pk_PessoalAvalDesempenho
                currentEscalaoR.MobilizaEscalao = mEsc._EscalaoMobiliza
                currentEscalaoR.DataMobilizacao = mEsc._DataEscalaoMobiliza.Date
                currentEscalaoR.Observacoes = mEsc.Observacoes
                currentEscalaoR.Save(UtilizadorLOG)


                Dim currentAnexoAvalDes As DTOPessoalAvalDesempAnexo = mEsc._Anexo
                If currentAnexoAvalDes IsNot Nothing Then
                    If currentAnexoAvalDes._PKAnexo >= 0 Then
                        If currentAnexoAvalDes._Anexo IsNot Nothing Then
                            Dim currentAnexoAR As New InovarDal.DALIMAGENS.Pessoal_AvaliacaoDesempenho(currentAnexoAvalDes._PKAnexo)
                            ' The attachment of a mobilization is tied to the mobilization row.
                            ' Its evaluation foreign key is set to 0 so that the same image table
                            ' row points to only one parent.
                            currentAnexoAR.Fk_AvaliacaoDesempenho = 0
                            currentAnexoAR.Fk_PessoalAvalDesempMobilizaEsc = currentEscalaoR.Pk_PessoalAvalDesempenhoMobilizaEsc
                            currentAnexoAR.NomeFicheiro = currentAnexoAvalDes._NomeFicheiro
                            currentAnexoAR.Ficheiro = currentAnexoAvalDes._Anexo
                            currentAnexoAR.Save(UtilizadorLOG)

                        End If
                    End If
                End If
            Next

            'Quando cria uma avaliação, se o tempo de serviço do ano letivo da nova avaliação não tiver avaliação, preenche-a.
            'Tem esta exceção porque houve uma situação em que falhou a trigger que tinha para criar na alteração e o importador não criava.
            If Avaliacao._PKPessoalAvalDesempenho = 0 Then
                ' Runs only for evaluations that were new in this call. It looks up the
                ' service-time row of the same staff member and school year. Only the first
                ' returned row is considered.
                Dim S2 As String
                S2 = "SELECT " & InovarDal.DALPESSOAL.PessoalTempoServico.Pk_PessoalTempoServicoColumn.QualifiedName & ", " + InovarDal.DALPESSOAL.PessoalTempoServico.Fk_AvaliacaoColumn.QualifiedName + " "
                S2 = S2 + "FROM " + InovarDal.DALPESSOAL.Tables.PessoalTempoServico + " "
                S2 = S2 + "WHERE (" + InovarDal.DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName + " = @FKPessoal) AND (" + InovarDal.DALPESSOAL.PessoalTempoServico.AnoColumn.QualifiedName + " = @AnoLet) "

                Dim TabTS As DataTable = MilaLia.Core.SQL.Q(BdItem.Pessoal, S2, MilaLia.Core.SQL.Parameter("FKPessoal", FKPessoal), MilaLia.Core.SQL.Parameter("AnoLet", Avaliacao._AnoLetivo))
                If TabTS.Rows.Count > 0 Then
                    Dim PKTempoServ As Integer = TabTS.Rows(0).Try("Pk_PessoalTempoServico", 0)
                    Dim FKAval As Integer = TabTS.Rows(0).Try("Fk_Avaliacao", 0)
                    ' An existing Fk_Avaliacao is never overwritten. If
                    ' GetFKAvaliacao_Para_TempoServico also returns 0, nothing is saved.
                    If FKAval = 0 Then
                        FKAval = (New TabelasGeraisService).GetFKAvaliacao_Para_TempoServico(Avaliacao._CodAvaliacao, Avaliacao._AnoLetivo)
                        If FKAval <> 0 Then
                            Dim TR2 As New InovarDal.DALPESSOAL.PessoalTempoServico(PKTempoServ)
                            TR2.Fk_Avaliacao = FKAval
                            ' The user passed to Save gets a "P.A.-" prefix and is cut to 50
                            ' characters. For example, a 48-character user name keeps only its
                            ' first 45 characters after the prefix.
                            TR2.Save(Left("P.A.-" + UtilizadorLOG, 50))
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Soft-deletes one evaluation after logging its contents. The mobilization rows are read only
    ''' for the log text and keep their own DeletedOn. They drop out of
    ''' GetPessoalAvaliacaoDesempenho anyway, because that method looks them up only through
    ''' non-deleted evaluations.
    ''' </summary>
    Public Sub DeletePessoalAvaliacaoDesempenho(PKPessoalAvalDesempenho As Integer, UtilizadorLog As String)

        If PKPessoalAvalDesempenho = 0 Then Exit Sub

        Dim currentAvalDesR As New InovarDal.DALPESSOAL.PessoalAvaliacaoDesempenho(PKPessoalAvalDesempenho)
        ' A key that loads no existing row ends the call with no log entry and no change.
        If currentAvalDesR.IsNew Then Exit Sub

        Dim Ts As List(Of Tuple(Of String, String)) = (New TabelasGeraisService).GetTiposAvaliacaoDesempenho
        Dim CodAvalDesc As String = ""
        Dim CodAvalTup As Tuple(Of String, String) = Ts.FirstOrDefault(Function(x) x.Item1 = currentAvalDesR.CodAvaliacao)
        If CodAvalTup IsNot Nothing Then CodAvalDesc = CodAvalTup.Item2

        Dim SQL As String
        SQL = "SELECT * FROM PessoalAvalDesempenhoMobilizaEsc "
        SQL = SQL + "WHERE (" + InovarDal.DALPESSOAL.PessoalAvalDesempenhoMobilizaEsc.Fk_PessoalAvalDesempenhoColumn.QualifiedName & " = @PK) AND (" +
              InovarDal.DALPESSOAL.PessoalAvalDesempenhoMobilizaEsc.DeletedOnColumn.QualifiedName & " IS NULL) "
        Dim TabEsc As DataTable = MilaLia.Core.SQL.Q(BdItem.Pessoal, SQL, MilaLia.Core.SQL.Parameter("PK", PKPessoalAvalDesempenho))
        Dim EsC As String = ""
        For Each RE As DataRow In TabEsc.Rows
            ' Builds one "escalão (date); " segment for each active mobilization. A row missing
            ' its date shows the 1900 fallback formatted.
            EsC = EsC + RE.Try("MobilizaEscalao", "0") + " (" + RE.Try("DataMobilizacao", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded() + ")" & "; "
        Next

        ' The log text is cut to 255 characters, so a long mobilization list loses its tail rather
        ' than failing the call.
        Dim LogTxt As String = Left("Ano: " & currentAvalDesR.AnoLetivo & "; Avaliação: " & CodAvalDesc & "; Data: " & currentAvalDesR.DataAvaliacao.To_ddmmyyyy_ZeroPadded &
                                    "; Avaliação Quant.: " & currentAvalDesR.AvaliacaoQuantitativa & "; Escalão: " & currentAvalDesR.EscalaoAtual &
                                    "; Mobiliza: " & EsC + "", 255)
        ' The log is written before the deletion mark. If the later Save fails, the log entry
        ' still exists.
        Me.SaveAlteracaoIdentificacao(currentAvalDesR.Fk_Pessoal, "AVALIAÇÃO DESEMPENHO - Apagou", LogTxt, "--", UtilizadorLog)

        currentAvalDesR.DeletedOn = Date.Now
        currentAvalDesR.DeletedBy = UtilizadorLog
        currentAvalDesR.Save(UtilizadorLog)

    End Sub

    ''' <summary>
    ''' Soft-deletes one mobilization with a direct UPDATE. It uses the database server clock
    ''' (GETDATE) rather than Date.Now, and writes no change-log entry. An unknown PK simply updates
    ''' no rows.
    ''' </summary>
    Public Sub DeletePessoalAvalDesempMobiliEscalao(PK As Integer, UtilizadorLog As String)

        If PK = 0 Then Exit Sub

        Dim SQL As String
        SQL = "UPDATE PessoalAvalDesempenhoMobilizaEsc SET DeletedON = GETDATE(), DeletedBy = @DeleteBy " &
              "WHERE (PK_PessoalAvalDesempenhoMobilizaEsc = @PK) "
        MilaLia.Core.SQL.X(BdItem.Pessoal, SQL, MilaLia.Core.SQL.Parameter("DeleteBy", UtilizadorLog), MilaLia.Core.SQL.Parameter("PK", PK))

    End Sub

    ''' <summary>
    ''' Inserts or updates each observed lesson for FKPessoal and then its attachment. The lesson is
    ''' saved first because the attachment takes Pk_PessoalAulasObservada from it. A DTO key of 0
    ''' creates a new row.
    ''' </summary>
    Public Sub SavePessoalAulasObservadas(L As List(Of DTOPessoalAvalDesempAulasObs), FKPessoal As Integer, UtilizadorLOG As String)
        For Each L1 In L
            Dim currentAR As New InovarDal.DALPESSOAL.PessoalAulasObservada(L1._PKPessoalAulaOBS)
            currentAR.Fk_Pessoal = FKPessoal
            currentAR.DataObservacao = L1._DataObservacao.Date
            currentAR.EscalaoObservacao = L1._EscalaoObservacao
            currentAR.DispensadoObservacao = L1._DispensadoObservacao
            currentAR.MobilizaEscalaoObservacao = L1._MobilizaEscalaoObservacao
            currentAR.OutrasObservacoes = L1._OutrasObservacoes
            ' Only an exactly empty string clears the dispensation date. Any other text, including
            ' spaces, is handed to CDateMinha, which mirrors the "" that
            ' GetPessoalAvaliacaoDesempAulasOBS produces for a missing date.
            If L1._DataDispensado = "" Then
                currentAR.DataDaDispensaHasValue = False
            Else
                currentAR.DataDaDispensa = GLOBAL_.UtilService.CDateMinha(L1._DataDispensado).Date
            End If

            currentAR.Save(UtilizadorLOG)
            Dim currentAnexoAvalDes As DTOPessoalAvalDesempAulasObsAnexo = L1._AnexoAulas
            If currentAnexoAvalDes IsNot Nothing Then
                ' Same guard as for evaluation attachments: a negative key or missing file content
                ' means nothing is written.
                If currentAnexoAvalDes._PKAnexo >= 0 Then
                    If currentAnexoAvalDes._Anexo IsNot Nothing Then
                        Dim currentAnexoAR As New InovarDal.DALIMAGENS.Pessoal_AvaliacaoDesempAulasOB(currentAnexoAvalDes._PKAnexo)
                        currentAnexoAR.Fk_PessoalAulasObservadas = currentAR.Pk_PessoalAulasObservada
                        currentAnexoAR.NomeFicheiro = currentAnexoAvalDes._NomeFicheiro
                        currentAnexoAR.Ficheiro = currentAnexoAvalDes._Anexo
                        currentAnexoAR.Save(UtilizadorLOG)

                    End If
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Soft-deletes one observed lesson after logging its date, escalão, mobilization and
    ''' dispensation fields, with the log text cut to 255 characters. A zero key, or a key that
    ''' loads no existing row, leaves everything untouched.
    ''' </summary>
    Public Sub DeletePessoalAvaliacaoDesempAulasOBS(PKPessoalAulaOBS As Integer, UtilizadorLog As String)
        If PKPessoalAulaOBS = 0 Then Exit Sub

        Dim currentR As New InovarDal.DALPESSOAL.PessoalAulasObservada(PKPessoalAulaOBS)
        If currentR.IsNew Then Exit Sub

        Dim DataDisp As String = "--"
        ' "--" is logged when no dispensation date is stored, so the log never shows a formatted
        ' empty date.
        If currentR.DataDaDispensaHasValue Then DataDisp = currentR.DataDaDispensa.To_ddmmyyyy_ZeroPadded

        Dim LogTxt As String = Left("Data: " & currentR.DataObservacao.To_ddmmyyyy_ZeroPadded & "; Escalão: " & currentR.EscalaoObservacao &
                                    "; Mobiliza: " & currentR.MobilizaEscalaoObservacao &
                                    "; Dispensado: " & currentR.DispensadoObservacao & "; Data Dispensado: " & DataDisp + "", 255)
        Me.SaveAlteracaoIdentificacao(currentR.Fk_Pessoal, "AULAS OBSERVADAS - Apagaou", LogTxt, "--", UtilizadorLog)

        ' Setting DeletedOn is enough to hide the row from GetPessoalAvaliacaoDesempAulasOBS,
        ' which filters on DeletedOn IS NULL.
        currentR.DeletedOn = Date.Now
        currentR.DeletedBy = UtilizadorLog
        currentR.Save(UtilizadorLog)


    End Sub

End Class
End Namespace
