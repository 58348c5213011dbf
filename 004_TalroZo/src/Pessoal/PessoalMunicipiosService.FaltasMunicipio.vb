' Keeps a staff member's municipality number up to date and produces the approved-absence listings
' sent to a municipality, then records each send. Number updates come one at a time by staff key
' or in batches matched by NIF. Each update writes a general log entry and, only when the value
' changed, an identification-change record. The two absence methods join FaltasFuncionarios to
' Pessoal and Faltas, drop rows whose Deferido is False, and return a DataTable whose column order
' must match their Rows.Add calls. FK_MunicipioExpFaltasLOG is the shared state:
' GetFaltasParaMunicipio and SaveLogMunicipioExpFaltas set it, and ExpFaltasParaMunicipio_SIGA
' only returns rows where it is still null or zero.
Imports TalroZo.GLOBAL_
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
Partial Public Class PessoalMunicipiosService

#Region "CONSULTA"
    'Usado no Ato eleitoral
    Public Sub UpdateFuncionaroNumeroMunicipio(ByVal FKPessoal As Integer, ByVal NumMunicipio As String, ByVal UtilizadorLOG As String)
        Dim novaQuery As String = ""
        Dim novoFunc As New GalmelioDal.DALPESSOAL.Pessoal(FKPessoal)

        ' IsNew means no Pessoal row matched FKPessoal, so an unknown key does nothing at all: no
        ' log, no update and no history.
        If Not novoFunc.IsNew Then
            Dim NumeroFuncionarioMunicipioAntes As String = ""
            ' A database null becomes "" so that the string comparison below and the log text
            ' never see DBNull.
            If Not novoFunc.NumeroFuncionarioMunicipio Is DBNull.Value Then NumeroFuncionarioMunicipioAntes = novoFunc.NumeroFuncionarioMunicipio


            Dim TabGeral As New TabelasGeraisService
            ' The log entry is written before the UPDATE runs, so it is recorded even if the
            ' UPDATE then fails.
            TabGeral.SaveRegistoLOG(Date.Now.Year, "ATUALIZOU NUMERO MUNICIPIO", "Atualizou PK:" & FKPessoal & " de:" & NumeroFuncionarioMunicipioAntes & " para:" & NumMunicipio & "", Nothing, UtilizadorLOG)

            novaQuery = "Update Pessoal SET NumeroFuncionarioMunicipio = @NumMunicipio WHERE (PK_Pessoal = @FKPessoal)"
            ' The UPDATE runs even when the new number equals the old one; only the history record
            ' below depends on a change.
            SQL.X(BdItem.Galmelio_Pessoal, novaQuery, SQL.Parameter("NumMunicipio", NumMunicipio), SQL.Parameter("FKPessoal", FKPessoal))

            ' This is a plain string comparison, so "007" against "7" counts as a change, while ""
            ' against "" does not.
            If NumeroFuncionarioMunicipioAntes <> NumMunicipio Then
                Dim Serv As New PessoalServiceNew
                Serv.SaveAlteracaoIdentificacao(FKPessoal, "NÚMERO MUNICÍPIO", NumeroFuncionarioMunicipioAntes, NumMunicipio, UtilizadorLOG)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Each tuple holds the NIF, the display name and the new municipality number, in that order.
    ''' The result is a list of report lines, not a success flag.
    ''' </summary>
    Public Function UpdateFuncionaroNumeroMunicipio(ByVal LValores As List(Of Tuple(Of String, String, String)), ByVal UtilizadorLOG As String) As List(Of String)

        Dim FuncServ = New PessoalServiceNew
        Dim LOKs As New List(Of String)
        Dim LStringOK As New List(Of String)
        Dim LStringNOOK As New List(Of String)

        For Each item In LValores
            Dim NCFAux As String = item.Item1
            Dim NomeFuncAux As String = item.Item2
            Dim NumMunicipiAux As String = item.Item3

            ' Text that is not numeric, or is "0", lands in the not-updated list with the same
            ' "not found" message as an unknown NIF. Numeric text beyond the Integer range makes
            ' CInt throw, which ends the whole batch.
            If IsNumeric(NCFAux) AndAlso CInt(NCFAux) <> 0 Then
                ' The staff member is looked up by the Cf column, not by primary key. Each tuple
                ' is handled on its own, so a repeated NIF is simply updated again.
                Dim novoFunc As New GalmelioDal.DALPESSOAL.Pessoal(GalmelioDal.DALPESSOAL.Pessoal.Columns.Cf, CInt(NCFAux))

                If novoFunc.IsNew Then
                    LStringNOOK.Add(" - " & NomeFuncAux & " (NIF: " & NCFAux & ") » funcionário não encontrado")
                Else
                    Dim NumeroFuncionarioMunicipioAntes As String = ""
                    If Not novoFunc.NumeroFuncionarioMunicipio Is DBNull.Value Then NumeroFuncionarioMunicipioAntes = novoFunc.NumeroFuncionarioMunicipio

                    Dim TabGeral As New TabelasGeraisService
                    ' The log uses the "- FICHEIRO" label, and the key comes from the loaded
                    ' record, since the caller only supplied a NIF.
                    TabGeral.SaveRegistoLOG(Date.Now.Year, "ATUALIZOU NUMERO MUNICIPIO - FICHEIRO", "Atualizou PK:" & novoFunc.Pk_Pessoal & " de:" & NumeroFuncionarioMunicipioAntes & " para:" & NumMunicipiAux & "", Nothing, UtilizadorLOG)

                    Dim novaQuery As String = "Update Pessoal SET NumeroFuncionarioMunicipio = @NumMunicipio WHERE (PK_Pessoal = @PkPessoal)"
                    ' The WHERE clause uses Pk_Pessoal of the found row, so only that one record
                    ' changes.
                    SQL.X(BdItem.Galmelio_Pessoal, novaQuery, SQL.Parameter("NumMunicipio", NumMunicipiAux), SQL.Parameter("PkPessoal", novoFunc.Pk_Pessoal))

                    ' Same rule as the single-record overload: history is written only when the
                    ' string value differs.
                    If NumeroFuncionarioMunicipioAntes <> NumMunicipiAux Then
                        FuncServ.SaveAlteracaoIdentificacao(novoFunc.Pk_Pessoal, "NÚMERO MUNICÍPIO", NumeroFuncionarioMunicipioAntes, NumMunicipiAux, UtilizadorLOG)
                    End If

                    LStringOK.Add(" - " & NomeFuncAux & " (NIF: " & NCFAux & ") » Número do município: " & NumMunicipiAux)

                End If
            Else
                LStringNOOK.Add(" - " & NomeFuncAux & " (NIF: " & NCFAux & ") » funcionário não encontrado")
            End If
        Next

        ' The report is always a header, the successes, two blank lines, a second header and the
        ' failures. Both headers appear even when their lists are empty.
        LOKs.Add("» Registos atualizados com sucesso: " & vbNewLine)
        LOKs.AddRange(LStringOK) 'Registos atualizados com sucesso
        LOKs.Add(vbNewLine & vbNewLine & "» Registos não atualizados: " & vbNewLine)
        LOKs.AddRange(LStringNOOK) 'Registos não atualizados

        Return LOKs

    End Function
    ''' <summary>
    ''' Lists approved absences for the given staff and dates, then marks every listed absence as
    ''' exported when AtualizarRegistoFalta is True.
    ''' </summary>
    Public Function GetFaltasParaMunicipio(ByVal LPKSFunc As List(Of Integer), ByVal DataInicio As Date, ByVal DataFim As Date, ByVal AtualizarRegistoFalta As Boolean) As DataTable
        Dim UtilServ As New UtilService

        Dim DTFaltas As New DataTable
        ' The column order here must match the argument order of DTFaltas.Rows.Add further down.
        DTFaltas.Columns.Add("Processo", GetType(String))
        DTFaltas.Columns.Add("Nome", GetType(String))
        DTFaltas.Columns.Add("NIF", GetType(String))
        DTFaltas.Columns.Add("Codigo_Falta", GetType(String))
        DTFaltas.Columns.Add("Descricao_Falta", GetType(String))
        DTFaltas.Columns.Add("Data", GetType(String))
        DTFaltas.Columns.Add("Dia_Completo", GetType(Integer))
        DTFaltas.Columns.Add("Horas", GetType(Double))
        DTFaltas.Columns.Add("Descontada_No_Vencimento_Do_Mes", GetType(Integer))
        DTFaltas.Columns.Add("Numero_Municipio", GetType(String))
        DTFaltas.AcceptChanges()

        Dim Query As String = "SELECT Pessoal.NUMPROC, Pessoal.NOME, Pessoal.CF, Faltas.Letra, Faltas.Descr, FaltasFuncionarios.Data_Falta, FaltasFuncionarios.MeioDia, FaltasFuncionarios.Horas, Vencimentos.Mes, "
        Query &= "FaltasFuncionarios.Deferido, FaltasFuncionarios.FK_Vencimento, Pessoal.NumeroFuncionarioMunicipio, FaltasFuncionarios.PK_FaltaFuncionario "
        Query &= "FROM FaltasFuncionarios INNER JOIN Pessoal ON FaltasFuncionarios.ID_Funcionario = Pessoal.PK_Pessoal INNER JOIN "
        Query &= "Faltas ON FaltasFuncionarios.ID_Falta = Faltas.PK_Falta LEFT OUTER JOIN Vencimentos ON FaltasFuncionarios.FK_Vencimento = Vencimentos.PK_Vencimento "
        ' The date filter is built on Data_Falta using the DataInicio and DataFim parameters. The
        ' staff keys are written straight into the SQL as an IN list.
        Query &= "WHERE (" & UtilServ.SQLIsBetweenParam(DALPESSOAL.FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") AND (Pessoal.PK_Pessoal IN " & UtilService.BuildIN(LPKSFunc, "") & ") "
        Query &= "ORDER BY Pessoal.NUMPROC, FaltasFuncionarios.Data_Falta, Faltas.Descr"


        ' The read goes through the SubSonic Pessoal connection, while the marking UPDATE below
        ' uses SQL.X on BdItem.Galmelio_Pessoal.
        Dim DTFaultasAT As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query,
                                                           MilaLia.Core.SQL.Parameter("DataInicio", DataInicio.Date),
                                                           MilaLia.Core.SQL.Parameter("DataFim", DataFim.Date))

        Dim LPKsFaltasUpdate As New List(Of Integer)

        For Each item As DataRow In DTFaultasAT.Rows
            ' A missing Deferido value counts as approved, because True is the default.
            Dim Deferido As Boolean = item.Try("Deferido", True)
            If Not Deferido Then Continue For

            Dim HorasAux As Double = item.Try("Horas", 0.0)
            ' A half-day flag adds 3.5 hours on top of any recorded hours. For example, Horas 0
            ' with MeioDia set gives 3.5, so Dia_Completo becomes 0.
            If item.Try("MeioDia", False) Then HorasAux += 3.5
            Dim MesDescontadoNoVencimento As Integer = item.Try("Mes", 0)

            ' When no Vencimentos month was joined and FK_Vencimento is at or below -200508, the
            ' month is taken as CInt of that key's text from its sixth character onward. The And
            ' evaluates both sides.
            If MesDescontadoNoVencimento = 0 And item.Try("FK_Vencimento", 0) <= -200508 Then
                MesDescontadoNoVencimento = CInt(Mid(item.Try("FK_Vencimento", "0"), 6, 20))
            End If

            DTFaltas.Rows.Add(
                                            item.Try("NUMPROC", "0"),
                                            item.Try("Nome", ""),
                                            item.Try("CF", "0"),
                                            item.Try("Letra", ""),
                                            item.Try("Descr", ""),
                                            item.Try("Data_Falta", New Date(1900, 1, 1)).ToShortDateString,
                                            If(HorasAux = 0.0, 1, 0),
                                            HorasAux,
                                            MesDescontadoNoVencimento,
                                            item.Try("NumeroFuncionarioMunicipio", "")
                                )
            ' Only approved rows reach this point, so only the absences that were actually listed
            ' get marked.
            LPKsFaltasUpdate.Add(item.Try("PK_FaltaFuncionario", 0))
        Next


        If AtualizarRegistoFalta AndAlso LPKsFaltasUpdate.Count > 0 Then

            ' The marker is today's date, formatted day-month-year, with dashes stripped and read
            ' as an integer. A nonzero value here hides these absences from the ISNULL(...,0) = 0
            ' filter in ExpFaltasParaMunicipio_SIGA.
            Dim Ano As Integer = CInt(Replace(Date.Now.Date.To_ddmmyyyy_ZeroPadded, "-", ""))
            Query = "UPDATE FaltasFuncionarios SET FK_MunicipioExpFaltasLOG = @FK WHERE (PK_FaltaFuncionario IN " & UtilService.BuildIN(LPKsFaltasUpdate, "") & ")"
            SQL.X(BdItem.Galmelio_Pessoal, Query, SQL.Parameter("FK", Ano))
        End If

        Return DTFaltas

    End Function

    ' usado em ExportarFicheiroMunicipios
    Public Function ExpFaltasParaMunicipio_SIGA(ByVal LPKSFunc As List(Of Integer), ByVal DataInicio As Date, ByVal DataFim As Date) As DataTable
        Dim UtilServ As New UtilService

        Dim DTFaltas As New DataTable
        DTFaltas.Columns.Add("Processo", GetType(String))
        DTFaltas.Columns.Add("Nome", GetType(String))
        DTFaltas.Columns.Add("NIF", GetType(String))
        DTFaltas.Columns.Add("ID_Falta", GetType(Integer))
        DTFaltas.Columns.Add("Codigo_Falta", GetType(String))
        DTFaltas.Columns.Add("Descricao_Falta", GetType(String))
        DTFaltas.Columns.Add("Data", GetType(String))
        DTFaltas.Columns.Add("Dia_Completo", GetType(Integer))
        DTFaltas.Columns.Add("Horas", GetType(Double))
        DTFaltas.Columns.Add("Numero_Municipio", GetType(String))
        ' Recebido_Com_Sucesso and Info_Rececao start as False and "". SaveLogMunicipioExpFaltas
        ' marks a row only if Recebido_Com_Sucesso has become True by the time the table reaches
        ' it.
        DTFaltas.Columns.Add("Recebido_Com_Sucesso", GetType(Boolean))
        DTFaltas.Columns.Add("Info_Rececao", GetType(String))
        DTFaltas.Columns.Add("CategoriaProfissional", GetType(String))
        DTFaltas.Columns.Add("FKFaltaFuncionario", GetType(Integer))
        DTFaltas.Columns.Add("FaltaComAnexosJustificacao", GetType(Boolean))
        DTFaltas.Columns.Add("FKPessoal", GetType(Integer))
        DTFaltas.Columns.Add("DataFaltaDate", GetType(Date))
        DTFaltas.Columns.Add("DataFaltaComoString", GetType(String))
        DTFaltas.Columns.Add("DataCriacaoFalta", GetType(Date))
        DTFaltas.Columns.Add("DataCriacaoFaltaComoString", GetType(String))
        DTFaltas.AcceptChanges()


        Dim Query As String = "SELECT FaltasFuncionarios.PK_FaltaFuncionario, Pessoal.NUMPROC, Pessoal.NOME, Pessoal.CF, Faltas.PK_Falta, Faltas.Letra, Faltas.Descr, FaltasFuncionarios.Data_Falta, FaltasFuncionarios.MeioDia, FaltasFuncionarios.Horas, Vencimentos.Mes, FaltasFuncionarios.FK_Vencimento, Pessoal.NumeroFuncionarioMunicipio, "
        Query &= "CategoriaProfissional.CATEGORIA, FaltasFuncionarios.FK_ComunicacaoFalta, FaltasFuncionarios.ID_Funcionario, FaltasFuncionarios.GrupoRegistoFalta, FaltasFuncionarios.Deferido, FaltasFuncionarios.CreatedOn "
        Query &= "FROM FaltasFuncionarios INNER JOIN "
        Query &= "Pessoal ON FaltasFuncionarios.ID_Funcionario = Pessoal.PK_Pessoal INNER JOIN "
        Query &= "Faltas ON FaltasFuncionarios.ID_Falta = Faltas.PK_Falta INNER JOIN "
        Query &= "CategoriaProfissional ON Pessoal.ID_Categoria = CategoriaProfissional.PK_CategoriaProfissional LEFT OUTER JOIN "
        Query &= "Vencimentos ON FaltasFuncionarios.FK_Vencimento = Vencimentos.PK_Vencimento "

        ' Only absences that are not yet linked to an export log are selected, so sent absences do
        ' not come back in later exports.
        Query &= "WHERE (" & UtilServ.SQLIsBetweenParam(DALPESSOAL.FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") AND (Pessoal.PK_Pessoal IN " & UtilService.BuildIN(LPKSFunc, "") & ") AND (ISNULL(" & DALPESSOAL.FaltasFuncionario.Fk_MunicipioExpFaltasLOGColumn.QualifiedName & ",0) = 0) "

        'permitir acesso a partir de Agosto de 2023 - data do log
        If DataInicio.Year >= 2023 Then
            ' For start years from 2023 on, a second SELECT with identical columns adds absences
            ' created in the period, whatever their Data_Falta. UNION removes rows that both
            ' halves return.
            Query &= "UNION "
            Query &= "SELECT FaltasFuncionarios.PK_FaltaFuncionario, Pessoal.NUMPROC, Pessoal.NOME, Pessoal.CF, Faltas.PK_Falta, Faltas.Letra, Faltas.Descr, FaltasFuncionarios.Data_Falta, FaltasFuncionarios.MeioDia, FaltasFuncionarios.Horas, Vencimentos.Mes, FaltasFuncionarios.FK_Vencimento, Pessoal.NumeroFuncionarioMunicipio, "
            Query &= "CategoriaProfissional.CATEGORIA, FaltasFuncionarios.FK_ComunicacaoFalta, FaltasFuncionarios.ID_Funcionario, FaltasFuncionarios.GrupoRegistoFalta, FaltasFuncionarios.Deferido, FaltasFuncionarios.CreatedOn "
            Query &= "FROM FaltasFuncionarios INNER JOIN "
            Query &= "Pessoal ON FaltasFuncionarios.ID_Funcionario = Pessoal.PK_Pessoal INNER JOIN "
            Query &= "Faltas ON FaltasFuncionarios.ID_Falta = Faltas.PK_Falta INNER JOIN "
            Query &= "CategoriaProfissional ON Pessoal.ID_Categoria = CategoriaProfissional.PK_CategoriaProfissional LEFT OUTER JOIN "
            Query &= "Vencimentos ON FaltasFuncionarios.FK_Vencimento = Vencimentos.PK_Vencimento "

            ' This half filters on CreatedOn. Its upper bound is DataFim2, so records created at
            ' any time on the last day are included.
            Query &= "WHERE (" & UtilServ.SQLIsBetweenParam(DALPESSOAL.FaltasFuncionario.CreatedOnColumn.QualifiedName, "@DataInicio", "@DataFim2") & ") AND (Pessoal.PK_Pessoal IN " & UtilService.BuildIN(LPKSFunc, "") & ") AND (ISNULL(" & DALPESSOAL.FaltasFuncionario.Fk_MunicipioExpFaltasLOGColumn.QualifiedName & ",0) = 0) "
        End If

        ' The ORDER BY sorts the combined result, not just the last SELECT.
        Query &= "ORDER BY Pessoal.NUMPROC, FaltasFuncionarios.Data_Falta, Faltas.Descr"

        'permitir acesso a partir de Agosto de 2023 - data do log
        Dim DataFim2 As Date = New Date(DataFim.Year, DataFim.Month, DataFim.Day, 23, 59, 59)
        Dim DTFaultasAT As DataTable = SQL.Q(BdItem.Galmelio_Pessoal, Query, SQL.Parameter("DataInicio", DataInicio.Date), SQL.Parameter("DataFim", DataFim.Date), SQL.Parameter("DataFim2", DataFim2))

        Dim LPKsFaltasUpdate As New List(Of Integer)
        Dim LPKsFaltasComcomunicacao As New List(Of Integer)
        Dim Dict_FaltasComAnexosJustificacao As New Dictionary(Of Integer, Integer)
        Dim lGruposRegFaltas As New List(Of Integer)

        Dim DTAnexosJustificacaoFaltas As New DataTable
        If DTFaultasAT.Rows.Count > 0 Then
            ' These lists are filled only when there are absences, which keeps empty IN lists out
            ' of the follow-up queries.
            LPKsFaltasUpdate = DTFaultasAT.ColumnAsList("PK_FaltaFuncionario")
            LPKsFaltasComcomunicacao = DTFaultasAT.ColumnAsList("FK_ComunicacaoFalta")
            ' Zero means the absence has no communication, so it is dropped before building the IN
            ' list.
            LPKsFaltasComcomunicacao.RemoveAll(Function(x) x = 0)

            '20240918, qd está dia completo e deferida quer municipios quer autofacturacao da segurança SS, a justificacao tem de chegar para o proc ser aceite
            Dim lGruposRegFaltasAux As List(Of Integer) = DTFaultasAT.ColumnAsList("GrupoRegistoFalta")
            lGruposRegFaltasAux.RemoveAll(Function(x) x = 0)

            If lGruposRegFaltasAux.Count > 0 Then
                ' This finds the registration groups that have at least one justification not yet
                ' deleted. Any absence in such a group counts as justified further down.
                Query = "SELECT GrupoRegistoFalta FROM JustificacaoFaltas inner join FaltasFuncionarios on PK_FaltaFuncionario=FK_FaltaFuncionario "
                Query &= "WHERE (GrupoRegistoFalta IN " & UtilService.BuildIN(lGruposRegFaltasAux, "") & ")  AND (" & DALPESSOAL.JustificacaoFalta.DeletedOnColumn.QualifiedName & " IS NULL) "
                Dim DTGruposComJustificacao As DataTable = SQL.Q(BdItem.Galmelio_Pessoal, Query, SQL.EmptyParam)
                lGruposRegFaltas = DTGruposComJustificacao.ColumnAsList("GrupoRegistoFalta")
            End If

            Query = "SELECT PK_JustificacaoFalta, FK_FaltaFuncionario FROM JustificacaoFaltas WHERE (FK_FaltaFuncionario IN " & UtilService.BuildIN(LPKsFaltasUpdate, "") & ") "
            Dim DTJustificacoes As DataTable = SQL.Q(BdItem.Galmelio_Pessoal, Query, SQL.EmptyParam)

            ' The dictionary is keyed by PK_JustificacaoFalta and maps each key to its absence
            ' key, so one absence may appear under several keys.
            If DTJustificacoes.Rows.Count > 0 Then Dict_FaltasComAnexosJustificacao = DTJustificacoes.ToDictionary(Of Integer, Integer)("PK_JustificacaoFalta", "FK_FaltaFuncionario")

            Query = ""
            ' The attachment query is built from up to two SELECTs: by justification key and by
            ' communication key. They are joined with UNION only when both are present.
            If Dict_FaltasComAnexosJustificacao.Count > 0 Then
                Query = "SELECT PK_JustificacaoFaltaPessoal, FK_JustificacaoFalta, FK_ComunicacaoFalta "
                Query &= "FROM JustificacaoFaltas_Pessoal "
                Query &= "WHERE (FK_JustificacaoFalta IN " & UtilService.BuildIN(Dict_FaltasComAnexosJustificacao.Keys.ToList, "") & ") "
            End If
            If LPKsFaltasComcomunicacao.Count > 0 Then
                If Query <> "" Then Query &= " UNION "
                Query &= "SELECT PK_JustificacaoFaltaPessoal, FK_JustificacaoFalta, FK_ComunicacaoFalta "
                Query &= "FROM JustificacaoFaltas_Pessoal "
                Query &= "WHERE (FK_ComunicacaoFalta IN " & UtilService.BuildIN(LPKsFaltasComcomunicacao, "") & ") "
            End If

            If Query <> "" Then
                ' The attachment rows are read from the Sistema database, while the other queries
                ' use the Pessoal one.
                DTAnexosJustificacaoFaltas = SQL.Q(BdItem.Galmelio_Sistema, Query, SQL.EmptyParam)
            End If


        End If

        ' Both flags live outside the loop and are reset on each row before use.
        Dim jaExisteAnexosJustificao As Boolean
        Dim DeferidoAux As Boolean

        For Each item As DataRow In DTFaultasAT.Rows
            Dim HorasAux As Double = item.Try("Horas", 0.0)
            If item.Try("MeioDia", False) Then HorasAux += 3.5

            jaExisteAnexosJustificao = False
            DeferidoAux = item.Try("Deferido", True)

            ' Rows that are not approved are skipped, so they get no output row.
            If Not DeferidoAux Then
                Continue For
            End If

            If DTAnexosJustificacaoFaltas.Rows.Count > 0 Then
                Dim PK_FaltaFuncionario As Integer = item.Try("PK_FaltaFuncionario", 0)
                Dim FKComunicacaoFK_ComunicacaoFaltaFalta As Integer = item.Try("FK_ComunicacaoFalta", 0)

                For Each rowaJustificacao As DataRow In DTAnexosJustificacaoFaltas.Rows
                    ' An attachment linked to the same communication as this absence, with a key
                    ' above zero, is enough to count as justified.
                    If FKComunicacaoFK_ComunicacaoFaltaFalta > 0 AndAlso FKComunicacaoFK_ComunicacaoFaltaFalta = rowaJustificacao.Try("FK_ComunicacaoFalta", 0) Then
                        'ANEXO DE COMUNICACAO DA FALTA SOBRE ESTA FALTA
                        jaExisteAnexosJustificao = True
                        Exit For
                    End If
                    ' The loop variable, despite its name, walks justification keys. A match needs
                    ' a justification belonging to this absence and an attachment row pointing at
                    ' that justification.
                    For Each PkFaltaFuncionario As Integer In Dict_FaltasComAnexosJustificacao.Keys
                        If Dict_FaltasComAnexosJustificacao(PkFaltaFuncionario) = PK_FaltaFuncionario Then
                            If rowaJustificacao.Try("FK_JustificacaoFalta", 0) = PkFaltaFuncionario Then
                                'ANEXO DE JUSTIFICACAO DESTA FALTA
                                jaExisteAnexosJustificao = True
                                ' This Exit For leaves only the key loop. The check below then
                                ' leaves the loop over attachment rows.
                                Exit For
                            End If
                        End If
                    Next
                    If jaExisteAnexosJustificao Then Exit For
                Next
            End If

            If Not jaExisteAnexosJustificao Then
                ' This fallback marks the row when its registration group has a live
                ' justification, even with no matching attachment.
                If lGruposRegFaltas.Contains(item.Try("GrupoRegistoFalta", 0)) Then jaExisteAnexosJustificao = True
            End If

            ' Data is day-month-year text, while DataFaltaComoString and
            ' DataCriacaoFaltaComoString are year-month-day. Missing dates fall back to 1 January
            ' 1900.
            DTFaltas.Rows.Add(item.Try("NUMPROC", "0"),
                                        item.Try("Nome", ""),
                                        item.Try("CF", "0"),
                                        item.Try("PK_Falta", 0),
                                        item.Try("Letra", ""),
                                        item.Try("Descr", ""),
                                        item.Try("Data_Falta", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded,
                                        If(HorasAux = 0.0, 1, 0),
                                        HorasAux,
                                        item.Try("NumeroFuncionarioMunicipio", ""),
                                        False,
                                        "",
                                        item.Try("CATEGORIA", ""),
                                        item.Try("PK_FaltaFuncionario", 0),
                                        jaExisteAnexosJustificao,
                                        item.Try("ID_Funcionario", 0),
                                        item.Try("Data_Falta", New Date(1900, 1, 1)).Date,
                                        item.Try("Data_Falta", New Date(1900, 1, 1)).To_yyyymmdd_ZeroPadded,
                                        item.Try("CreatedOn", New Date(1900, 1, 1)),
                                        item.Try("CreatedOn", New Date(1900, 1, 1)).To_yyyymmdd_ZeroPadded
                                )
        Next

        ' The result is returned by assigning to the function name.
        ExpFaltasParaMunicipio_SIGA = DTFaltas

    End Function

    Public Function SaveLogMunicipioExpFaltas(ByVal Ano As Integer, ByVal Ficheiro As Byte(), ByVal NomeFicheiro As String,
                                              ByVal EnvioSucesso As Boolean, ByVal ErroEnvio As String, ByVal UtilizadorLog As String, ByVal DTFaltas As System.Data.DataTable,
                                              ByVal BaseURL As String) As Integer
        ' Key 0 makes a new log record rather than loading an existing one.
        Dim LOG As New DALPESSOAL.MunicipioExpFaltasLOG(0)
        LOG.Ano = Ano
        LOG.DataEnvio = Date.Now
        LOG.EnvioSucesso = EnvioSucesso
        ' Left keeps at most the first 8000 characters of the error text.
        LOG.ErroEnvio = Left(ErroEnvio, 8000)
        LOG.Ficheiro = Ficheiro
        LOG.NomeFicheiro = NomeFicheiro
        Try    'projectos mais antigos sem o campo adicionado..
            LOG.BaseURL = BaseURL
        Catch ex As Exception

        End Try
        ' The UPDATEs below read LOG.Pk_MunicipioExpFaltaLog after this Save, so they must come
        ' after it.
        LOG.Save(UtilizadorLog)

        ' When DTFaltas is Nothing, only the log record is saved and no absence is marked.
        If Not DTFaltas Is Nothing Then
            For Each item As DataRow In DTFaltas.Rows
                Dim Recebido_Com_Sucesso As Boolean = item.Try("Recebido_Com_Sucesso", False)
                Dim Info_Rececao As String = item.Try("Info_Rececao", "")

                If Recebido_Com_Sucesso Then
                    ' A successful reply whose text starts with "User with NIF" and ends with "was
                    ' not found in our database.", in any case, is left unmarked. That absence
                    ' therefore stays available for the next SIGA export.
                    If UCase(Info_Rececao).StartsWith(UCase("User with NIF")) AndAlso UCase(Info_Rececao).EndsWith(UCase("was not found in our database.")) Then
                        Continue For
                    End If

                    Dim PK As Integer = item.Try("FKFaltaFuncionario", 0)
                    ' Rows with no absence key are skipped, so the UPDATE never targets key 0.
                    If PK = 0 Then Continue For

                    ' Linking the absence to this log makes the filter in
                    ' ExpFaltasParaMunicipio_SIGA exclude it from later exports.
                    Dim updQuery As String = "UPDATE " & DALPESSOAL.Tables.FaltasFuncionario & " SET " & DALPESSOAL.FaltasFuncionario.Columns.Fk_MunicipioExpFaltasLOG & " = @PkMunicipioExpFaltaLog WHERE (" & DALPESSOAL.FaltasFuncionario.Columns.Pk_FaltaFuncionario & " = @PK)"
                    SQL.X(BdItem.Galmelio_Pessoal, updQuery, SQL.Parameter("PkMunicipioExpFaltaLog", LOG.Pk_MunicipioExpFaltaLog),
                          SQL.Parameter("PK", PK))
                End If
            Next
        End If


        ' The new log key is returned even when no absence was marked.
        Return LOG.Pk_MunicipioExpFaltaLog
    End Function

#End Region


End Class
End Namespace
