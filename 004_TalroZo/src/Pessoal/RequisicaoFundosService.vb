Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>
''' The month's funds request (RequisicaoFundos) and plan of use of funds (PlanoAplicacaoVerbas) of a
''' funding source: the rubrics of the month's pay sheets, by activity, as the sheets hold them.
''' </summary>
Public Class RequisicaoFundosService

    ''' <summary>
    ''' Used by every query and delete in this class except the export-date lookup, which reads the
    ''' payroll database instead.
    ''' </summary>
    Private Shared ReadOnly Cn As String = SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal

    ''' <summary>The stored funds request of the month and source; 0 when none.</summary>
    Public Function DaIDRequisicaoFundos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer) As Integer
        ' Matches school, year, month and source. The source is bound as text, the same form
        ' GravaRequisicaoFundos writes with CStr(FF), so a header saved there is found here and a
        ' later save updates it instead of adding a second header for the month.
        Dim T As DataTable = SQL.Q(Cn, "SELECT TOP 1 " & RequisicaoFundo.Columns.Pk_RequisicaoFundos & " FROM " & Tables.RequisicaoFundo & " WHERE (" & RequisicaoFundo.Columns.Fk_Escola & " = @IDEscola) AND (" &
                                   RequisicaoFundo.Columns.Ano & " = @Ano) AND (" & RequisicaoFundo.Columns.Mes & " = @Mes) AND (" & RequisicaoFundo.Columns.FonteFinanciamento & " = @FF)",
                                   SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FF", CStr(FF)))
        ' 0 stands for "no stored request": DaDadosRequisicaoFundos then skips loading
        ' observations, and ApagaRequisicaoFundos does nothing.
        If T.Rows.Count = 0 Then Return 0
        Return T.Rows(0).Try(RequisicaoFundo.Columns.Pk_RequisicaoFundos, 0)
    End Function

    ''' <summary>The stored plan of use of funds of the month and source; 0 when none.</summary>
    Public Function DaIDPlanoAplicacaoVerbas(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer) As Integer
        ' Same lookup as for the funds request but on the plan table. GravaPlanoAplicacaoVebas
        ' uses it to reopen the month's plan header, and DaDadosPlanoAplicacaoVerbas uses it to
        ' fill the plan's key.
        Dim T As DataTable = SQL.Q(Cn, "SELECT TOP 1 " & PlanoAplicacaoVerba.Columns.Pk_PlanoAplicacaoVerbas & " FROM " & Tables.PlanoAplicacaoVerba & " WHERE (" & PlanoAplicacaoVerba.Columns.Fk_Escola & " = @IDEscola) AND (" &
                                   PlanoAplicacaoVerba.Columns.Ano & " = @Ano) AND (" & PlanoAplicacaoVerba.Columns.Mes & " = @Mes) AND (" & PlanoAplicacaoVerba.Columns.FonteFinanciamento & " = @FF)",
                                   SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FF", CStr(FF)))
        If T.Rows.Count = 0 Then Return 0
        Return T.Rows(0).Try(PlanoAplicacaoVerba.Columns.Pk_PlanoAplicacaoVerbas, 0)
    End Function

    ''' <summary>The highest funds request number of the school's year (0 when none).</summary>
    Public Function GetUltimoNumeroRequisicaoFundos(ByVal IDEscola As Integer, ByVal Ano As Integer) As Integer
        ' ISNULL(MAX, 0) makes the query return exactly one row even when the school has no
        ' request that year, so Rows(0) always exists. The maximum spans every month and source of
        ' the year; requests numbered 3 and 7 give 7.
        Return SQL.Q(Cn, "SELECT ISNULL(MAX(" & RequisicaoFundo.Columns.NumeroRequisicao & "), 0) AS Numero FROM " & Tables.RequisicaoFundo & " WHERE (" & RequisicaoFundo.Columns.Fk_Escola & " = @IDEscola) AND (" &
                         RequisicaoFundo.Columns.Ano & " = @Ano)", SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano)).Rows(0).Try("Numero", 0)
    End Function

    ''' <summary>
    ''' When the month's funds request was last exported (the exports' report, RelatorioExportacaoFicheiros,
    ''' its successful "RequisicaoFundos" entries); "" when never.
    ''' </summary>
    Public Function DaUltimaDataExportacaoRequisicaoFundos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As String
        ' Filters only on type, year, month and success. MAX over the matching rows gives the
        ' latest export.
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP,
                                   "SELECT MAX(" & InovarDal.DALVENC.RelatorioExportacaoFicheiro.Columns.Data & ") AS Data FROM " & InovarDal.DALVENC.Tables.RelatorioExportacaoFicheiro &
                                   " WHERE (" & InovarDal.DALVENC.RelatorioExportacaoFicheiro.Columns.Tipo & " = @Tipo) AND (" & InovarDal.DALVENC.RelatorioExportacaoFicheiro.Columns.Ano & " = @Ano) AND (" &
                                   InovarDal.DALVENC.RelatorioExportacaoFicheiro.Columns.Mes & " = @Mes) AND (" & InovarDal.DALVENC.RelatorioExportacaoFicheiro.Columns.Sucesso & " = 1)",
                                   SQL.Parameter("Tipo", "RequisicaoFundos"), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
        ' An aggregate with no matching rows still returns one row, holding a NULL, so the NULL
        ' test is what catches "never exported".
        If T.Rows.Count = 0 OrElse IsDBNull(T.Rows(0)("Data")) Then Return ""
        Return CDate(T.Rows(0)("Data")).ToString("dd-MM-yyyy")
    End Function

    ''' <summary>
    ''' The month's funds request of a source: the rubrics of the month's pay sheets (stored, else worked out)
    ''' summed by rubric and activity.
    ''' </summary>
    Public Function DaDadosRequisicaoFundos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal EscolaContinente As Boolean,
                                            ByVal Utilizador As String, ByVal NumeroRequisicao As Integer) As DTORequisicaoFundos
        ' The pay sheets of the month and source supply every rubric line. Lines from all sheet
        ' descriptions are flattened and then grouped by rubric, so each rubric appears once in
        ' the request whatever number of descriptions it occurs in.
        Dim Folhas As DTOFolhaVencimentos = (New UtilVencimentosFolhas).DaDadosFolhaVencimentos(IDEscola, Ano, Mes, FF, EscolaContinente, False, False, True, "")
        Dim Rubricas As New List(Of DTORequisicaoFundosRubrica)
        ' Each activity column is summed separately within the group. For example, two lines of
        ' the same rubric with 10 and 5 under activity 190 give one row with 15 there.
        For Each G In Folhas.FolhaVenc_Descricao.SelectMany(Function(d) d.FolhaVencDescr_Rubricas).GroupBy(Function(r) r.FK_Rubrica)
            Dim R As New DTORequisicaoFundosRubrica With {.FK_Rubrica = G.Key,
                .Valor_Activ190 = G.Sum(Function(x) x.Activ190_Valor), .Valor_Activ191 = G.Sum(Function(x) x.Activ191_Valor), .Valor_Activ192 = G.Sum(Function(x) x.Activ192_Valor),
                .Valor_Activ197 = G.Sum(Function(x) x.Activ197_Valor), .Valor_Activ198 = G.Sum(Function(x) x.Activ198_Valor), .Valor_Activ199 = G.Sum(Function(x) x.Activ199_Valor),
                .Valor_Activ957 = G.Sum(Function(x) x.Activ957_Valor), .Valor_Activ519 = G.Sum(Function(x) x.Activ519_Valor)}
            ' Only the rubric total is rounded to two decimals; the per-activity sums keep the raw
            ' doubles. For example, 0.1 + 0.2 sums to 0.30000000000000004 and is stored as 0.3.
            R.Valor_Rubrica = GLOBAL_.UtilService.Arredonda(G.Sum(Function(x) x.Valor_Total), 2)
            Rubricas.Add(R)
        Next
        ' Only the key and the observations come from the stored request. Rubric values are always
        ' recomputed from the pay sheets, so values saved earlier are never read back here.
        Dim ID As Integer = DaIDRequisicaoFundos(IDEscola, Ano, Mes, FF)
        ' The header is opened only when a stored request exists (ID not 0); otherwise the
        ' observations are "".
        Dim Obs As String = If(ID = 0, "", New RequisicaoFundo(ID).Observacoes)
        Return New DTORequisicaoFundos With {.PK_RequisicaoFundos = ID, .Fonte_Financiamento = FF, .Numero_Requisicao = CStr(NumeroRequisicao), .Observacoes_Requisicao = Obs, .ReqFundos_Rubricas = Rubricas}
    End Function

    ''' <summary>The month's plan of use of funds of a source: the same rubrics as its funds request.</summary>
    Public Function DaDadosPlanoAplicacaoVerbas(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer) As DTOPlanoAplicacaoVerbas
        ' The plan always builds its rubrics as a mainland school with request number 0, and keeps
        ' only the rubric list of the result.
        Dim Req As DTORequisicaoFundos = DaDadosRequisicaoFundos(IDEscola, Ano, Mes, FF, True, "", 0)
        Return New DTOPlanoAplicacaoVerbas With {.PK_PlanoAplicacaoVerbas = DaIDPlanoAplicacaoVerbas(IDEscola, Ano, Mes, FF), .Fonte_Financiamento = FF, .AplicacaoVerbas_Rubricas = Req.ReqFundos_Rubricas}
    End Function

    ''' <summary>Stores the month's funds request (its header and rubrics by activity).</summary>
    Public Sub GravaRequisicaoFundos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal NumeroRequisicao As Integer, ByVal Observacoes As String,
                                     ByVal Rubricas As List(Of DTORequisicaoFundosRubrica), ByVal Utilizador As String)
        ' The existing header of the month and source is reopened by its key, so saving again
        ' overwrites its number and observations.
        Dim R As New RequisicaoFundo(DaIDRequisicaoFundos(IDEscola, Ano, Mes, FF))
        R.Fk_Escola = IDEscola
        R.Ano = Ano
        R.Mes = Mes
        R.FonteFinanciamento = CStr(FF)
        R.NumeroRequisicao = NumeroRequisicao
        R.Observacoes = Observacoes
        ' The header is saved before its rubrics because each rubric row takes
        ' R.Pk_RequisicaoFundos, read after this save, as its foreign key.
        R.Save(Utilizador)
        For Each L As DTORequisicaoFundosRubrica In Rubricas
            ' Rubric rows are opened by the key the DTO carries, not looked up by rubric as the
            ' header is looked up by month and source. Rows built by DaDadosRequisicaoFundos set
            ' no key of their own.
            Dim RR As New RequisicaoFundosRubrica(L.PK_RequisicaoFundosRubrica)
            RR.Fk_RequisicaoFundos = R.Pk_RequisicaoFundos
            RR.Fk_Rubrica = L.FK_Rubrica
            ' The rubric's name is copied from the rubric table at save time, so the stored row
            ' keeps the name as it was then.
            RR.Descricao = New TabelaRubrica(L.FK_Rubrica).Designacao
            RR.Activ190Valor = L.Valor_Activ190
            RR.Activ191Valor = L.Valor_Activ191
            RR.Activ192Valor = L.Valor_Activ192
            RR.Activ197Valor = L.Valor_Activ197
            RR.Activ198Valor = L.Valor_Activ198
            RR.Activ199Valor = L.Valor_Activ199
            RR.Activ957Valor = L.Valor_Activ957
            RR.Activ519Valor = L.Valor_Activ519
            RR.Save(Utilizador)
        Next
    End Sub

    ''' <summary>
    ''' Stores the month's plan of use of funds: per rubric the month's charges, and what was requested and
    ''' spent in the year up to the month (the year's stored funds requests of the source, this one included).
    ''' </summary>
    Public Sub GravaPlanoAplicacaoVebas(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal Rubricas As List(Of DTORequisicaoFundosRubrica), ByVal Utilizador As String)
        ' The plan header is reopened by month and source, like the funds request header in
        ' GravaRequisicaoFundos.
        Dim P As New PlanoAplicacaoVerba(DaIDPlanoAplicacaoVerbas(IDEscola, Ano, Mes, FF))
        P.Fk_Escola = IDEscola
        P.Ano = Ano
        P.Mes = Mes
        P.FonteFinanciamento = CStr(FF)
        P.Save(Utilizador)
        Dim RF As String = Tables.RequisicaoFundosRubrica, RQ As String = Tables.RequisicaoFundo
        ' Each stored rubric row adds its eight activity values, with ISNULL turning a missing
        ' value into 0 so that a single NULL does not void the row. Rows are taken from every
        ' stored request of the school, year and source up to this month and grouped by rubric.
        ' For example, 100 in month 1 and 150 in month 2 give 250 when month 2 is saved.
        Dim S As String = "SELECT " & RF & "." & RequisicaoFundosRubrica.Columns.Fk_Rubrica & " AS FK_Rubrica, SUM(ISNULL(" & RF & "." & RequisicaoFundosRubrica.Columns.Activ190Valor & ",0) + ISNULL(" &
                          RF & "." & RequisicaoFundosRubrica.Columns.Activ191Valor & ",0) + ISNULL(" & RF & "." & RequisicaoFundosRubrica.Columns.Activ192Valor & ",0) + ISNULL(" &
                          RF & "." & RequisicaoFundosRubrica.Columns.Activ197Valor & ",0) + ISNULL(" & RF & "." & RequisicaoFundosRubrica.Columns.Activ198Valor & ",0) + ISNULL(" &
                          RF & "." & RequisicaoFundosRubrica.Columns.Activ199Valor & ",0) + ISNULL(" & RF & "." & RequisicaoFundosRubrica.Columns.Activ957Valor & ",0) + ISNULL(" &
                          RF & "." & RequisicaoFundosRubrica.Columns.Activ519Valor & ",0)) AS Total FROM " & RF & " INNER JOIN " & RQ & " ON " & RQ & "." & RequisicaoFundo.Columns.Pk_RequisicaoFundos & " = " &
                          RF & "." & RequisicaoFundosRubrica.Columns.Fk_RequisicaoFundos & " WHERE (" & RQ & "." & RequisicaoFundo.Columns.Fk_Escola & " = @IDEscola) AND (" & RQ & "." & RequisicaoFundo.Columns.Ano &
                          " = @Ano) AND (" & RQ & "." & RequisicaoFundo.Columns.FonteFinanciamento & " = @FF) AND (" & RQ & "." & RequisicaoFundo.Columns.Mes & " <= @Mes) GROUP BY " & RF & "." & RequisicaoFundosRubrica.Columns.Fk_Rubrica
        ' The source is bound as text to match the stored request headers.
        Dim Acumulado As DataTable = SQL.Q(Cn, S, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("FF", CStr(FF)), SQL.Parameter("Mes", Mes))
        For Each L As DTORequisicaoFundosRubrica In Rubricas
            Dim FKRubrica As Integer = L.FK_Rubrica
            ' A rubric with no stored request rows sums to 0. This month's request must be saved
            ' before the plan for its values to enter the accumulated total.
            Dim Acum As Double = Acumulado.Rows.Cast(Of DataRow).Where(Function(r) r.Try("FK_Rubrica", 0) = FKRubrica).Sum(Function(r) r.Try(Of Double)("Total", 0))
            ' Each rubric row is created here without a key, unlike the request's rubric rows,
            ' which are opened by the DTO's key.
            Dim PR As New PlanoAplicacaoVerbasRubrica()
            PR.Fk_PlanoAplicacaoVerbas = P.Pk_PlanoAplicacaoVerbas
            PR.Fk_Rubrica = FKRubrica
            PR.Descricao = New TabelaRubrica(FKRubrica).Designacao
            ' The month's charge is the rounded total from the pay sheets, while the accumulated
            ' figures come from the stored activity values of the requests.
            PR.EncargosMes = L.Valor_Rubrica
            ' Requested-to-date and spent-to-date are both set from the same accumulated sum,
            ' rounded to two decimals.
            PR.RequisitadoAcumulado = GLOBAL_.UtilService.Arredonda(Acum, 2)
            PR.DispendidoAcumulado = GLOBAL_.UtilService.Arredonda(Acum, 2)
            PR.Save(Utilizador)
        Next
    End Sub

    ''' <summary>Deletes a stored funds request (its rubrics, then its header).</summary>
    Public Sub ApagaRequisicaoFundos(ByVal IDRequisicaoFundos As Integer, ByVal Utilizador As String)
        ' 0 is the "none" value returned by DaIDRequisicaoFundos, so passing its result straight
        ' in does nothing when no request is stored.
        If IDRequisicaoFundos = 0 Then Exit Sub
        ' Rubric rows are deleted before the header because they reference it through
        ' Fk_RequisicaoFundos; the reverse order would leave rubric rows pointing to a missing
        ' header.
        SQL.X(Cn, "DELETE FROM " & Tables.RequisicaoFundosRubrica & " WHERE " & RequisicaoFundosRubrica.Columns.Fk_RequisicaoFundos & " = @ID", SQL.Parameter("ID", IDRequisicaoFundos))
        SQL.X(Cn, "DELETE FROM " & Tables.RequisicaoFundo & " WHERE " & RequisicaoFundo.Columns.Pk_RequisicaoFundos & " = @ID", SQL.Parameter("ID", IDRequisicaoFundos))
    End Sub

    ''' <summary>Deletes a stored plan of use of funds (its rubrics, then its header).</summary>
    Public Sub ApagaPlanoAplicacaoVerbas(ByVal IDPlanoAplicacaoVerbas As Integer, ByVal Utilizador As String)
        ' 0 is the "none" value returned by DaIDPlanoAplicacaoVerbas, so passing its result
        ' straight in does nothing when no plan is stored.
        If IDPlanoAplicacaoVerbas = 0 Then Exit Sub
        ' Plan rubric rows go first for the same reason as the request's: they reference the plan
        ' header through Fk_PlanoAplicacaoVerbas.
        SQL.X(Cn, "DELETE FROM " & Tables.PlanoAplicacaoVerbasRubrica & " WHERE " & PlanoAplicacaoVerbasRubrica.Columns.Fk_PlanoAplicacaoVerbas & " = @ID", SQL.Parameter("ID", IDPlanoAplicacaoVerbas))
        SQL.X(Cn, "DELETE FROM " & Tables.PlanoAplicacaoVerba & " WHERE " & PlanoAplicacaoVerba.Columns.Pk_PlanoAplicacaoVerbas & " = @ID", SQL.Parameter("ID", IDPlanoAplicacaoVerbas))
    End Sub

End Class
End Namespace
