' Runs checks over vencimento and guide records for one school, year and month, and returns the
' records each check flags. Four checks build a SQL string from the DALPESSOAL table and column
' names and run it through SQL.Q on the Pessoal connection. Each of those maps result rows to
' DTOValidadorDadosFunc entries holding the vencimento key, person key, process number, name,
' teacher flag and a message. The two guide checks share the same setup: a month above 12 loses
' its first digit, and the guide list then comes from
' UtilVencimentosFolhas.DaGuiasDescontosVencimentos. The two negative-value checks filter DTOs
' returned by the folha and fund-request services, keeping only entries with a value below zero.
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports PessoalService

Namespace Pessoal
   Partial Public Class ValidadorVencService
      ''' <summary>
      ''' Finds vencimentos of the school and period with a pair of matching rows. In each pair, the
      ''' base ValorProcessar plus TosybeNiaactivoVenc, rounded to two decimals, differs from the
      ''' rounded value of an allowance whose rubric has TipoAbono 1 and Retroactivo 0. The
      ''' VencimentosBaseTipoFalta values of the group must also add up to a nonzero total.
      ''' </summary>
      Private Function Check_VencimentosValorProcessarDiferenteValorAbono(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
         Dim Lista As New List(Of DTOValidadorDadosFunc)
         ' Only 2013 with Mes of 8 or more reaches the query. For example, 2013 with Mes 7, or any
         ' other year such as 2014, returns the empty list at once.
         Select Case Ano
            Case 2013
               If Mes >= 8 Then
               Else
                  Return Lista
               End If
            Case Else
               Return Lista
         End Select

         Dim GenServ As New UtilService()
         Dim VencimentosService As New VencimentosService()
         Dim strSql As String
         strSql = "SELECT " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ", " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & ", " & _
                                DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & "  "
         strSql = strSql & "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
         strSql = strSql & DALPESSOAL.Tables.VencimentosBase & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosBase.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
         strSql = strSql & DALPESSOAL.Tables.VencimentosBaseTipoFalta & " ON " & DALPESSOAL.VencimentosBase.Pk_VencimentoBaseColumn.QualifiedName & " = " & DALPESSOAL.VencimentosBaseTipoFalta.Fk_VencimentoBaseColumn.QualifiedName & " INNER JOIN "
         strSql = strSql & DALPESSOAL.Tables.VencimentosAbono & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosAbono.Fk_VencimentoColumn.QualifiedName & " AND "
         ' A base/allowance pair is kept only when the rounded values differ. For example, 500.004
         ' plus 0 rounds to 500.00 and matches an allowance of 500.00, so that pair is dropped,
         ' while 500.00 against 480.00 is kept.
         strSql = strSql & "ROUND(" & DALPESSOAL.VencimentosBase.ValorProcessarColumn.QualifiedName & " + " & DALPESSOAL.VencimentosBase.TosybeNiaactivoVencColumn.QualifiedName & ",2) <> ROUND(" & DALPESSOAL.VencimentosAbono.ValorColumn.QualifiedName & ",2) INNER JOIN "
         strSql = strSql & DALPESSOAL.Tables.TabelaRubrica & " ON " & DALPESSOAL.VencimentosAbono.Fk_AbonoColumn.QualifiedName & " = " & DALPESSOAL.TabelaRubrica.Pk_TabelaRubricaColumn.QualifiedName & " INNER JOIN "
         strSql = strSql & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
         strSql = strSql & "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & DALPESSOAL.TabelaRubrica.TipoAbonoColumn.QualifiedName & " = 1) AND (" & DALPESSOAL.TabelaRubrica.RetroactivoColumn.QualifiedName & " = 0) "
         ' The grouping also includes the base Vencimento column, ValorProcessar and the allowance
         ' Valor. A single vencimento therefore yields one row per distinct combination of these
         ' values and can appear more than once in the result.
         strSql = strSql & "GROUP BY " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ", " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & ", " & _
                                DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & _
                                DALPESSOAL.VencimentosBase.VencimentoColumn.QualifiedName & " , " & DALPESSOAL.VencimentosBase.ValorProcessarColumn.QualifiedName & ", " & DALPESSOAL.VencimentosAbono.ValorColumn.QualifiedName & " "
         ' Groups whose VencimentosBaseTipoFalta values cancel out are left out. For example,
         ' values of 10 and -10 sum to zero, so that group is excluded.
         strSql = strSql & "HAVING(SUM(" & DALPESSOAL.VencimentosBaseTipoFalta.ValorColumn.QualifiedName & ") <> 0) "
         strSql = strSql & "ORDER BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "
         Dim DtTable As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
         ' A null column falls back to 0 or the empty string. The teacher flag is True only when
         ' Docente trims to exactly "S", so null, "N" or a lower-case "s" give False. Each entry
         ' has zero in the three numeric fields and an empty message.
         For Each row As DataRow In DtTable.Rows
            Dim IDTipoVenc As Integer = 0
            Dim IDVenc As Integer = 0
            Dim IDPessoa As Integer = 0
            Dim NomePessoa As String = ""
            Dim Numproc As Integer = 0
            If Not row("Pk_Vencimento") Is DBNull.Value Then
               IDVenc = row("Pk_Vencimento")
            End If
            If Not row("Pk_Pessoal") Is DBNull.Value Then
               IDPessoa = row("Pk_Pessoal")
            End If
            If Not row("Numproc") Is DBNull.Value Then
               Numproc = row("Numproc")
            End If
            If Not row("Nome") Is DBNull.Value Then
               NomePessoa = row("Nome")
            End If
            Dim eDocente As Boolean
            If Not row("Docente") Is DBNull.Value Then
               If Trim(row("Docente")) = "S" Then
                  eDocente = True
               End If
            End If
            If Not row("FonteFinanciamento") Is DBNull.Value Then
               IDTipoVenc = row("FonteFinanciamento")
            End If
            Lista.Add(New DTOValidadorDadosFunc(IDVenc, IDPessoa, Numproc, NomePessoa, eDocente, 0, 0, 0, ""))
         Next
         Return Lista
      End Function

      ''' <summary>
      ''' Lists each person who has rows in the fixed table Vencimentos_11_2013_SFN, for any school
      ''' or period. Each entry carries the message "Taxa Redução SFN não aplicada" and a vencimento
      ''' key of 0.
      ''' </summary>
      Private Function Check_VencimentosApagadosNovembro2013SFN() As List(Of DTOValidadorDadosFunc)
         Dim Lista As New List(Of DTOValidadorDadosFunc)
         Dim GenServ As New UtilService()
         Try
            Dim strSql As String
            strSql = "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & "  "
            strSql = strSql & "FROM Vencimentos_11_2013_SFN INNER JOIN "
            strSql = strSql & DALPESSOAL.Tables.Pessoal & " ON Vencimentos_11_2013_SFN.Fk_Pessoal = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
            ' Grouping on the person columns alone makes each person appear once, however many
            ' rows they have in that table.
            strSql = strSql & "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "
            strSql = strSql & "ORDER BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "
            Dim DtTable As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.EmptyParam)
            For Each row As DataRow In DtTable.Rows
               Dim IDPessoa As Integer = 0
               Dim NomePessoa As String = ""
               Dim Numproc As Integer = 0
               If Not row("Pk_Pessoal") Is DBNull.Value Then
                  IDPessoa = row("Pk_Pessoal")
               End If
               If Not row("Numproc") Is DBNull.Value Then
                  Numproc = row("Numproc")
               End If
               If Not row("Nome") Is DBNull.Value Then
                  NomePessoa = row("Nome")
               End If
               Dim eDocente As Boolean
               If Not row("Docente") Is DBNull.Value Then
                  If Trim(row("Docente")) = "S" Then
                     eDocente = True
                  End If
               End If
               Lista.Add(New DTOValidadorDadosFunc(0, IDPessoa, Numproc, NomePessoa, eDocente, 0, 0, 0, "Taxa Redução SFN não aplicada"))
            Next
         Catch ex As Exception

         End Try
         ' Any exception in the query or in the mapping is caught and ignored. The caller then
         ' receives only the entries added before the failure, or an empty list.
         Return Lista
      End Function

      ''' <summary>
      ''' Rebuilds the list of persons whose IRS was recalculated, reading the first D_Log row with
      ''' that TipoLOG. Each person is loaded through DALPESSOAL.Pessoal and reported with
      ''' "Recalculou IRS". With no such log row, the result is empty.
      ''' </summary>
      Private Function Check_VencimentosRecalcIRSNovembro2013SFN() As List(Of DTOValidadorDadosFunc)
         Dim Lista As New List(Of DTOValidadorDadosFunc)
         Dim GenServ As New UtilService()
         Dim strSql As String
         strSql = "SELECT * FROM " & DALPESSOAL.Tables.D_Log & " WHERE (" & DALPESSOAL.D_Log.Columns.TipoLOG & " = 'RECALCULA_IRS_NOVEMBRO2013_SFN_VENC_PARTIDO') "
         Dim DtTable As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.EmptyParam)
         Dim strLog As String
         If DtTable.Rows.Count = 0 Then

         Else
            ' The query has no ORDER BY, so when several log rows match, the row read here depends
            ' on the order in which the database returns them.
            strLog = DtTable.Rows(0).Item("RegistoLog")
            ' The log text must have the form "Recalculou IRS dos FKPessoal : (12,34)". Removing
            ' the prefix and the closing parenthesis leaves "12,34", which Split turns into "12"
            ' and "34". Any piece that CInt cannot convert throws, and nothing in this method
            ' catches it.
            strLog = Replace(strLog, "Recalculou IRS dos FKPessoal : (", "")
            strLog = Replace(strLog, ")", "")
            Dim FKsPessoas() As String = Split(strLog, ",")
            For i As Integer = 0 To UBound(FKsPessoas)
               Dim FKPessoal As Integer = CInt(FKsPessoas(i))
               ' Each key costs one separate database read. Docente is compared to "S" here
               ' without trimming, unlike the query-based checks.
               Dim PessoalObj As New InovarDal.DALPESSOAL.Pessoal(FKPessoal)
               Lista.Add(New DTOValidadorDadosFunc(0, FKPessoal, PessoalObj.Numproc, PessoalObj.Nome, PessoalObj.Docente = "S", 0, 0, 0, "Recalculou IRS"))
            Next
         End If

         Return Lista
      End Function

      ''' <summary>
      ''' Lists the vencimentos of the school and period that were modified after the last
      ''' alteration date of the non-manual guides. The newest changes come first, and each entry's
      ''' message holds its modification time.
      ''' </summary>
      Public Function Check_VencimentosAlteradosAposDataGuias(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
         Dim Lista As New List(Of DTOValidadorDadosFunc)
         Dim GenServ As New UtilService()
         Dim UtilVenciVessel As New UtilVencimentosFolhas()
         Dim VencimentosService As New VencimentosService()


         ' A month above 12 loses its first digit. For example, 112 becomes "12" and then 12, and
         ' 15 becomes 5. Only one digit is dropped, so 1013 becomes 13.
         If Mes > 12 Then
            Mes = CInt(Mid(Mes, 2, Len(CStr(Mes))))
         End If

         Dim ListaGuiasFiltro As List(Of DTOGuiaDescontoVencimento) = UtilVenciVessel.DaGuiasDescontosVencimentos(IDEscola, Ano, Mes, Global_.FFService.GetFF_111(Ano, ""), False)
         ' Manual guides are excluded, and Distinct prevents a guide that is listed several times
         ' from repeating its key.
         Dim ListaGuiasNaoManuais As List(Of Integer) = ListaGuiasFiltro.Where(Function(x) x.Registo_Manual = False).Select(Function(x) x.PK_GuiaDescontoVencimento).Distinct().ToList()
         ' When there is no non-manual guide, -1 is added, so the list passed to
         ' DaUltimaDataAlteracaoGuiasVencimentos is never empty.
         If (ListaGuiasNaoManuais.Count() = 0) Then ListaGuiasNaoManuais.Add(-1)
         Dim DataAlteracao As String = UtilVenciVessel.DaUltimaDataAlteracaoGuiasVencimentos(ListaGuiasNaoManuais)


         Dim strSql As String
         strSql = "SELECT " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ", " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & ", " & _
                                DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & _
                                DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.ModifiedOn & "  "
         strSql = strSql & "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
         strSql = strSql & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
         ' CONVERT style 105 reads the text as dd-mm-yyyy, so DataAlteracao must arrive in that
         ' form. The comparison is strict, so a vencimento modified at exactly that instant is not
         ' reported.
         strSql = strSql & "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.ModifiedOn & " > CONVERT(DATETIME,@DataAlteracao,105))  "
         strSql = strSql & "ORDER BY " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.ModifiedOn & " DESC "
         Dim DtTable As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("DataAlteracao", DataAlteracao))
         For Each row As DataRow In DtTable.Rows
            Dim eDocente As Boolean = False
            Dim IDVenc As Integer = DataRows.Try(row, "Pk_Vencimento", 0)
            Dim IDPessoa As Integer = DataRows.Try(row, "Pk_Pessoal", 0)
            Dim Numproc As Integer = DataRows.Try(row, "Numproc", 0)
            Dim NomePessoa As String = DataRows.Try(row, "Nome", "")
            Dim ModifiedOn As DateTime = DataRows.Try(row, "ModifiedOn", New DateTime(1900, 1, 1, 0, 0, 0))
            If Not row("Docente") Is DBNull.Value Then
               If Trim(row("Docente")) = "S" Then
                  eDocente = True
               End If
            End If
            Dim IDTipoFolha As Integer = DataRows.Try(row, "FonteFinanciamento", 0)
            ' The message is the modification time formatted by To_ddmmyyyyhhmmss, and the three
            ' numeric fields stay 0.
            Lista.Add(New DTOValidadorDadosFunc(IDVenc, IDPessoa, Numproc, NomePessoa, eDocente, 0, 0, 0, ModifiedOn.To_ddmmyyyyhhmmss()))
         Next
         Return Lista
      End Function

      ''' <summary>
      ''' Reports each guide whose Valor_Guia differs from the sum of its FF 111, 123, 153 and 242
      ''' values. The guide description goes in the name field, both amounts go in the message, and
      ''' all key fields are 0.
      ''' </summary>
      Public Function Check_DiferencasGuiasTotalSomaFF(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
         Dim Lista As New List(Of DTOValidadorDadosFunc)
         Dim GenServ As New UtilService()
         Dim UtilVenciVessel As New UtilVencimentosFolhas()
         Dim VencimentosService As New VencimentosService()


         If Mes > 12 Then
            Mes = CInt(Mid(Mes, 2, Len(CStr(Mes))))
         End If

         Dim ListaGuiasFiltro As List(Of DTOGuiaDescontoVencimento) = UtilVenciVessel.DaGuiasDescontosVencimentos(IDEscola, Ano, Mes, Global_.FFService.GetFF_111(Ano, ""), False)
         For Each guia In ListaGuiasFiltro
            ' Only the sum is rounded, to two decimals, and Valor_Guia is compared as stored. For
            ' example, 100.004 + 20.5 rounds to 120.5, so a guide of 120.50 passes, while a guide
            ' stored as 120.499 is reported.
            Dim Total As Double = Math.Round(guia._FF111Valor + guia._FF123Valor + guia._FF153Valor + guia._FF242Valor, 2)
            If (guia.Valor_Guia <> Total) Then
               Lista.Add(New DTOValidadorDadosFunc(0, 0, 0, guia.Descricao_Guia, False, 0, 0, 0, "Valor da Guia: " & guia.Valor_Guia & "€ ; Valor Total das FF's: " & Total & "€"))
            End If
         Next

         Return Lista
      End Function

      ''' <summary>
      ''' Returns the folha data reduced to its negative entries. A description item survives only
      ''' if at least one of its rubrics has a negative value in one of the eight Activ columns
      ''' checked, and it then keeps only those negative rubrics.
      ''' </summary>
      Public Function Check_AbonosNegativosFolhasVenc(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal TratarDiasHorarioIncompleto As Boolean, ByVal NIFEscola As String) As DTOFolhaVencimentos

         Dim dtMapa As DTOFolhaVencimentos = Nothing

         Dim UtilVenciVessel As New UtilVencimentosFolhas()
         dtMapa = UtilVenciVessel.DaDadosFolhaVencimentos(IDEscola, Ano, Mes, Global_.FFService.GetFF_111(Ano, ""), True, False, TratarDiasHorarioIncompleto, True, NIFEscola)

         Dim RemoverLista As New List(Of DTOFolhaVencimentosDescricao)
         For Each item In dtMapa.FolhaVenc_Descricao
            Dim NaoRegisto As Boolean = False
            Dim lista As New List(Of DTOFolhaVencDescrRubricas)
            For Each rubrica In item.FolhaVencDescr_Rubricas
               ' A rubric counts as negative when any one of the eight values is below zero. A
               ' value of exactly zero is allowed.
               If rubrica.Activ190_Valor < 0 OrElse _
                  rubrica.Activ191_Valor < 0 OrElse _
                  rubrica.Activ192_Valor < 0 OrElse _
                  rubrica.Activ197_Valor < 0 OrElse _
                  rubrica.Activ198_Valor < 0 OrElse _
                  rubrica.Activ199_Valor < 0 OrElse _
                  rubrica.Activ957_Valor < 0 OrElse _
                  rubrica.Activ519_Valor < 0 _
               Then
                  NaoRegisto = True
               Else
                  ' lista collects the rubrics without any negative value, and these are the ones
                  ' removed below.
                  lista.Add(rubrica)
               End If
            Next
            ' For example, an item with rubric A (Activ190_Valor = -5) and rubric B (all values 0
            ' or more) keeps only A. An item whose rubrics are all non-negative is queued for
            ' removal.
            If NaoRegisto Then
               Dim UltimoIndiceRubricas As Integer = lista.Count() - 1
               For i As Integer = 0 To UltimoIndiceRubricas
                  ' Removal waits until the inner loop has finished, so FolhaVencDescr_Rubricas is
                  ' never changed while the For Each is still enumerating it.
                  item.FolhaVencDescr_Rubricas.Remove(lista(i))
               Next
            Else
               RemoverLista.Add(item)
            End If
         Next
         ' For the same reason, items are removed only after the outer loop over
         ' FolhaVenc_Descricao has ended.
         Dim UltimoIndiceRemover As Integer = RemoverLista.Count() - 1
         For i As Integer = 0 To UltimoIndiceRemover
            dtMapa.FolhaVenc_Descricao.Remove(RemoverLista(i))
         Next
         Return dtMapa
      End Function

      ''' <summary>
      ''' Fetches the fund-request data once for the school, year and month. Returns the rubrics
      ''' that have a negative value in any of the eight Valor_Activ columns; rubrics whose values
      ''' are all zero or positive are left out.
      ''' </summary>
      Public Function Check_AbonosNegativosReqFundos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTORequisicaoFundosRubrica)
         Dim RetList As New List(Of DTORequisicaoFundosRubrica)

         Dim ReqFundosServ As New RequisicaoFundosService
         For Each rubrica In ReqFundosServ.DaDadosRequisicaoFundos(IDEscola, Ano, Mes, Global_.FFService.GetFF_111(Ano, ""), True, "", 0).ReqFundos_Rubricas
            If rubrica.Valor_Activ190 < 0 OrElse _
                  rubrica.Valor_Activ191 < 0 OrElse _
                  rubrica.Valor_Activ192 < 0 OrElse _
                  rubrica.Valor_Activ197 < 0 OrElse _
                  rubrica.Valor_Activ198 < 0 OrElse _
                  rubrica.Valor_Activ199 < 0 OrElse _
                  rubrica.Valor_Activ957 < 0 OrElse _
                  rubrica.Valor_Activ519 < 0 _
               Then
               RetList.Add(rubrica)
            End If
         Next

         Return RetList
      End Function

   End Class
End Namespace
