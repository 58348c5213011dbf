Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>
''' The pay sheets of a month and funding source (FolhasVencimentos): one sheet per bond (or one for all
''' when the year keeps a single sheet) with the payslips' allowances summed by rubric, staff kind and
''' activity, then the employer's CGA and Social Security sheets; their deductions; and their store.
''' </summary>
Partial Public Class UtilVencimentosFolhas

    ''' <summary>
    ''' Every SQL.Q and SQL.X call in this part of the class goes through this one connection
    ''' string, so all of them read and write the same database.
    ''' </summary>
    Private Shared ReadOnly CnFolhas As String = SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal

#Region "Vínculos"
    ''' <summary>The bond (ME_Acessos) a sheet is named after; 0 when no bond has that name.</summary>
    Public Function GetPKVinculoPelaDescricaoFolha(ByVal DescricaoFolha As String) As Integer
        ' The trimmed name is passed as a parameter and can match either the VinculoContinente or
        ' the VinculoIlhas column. TOP 1 has no ORDER BY, so if several bonds share the name, the
        ' query does not fix which key comes back.
        Dim T As DataTable = SQL.Q(CnFolhas, "SELECT TOP 1 " & Me_Acesso.Columns.Pk_MEAcessos & " FROM " & Tables.Me_Acesso & " WHERE (" & Me_Acesso.Columns.VinculoContinente & " = @Nome) OR (" &
                                   Me_Acesso.Columns.VinculoIlhas & " = @Nome)", SQL.Parameter("Nome", Trim(DescricaoFolha)))
        ' An unknown or blank name gives 0. Callers then filter payslips by Fk_Vinculo = 0.
        If T.Rows.Count = 0 Then Return 0
        Return T.Rows(0).Try(Me_Acesso.Columns.Pk_MEAcessos, 0)
    End Function

    ''' <summary>"S" when the people paid under the bond a sheet is named after are mostly teachers, else "N".</summary>
    Public Function CheckVinculoDocentePelaDescricaoFolha(ByVal DescricaoFolha As String) As String
        ' The name is resolved first. A name that matches no bond gives 0, and the count below
        ' then runs over payslips whose bond key is 0.
        Dim IDVinculo As Integer = GetPKVinculoPelaDescricaoFolha(DescricaoFolha)
        ' Payslips of the bond are grouped by the person's Docente value and counted, and ORDER BY
        ' Total DESC with TOP 1 keeps the largest group. Example: 30 rows with "S" and 12 with "N"
        ' give "S". The WHERE clause filters only on the bond, so rows from every school and year
        ' are counted.
        Dim T As DataTable = SQL.Q(CnFolhas, "SELECT TOP 1 " & Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " AS Docente, COUNT(*) AS Total FROM " & Tables.Vencimento &
                                   " INNER JOIN " & Tables.Pessoal & " ON " & Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " = " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal &
                                   " WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Vinculo & " = @IDVinculo) GROUP BY " & Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " ORDER BY Total DESC",
                                   SQL.Parameter("IDVinculo", IDVinculo))
        ' With no payslips under the bond, the answer defaults to "N".
        If T.Rows.Count = 0 Then Return "N"
        ' The winning value is trimmed, and only "S" gives "S". A group of null or any other
        ' Docente value gives "N".
        Return If(Trim(T.Rows(0).Try("Docente", "")) = "S", "S", "N")
    End Function
#End Region

#Region "Cálculo"
    ''' <summary>The column of a sheet's rubric an activity goes to (0 to 7: 190, 191, 192, 197, 198, 199, 957, 519), as the CGA employer sheet sorts them; -1 for none.</summary>
    Private Shared Function ColunaActividade(ByVal Actividade As Integer, ByVal Ano As Integer, ByVal NIFEscola As String) As Integer
        ' Select Case tests the Cases in order and takes the first match, and most of them are
        ' looked up for the year. Example: Actividade 192 matches the third Case and goes to
        ' column 2. If a yearly lookup returned 191, that activity would still land in column 0
        ' because the 190 Case is tested first.
        Select Case Actividade
            Case GLOBAL_.ActivService.GetAtiv_190(Ano) : Return 0
            Case 191 : Return 1
            Case 192, GLOBAL_.ActivService.GetAtiv_191_192(Ano, NIFEscola) : Return 2
            Case GLOBAL_.ActivService.GetAtiv_197(Ano) : Return 3
            Case GLOBAL_.ActivService.GetAtiv_198(Ano) : Return 4
            Case GLOBAL_.ActivService.GetAtiv_199(Ano) : Return 5
            Case 957 : Return 6
            Case GLOBAL_.ActivService.GetAtiv_519(Ano) : Return 7
        End Select
        ' Every caller skips a -1 column, so a value on an activity outside these eight is dropped
        ' from all totals.
        Return -1
    End Function

    ''' <summary>A sheet's rubric line from its eight activity values (rounded to cents), with the rubric's data.</summary>
    Private Shared Function LinhaRubrica(ByVal PK As Integer, ByVal FKRubrica As Integer, ByVal Docente As Boolean, ByVal V() As Double) As DTOFolhaVencDescrRubricas
        ' The rubric is loaded by key to supply its classification, name, abbreviation and
        ' back-pay flag.
        Dim R As New TabelaRubrica(FKRubrica)
        ' Each of the eight values is rounded to cents before the total is taken, so the total
        ' always equals the sum of the shown columns. Example: 1.004 and 2.004 become 1.00 and
        ' 2.00, and the total is 3.00, not the 3.01 that 3.008 would round to.
        Dim A() As Double = V.Select(Function(x) GLOBAL_.UtilService.Arredonda(x, 2)).ToArray()
        ' The constructor takes columns 0 to 6, then the total, then column 7. V must therefore
        ' hold at least eight values.
        Return New DTOFolhaVencDescrRubricas(PK, FKRubrica, R.ClassificacaoEconomica, R.Designacao, R.Abreviatura, Docente, R.Retroactivo, A(0), A(1), A(2), A(3), A(4), A(5), A(6),
                                             GLOBAL_.UtilService.Arredonda(A.Sum(), 2), A(7))
    End Function

    ''' <summary>Whether the school keeps a single pay sheet in the year (VencimentosAnoMesActivo), as new manual sheets read it.</summary>
    Private Shared Function FolhaUnicaNoAno(ByVal IDEscola As Integer, ByVal Ano As Integer) As Boolean
        ' Only active rows for the school and calendar year are read. TOP 1 has no ORDER BY, so if
        ' several active rows exist, the one read is not fixed.
        Dim T As DataTable = SQL.Q(CnFolhas, "SELECT TOP 1 " & VencimentosAnoMesActivo.Columns.FolhaVencimentosUnica & " FROM " & Tables.VencimentosAnoMesActivo & " WHERE (" &
                                   VencimentosAnoMesActivo.Columns.Fk_Escola & " = @IDEscola) AND (" & VencimentosAnoMesActivo.Columns.AnoCivil & " = @Ano) AND (" & VencimentosAnoMesActivo.Columns.Activo & " <> 0)",
                                   SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano))
        ' A year with no active row, or a null flag, counts as not single-sheet.
        Return T.Rows.Count > 0 AndAlso T.Rows(0).Try(VencimentosAnoMesActivo.Columns.FolhaVencimentosUnica, False)
    End Function

    ''' <summary>
    ''' Works out the month's sheets of a funding source from the stored payslips: one per bond (one for all
    ''' in a single-sheet year) with the allowances by rubric, teacher or not, and activity; then the employer
    ''' CGA and Social Security sheets when they have a value. Numbered after the year's last sheet.
    ''' </summary>
    Public Function CalculaFolhaVencimentos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal EscolaContinente As Boolean,
                                            ByVal TratarDiasHorarioIncompleto As Boolean, ByVal ValidarValoresNegativos As Boolean, ByVal NIFEscola As String) As DTOFolhaVencimentos
        Dim V As String = Tables.Vencimento, P As String = Tables.Pessoal, VA As String = Tables.VencimentosAbono, MA As String = Tables.Me_Acesso
        ' Rows are grouped by bond, allowance, activity and raw Docente, and allowance values of
        ' zero are excluded. MAX only carries one bond name per group. The LEFT JOIN keeps
        ' payslips whose bond has no ME_Acessos row, with a null name.
        Dim S As String = "SELECT " & V & "." & Vencimento.Columns.Fk_Vinculo & " AS IDVinculo, MAX(" & MA & "." & Me_Acesso.Columns.VinculoContinente & ") AS Vinculo, " & VA & "." & VencimentosAbono.Columns.Fk_Abono & " AS IDAbono, " &
                          V & "." & Vencimento.Columns.Actividade & " AS Actividade, " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " AS Docente, SUM(" & VA & "." & VencimentosAbono.Columns.Valor & ") AS Valor" &
                          " FROM " & VA & " INNER JOIN " & V & " ON " & V & "." & Vencimento.Columns.Pk_Vencimento & " = " & VA & "." & VencimentosAbono.Columns.Fk_Vencimento &
                          " INNER JOIN " & P & " ON " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " = " & V & "." & Vencimento.Columns.Fk_Pessoal &
                          " LEFT JOIN " & MA & " ON " & MA & "." & Me_Acesso.Columns.Pk_MEAcessos & " = " & V & "." & Vencimento.Columns.Fk_Vinculo &
                          " WHERE (" & V & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & V & "." & Vencimento.Columns.Mes & " = @Mes) AND (" &
                          V & "." & Vencimento.Columns.FonteFinanciamento & " = @FF) AND (" & VA & "." & VencimentosAbono.Columns.Valor & " <> 0)" &
                          " GROUP BY " & V & "." & Vencimento.Columns.Fk_Vinculo & ", " & VA & "." & VencimentosAbono.Columns.Fk_Abono & ", " & V & "." & Vencimento.Columns.Actividade & ", " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente
        Dim T As DataTable = SQL.Q(CnFolhas, S, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FF", FF))
        Dim Unica As Boolean = FolhaUnicaNoAno(IDEscola, Ano)
        ' Numbering continues from GetUltimoNumeroFolha. Each sheet kept below increments Numero
        ' before using it, so the first new sheet gets that value plus one.
        Dim Numero As Integer = GetUltimoNumeroFolha(IDEscola, Ano)
        Dim Folhas As New List(Of DTOFolhaVencimentosDescricao)

        ' In a single-sheet year every row gets key 0, giving one group. Otherwise rows are
        ' grouped by IDVinculo, and a null bond falls into key 0 as well.
        Dim Grupos = T.Rows.Cast(Of DataRow).GroupBy(Function(r) If(Unica, 0, r.Try("IDVinculo", 0)))
        For Each G In Grupos
            Dim Linhas As New List(Of DTOFolhaVencDescrRubricas)
            ' Each line is one allowance for one staff kind. Docente is trimmed here, so "S" and
            ' "S " merge, and any other value counts as non-teaching.
            For Each R In G.GroupBy(Function(x) Tuple.Create(x.Try("IDAbono", 0), Trim(x.Try("Docente", "")) = "S"))
                ' Valores(7) holds eight slots, indexes 0 to 7, matching the columns from
                ' ColunaActividade.
                Dim Valores(7) As Double
                For Each L As DataRow In R
                    Dim C As Integer = ColunaActividade(L.Try("Actividade", 0), Ano, NIFEscola)
                    ' Example: 100 on the activity mapped to column 0 and 50 on activity 957 give
                    ' Valores(0) = 100 and Valores(6) = 50, so the line total is 150.
                    If C >= 0 Then Valores(C) += L.Try(Of Double)("Valor", 0)
                Next
                Dim Linha As DTOFolhaVencDescrRubricas = LinhaRubrica(0, R.Key.Item1, R.Key.Item2, Valores)
                ' A line is dropped when its rounded total is zero, even if single columns are
                ' not. Example: +50 in one column and -50 in another give a total of 0.
                If Linha.Valor_Total <> 0 Then Linhas.Add(Linha)
            Next
            ' A bond with no kept lines gets no sheet and uses no number.
            If Linhas.Count = 0 Then Continue For
            Numero += 1
            ' Non-single sheets are named after the bond. The name is "" when the LEFT JOIN found
            ' no bond row.
            Dim Nome As String = If(Unica, "Folha de Vencimentos", G.First().Try("Vinculo", ""))
            ' The sheet value is the rounded sum of its line totals. The bond key is 0 on a single
            ' sheet.
            Folhas.Add(New DTOFolhaVencimentosDescricao(0, G.Key, Nome, False, False, False, Numero, GLOBAL_.UtilService.Arredonda(Linhas.Sum(Function(x) x.Valor_Total), 2), "", Linhas, True))
        Next

        ' The CGA calculation receives the distinct activities seen in all allowance rows, across
        ' every bond, as a one-column table.
        Dim Actividades As New DataTable
        Actividades.Columns.Add("Actividade", GetType(Integer))
        For Each A As Integer In T.Rows.Cast(Of DataRow).Select(Function(r) r.Try("Actividade", 0)).Distinct()
            Actividades.Rows.Add(A)
        Next
        Dim DSActividades As New DataSet
        DSActividades.Tables.Add(Actividades)

        ' The CGA sheet is offered the next number. Numero advances only if the sheet is kept.
        Dim CGA As DTOFolhaVencimentosDescricao = CalculaFolhasEntidadePatronalCGA(IDEscola, Ano, Mes, FF, Numero + 1, DSActividades, 0, NIFEscola)
        If CGA IsNot Nothing AndAlso CGA.Valor_Folha <> 0 Then
            Numero += 1
            CGA.EntidadePatronal_CGA = True
            Folhas.Add(CGA)
        End If
        ' Social Security takes the number after the CGA sheet if that was kept. It gets no
        ' activity table, and Numero is not advanced afterwards because nothing else is numbered.
        Dim SS As DTOFolhaVencimentosDescricao = CalculaFolhasEntidadePatronalSS(IDEscola, Ano, Mes, FF, Numero + 1, Nothing, TratarDiasHorarioIncompleto, ValidarValoresNegativos, NIFEscola)
        If SS IsNot Nothing AndAlso SS.Valor_Folha <> 0 Then
            SS.EntidadePatronal_SS = True
            Folhas.Add(SS)
        End If
        ' The result has key 0 and is not stored. GravaFolhaVencimentos is what writes it.
        Return New DTOFolhaVencimentos(0, Ano, Mes, FF, Unica, Folhas)
    End Function

    ''' <summary>
    ''' The employer's Social Security for one staff kind ("S" teachers, "N" others) by activity: each Social
    ''' Security line's pay (DSTributacao) and each CGA line of staff also covered by Social Security
    ''' (DSVencimentos) times the payslip's employer rate. Back pay (Retroactivo) is what refers to an earlier
    ''' year. Nothing when it comes to zero; ValidarValoresNegativos leaves out negative activity values.
    ''' </summary>
    Public Function CalculaFolhasEntPatronalSSParcias(ByVal DSActividades As DataSet, ByVal DSTributacao As DataSet, ByVal DSVencimentos As DataSet, ByVal Ano As Integer, ByVal Docente As String,
                                                      ByVal IDRubrica As Integer, ByVal Retroactivo As Boolean, ByVal ValidarValoresNegativos As Boolean, ByVal NIFEscola As String) As DTOFolhaVencDescrRubricas
        Dim Valores(7) As Double
        ' A rate above 1 is read as a percentage. Example: 23.75 becomes 0.2375, while 0.2375 or
        ' exactly 1 is used as it stands.
        Dim Taxa = Function(r As DataRow) As Double
                       Dim t As Double = r.Try(Of Double)(Vencimento.Columns.TaxaEntidadeSS, 0)
                       Return If(t > 1, t / 100, t)
                   End Function
        If DSTributacao IsNot Nothing AndAlso DSTributacao.Tables.Count > 0 Then
            For Each R As DataRow In DSTributacao.Tables(0).Rows
                ' Only rows whose trimmed Docente equals the requested kind count. A row with an
                ' empty or null Docente matches neither "S" nor "N".
                If Trim(R.Try(InovarDal.DALPESSOAL.Pessoal.Columns.Docente, "")) <> Docente Then Continue For
                Dim AnoRef As Integer = 0
                ' The year comes from the first four characters of AnoMesReferencia. An empty or
                ' non-numeric value leaves AnoRef at 0, which is below Ano, so the row counts as
                ' back pay.
                Integer.TryParse(Left(R.Try(Of String)(VencimentosDescontosSegSocial.Columns.AnoMesReferencia, ""), 4), AnoRef)
                ' A row is kept when "earlier year" equals Retroactivo, so each row lands in
                ' exactly one of the two calls. Example: for year N, a reference starting with N-1
                ' counts only when Retroactivo is True.
                If (AnoRef < Ano) <> Retroactivo Then Continue For
                Dim C As Integer = ColunaActividade(R.Try(Vencimento.Columns.Actividade, 0), Ano, NIFEscola)
                ' A negative SinalDias flips the amount, and zero or positive keeps it. Example:
                ' ValorAbono 1000, rate 23.75 and SinalDias -3 give -237.50.
                Dim Sinal As Double = If(R.Try(Of Double)(VencimentosDescontosSegSocial.Columns.SinalDias, 0) < 0, -1, 1)
                If C >= 0 Then Valores(C) += Sinal * R.Try(Of Double)(VencimentosDescontosSegSocial.Columns.ValorAbono, 0) * Taxa(R)
            Next
        End If
        If DSVencimentos IsNot Nothing AndAlso DSVencimentos.Tables.Count > 0 Then
            For Each R As DataRow In DSVencimentos.Tables(0).Rows
                If Trim(R.Try(InovarDal.DALPESSOAL.Pessoal.Columns.Docente, "")) <> Docente Then Continue For
                ' CGA rows with no DataEfeito are skipped in both the back-pay and the current
                ' call.
                If IsDBNull(R(VencimentosDescontosCGA.Columns.DataEfeito)) Then Continue For
                If (CDate(R(VencimentosDescontosCGA.Columns.DataEfeito)).Year < Ano) <> Retroactivo Then Continue For
                Dim C As Integer = ColunaActividade(R.Try(Vencimento.Columns.Actividade, 0), Ano, NIFEscola)
                ' CGA remuneration has no sign adjustment. Only the rate scales it.
                If C >= 0 Then Valores(C) += R.Try(Of Double)(VencimentosDescontosCGA.Columns.Remuneracao, 0) * Taxa(R)
            Next
        End If
        ' When validation is on, each negative column is clamped to zero before the total is
        ' taken, so a negative activity cannot lower the line.
        If ValidarValoresNegativos Then
            For i As Integer = 0 To 7
                If Valores(i) < 0 Then Valores(i) = 0
            Next
        End If
        Dim Linha As DTOFolhaVencDescrRubricas = LinhaRubrica(0, IDRubrica, Docente = "S", Valores)
        ' The back-pay flag is set on the line after it is built, because LinhaRubrica takes it
        ' from the rubric itself.
        Linha.Rubrica_Retroactivo = Retroactivo
        ' The check uses the total rounded in LinhaRubrica. Sub-cent sums therefore also give
        ' Nothing.
        If Linha.Valor_Total = 0 Then Return Nothing
        Return Linha
    End Function
#End Region

#Region "Guardadas"
    ''' <summary>
    ''' The month's sheets of a funding source: the stored ones (unless Recalcular), else, when
    ''' CalculaSeNaoGravada, worked out now (not stored); an empty set otherwise.
    ''' </summary>
    Public Function DaDadosFolhaVencimentos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal EscolaContinente As Boolean, ByVal Recalcular As Boolean,
                                            ByVal TratarDiasHorarioIncompleto As Boolean, ByVal CalculaSeNaoGravada As Boolean, ByVal NIFEscola As String) As DTOFolhaVencimentos
        ' The funding source is compared as a string, which matches how GravaFolhaVencimentos
        ' stores it. TOP 1 has no ORDER BY, so with several headers for the month the one read is
        ' not fixed.
        Dim T As DataTable = SQL.Q(CnFolhas, "SELECT TOP 1 " & FolhasVencimento.Columns.Pk_FolhasVencimentos & " FROM " & Tables.FolhasVencimento & " WHERE (" & FolhasVencimento.Columns.Fk_Escola & " = @IDEscola) AND (" &
                                   FolhasVencimento.Columns.Ano & " = @Ano) AND (" & FolhasVencimento.Columns.Mes & " = @Mes) AND (" & FolhasVencimento.Columns.FonteFinanciamento & " = @FF)",
                                   SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FF", CStr(FF)))
        ' Recalcular ignores a stored header even when one exists, falling through to the
        ' calculation or to the empty set.
        If T.Rows.Count > 0 AndAlso Not Recalcular Then
            Dim PK As Integer = T.Rows(0).Try(FolhasVencimento.Columns.Pk_FolhasVencimentos, 0)
            ' Sheets are read in NumeroFolha order.
            Dim D As DataTable = SQL.Q(CnFolhas, "SELECT * FROM " & Tables.FolhasVencimentosDescricao & " WHERE (" & FolhasVencimentosDescricao.Columns.Fk_FolhaVencimentos & " = @PK) ORDER BY " &
                                       FolhasVencimentosDescricao.Columns.NumeroFolha, SQL.Parameter("PK", PK))
            Dim Folhas As New List(Of DTOFolhaVencimentosDescricao)
            For Each R As DataRow In D.Rows
                Dim PKD As Integer = R.Try(FolhasVencimentosDescricao.Columns.Pk_FolhasVencimentosDescricao, 0)
                Dim Nome As String = R.Try(FolhasVencimentosDescricao.Columns.Descricao, "")
                ' The payment date is turned into dd-MM-yyyy text, or "" when it is null.
                ' GravaFolhaVencimentos converts that text back.
                Dim Pago As String = If(IsDBNull(R(FolhasVencimentosDescricao.Columns.DataPagamento)), "", CDate(R(FolhasVencimentosDescricao.Columns.DataPagamento)).ToString("dd-MM-yyyy"))
                ' The bond key is not stored with the sheet, so it is worked out again from the
                ' sheet name. A name matching no bond, such as the single-sheet name, gives 0. The
                ' flags are decoded by Marcado.
                Folhas.Add(New DTOFolhaVencimentosDescricao(PKD, GetPKVinculoPelaDescricaoFolha(Nome), Nome, Marcado(R.Try(FolhasVencimentosDescricao.Columns.EntidadePatronalADSE, "")),
                                                            Marcado(R.Try(FolhasVencimentosDescricao.Columns.EntidadePatronalCGA, "")), Marcado(R.Try(FolhasVencimentosDescricao.Columns.EntidadePatronalSS, "")),
                                                            CInt(R.Try(Of Double)(FolhasVencimentosDescricao.Columns.NumeroFolha, 0)), R.Try(Of Double)(FolhasVencimentosDescricao.Columns.ValorFolha, 0), Pago,
                                                            GetFolhasVencimentosRubricasDoVinculo(PKD), False))
            Next
            ' The single-sheet flag is read from the current year setting, not from the stored
            ' sheets.
            Return New DTOFolhaVencimentos(PK, Ano, Mes, FF, FolhaUnicaNoAno(IDEscola, Ano), Folhas)
        End If
        ' A calculated result always validates negative values, has key 0 and is not saved here.
        If CalculaSeNaoGravada Then Return CalculaFolhaVencimentos(IDEscola, Ano, Mes, FF, EscolaContinente, TratarDiasHorarioIncompleto, True, NIFEscola)
        Return New DTOFolhaVencimentos(0, Ano, Mes, FF, False, New List(Of DTOFolhaVencimentosDescricao))
    End Function

    Private Shared Function Marcado(ByVal Valor As String) As Boolean
        ' Example: " s ", "1" and "true" give True, while "N" and "" give False.
        Return {"S", "1", "TRUE"}.Contains(Trim(Valor).ToUpperInvariant())
    End Function

    ''' <summary>The stored rubric lines of a sheet.</summary>
    Public Function GetFolhasVencimentosRubricasDoVinculo(ByVal PKFolhaVencDescricao As Integer) As List(Of DTOFolhaVencDescrRubricas)
        ' No ORDER BY is given, so lines come back in whatever order the database returns.
        Dim T As DataTable = SQL.Q(CnFolhas, "SELECT * FROM " & Tables.FolhasVencimentosDescricaoRubrica & " WHERE (" & FolhasVencimentosDescricaoRubrica.Columns.Fk_FolhaVencimentosDescricao & " = @PK)",
                                   SQL.Parameter("PK", PKFolhaVencDescricao))
        Return T.Rows.Cast(Of DataRow).Select(Function(r)
                                                  Dim FKRubrica As Integer = r.Try(FolhasVencimentosDescricaoRubrica.Columns.Fk_Rubrica, 0)
                                                  ' The eight stored columns are read in the same
                                                  ' order ColunaActividade uses. Values therefore
                                                  ' return to the same slots they were saved from.
                                                  Dim V() As Double = {r.Try(Of Double)(FolhasVencimentosDescricaoRubrica.Columns.Activ190Valor, 0), r.Try(Of Double)(FolhasVencimentosDescricaoRubrica.Columns.Activ191Valor, 0),
                                                                       r.Try(Of Double)(FolhasVencimentosDescricaoRubrica.Columns.Activ192Valor, 0), r.Try(Of Double)(FolhasVencimentosDescricaoRubrica.Columns.Activ197Valor, 0),
                                                                       r.Try(Of Double)(FolhasVencimentosDescricaoRubrica.Columns.Activ198Valor, 0), r.Try(Of Double)(FolhasVencimentosDescricaoRubrica.Columns.Activ199Valor, 0),
                                                                       r.Try(Of Double)(FolhasVencimentosDescricaoRubrica.Columns.Activ957Valor, 0), r.Try(Of Double)(FolhasVencimentosDescricaoRubrica.Columns.Activ519Valor, 0)}
                                                  ' The teaching flag comes from the rubric, not from
                                                  ' the stored line. The total is recomputed from the
                                                  ' stored columns, since no total is saved.
                                                  Return LinhaRubrica(r.Try(FolhasVencimentosDescricaoRubrica.Columns.Pk_FolhasVencimentosDescricaoRubricas, 0), FKRubrica, New TabelaRubrica(FKRubrica).Docente, V)
                                              End Function).ToList()
    End Function

    ''' <summary>Stores the month's sheets of a funding source: the header, each sheet and its rubric lines.</summary>
    Public Sub GravaFolhaVencimentos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal DTO As DTOFolhaVencimentos, ByVal Utilizador As String)
        Dim F As New FolhasVencimento(DTO.PK_FolhaVencimentos)
        F.Fk_Escola = IDEscola
        F.Ano = Ano
        F.Mes = Mes
        F.FonteFinanciamento = CStr(FF)
        F.Save(Utilizador)
        DTO.PK_FolhaVencimentos = F.Pk_FolhasVencimentos
        ' Only sheets and lines present in the DTO are written. Stored ones absent from it are not
        ' removed here.
        For Each D As DTOFolhaVencimentosDescricao In DTO.FolhaVenc_Descricao
            Dim FD As New FolhasVencimentosDescricao(D.PK_FolhaVencDescricao)
            FD.Fk_FolhaVencimentos = F.Pk_FolhasVencimentos
            FD.Descricao = D.Descricao_Folha
            FD.NumeroFolha = D.Numero_Folha
            FD.ValorFolha = D.Valor_Folha
            ' Flags are stored as "S" or "N", which Marcado reads back as True or False.
            FD.EntidadePatronalADSE = If(D.EntidadePatronal_ADSE, "S", "N")
            FD.EntidadePatronalCGA = If(D.EntidadePatronal_CGA, "S", "N")
            FD.EntidadePatronalSS = If(D.EntidadePatronal_SS, "S", "N")
            ' An empty payment date leaves DataPagamento unassigned.
            If D.Data_Pagamento <> "" Then FD.DataPagamento = GLOBAL_.UtilService.CDateMinha(D.Data_Pagamento)
            FD.Save(Utilizador)
            ' Each sheet's key is written back before its lines are saved, so the lines can point
            ' to it.
            D.PK_FolhaVencDescricao = FD.Pk_FolhasVencimentosDescricao
            For Each R As DTOFolhaVencDescrRubricas In D.FolhaVencDescr_Rubricas
                Dim FR As New FolhasVencimentosDescricaoRubrica(R.PK_FolhaVencDescrRubricas)
                FR.Fk_FolhaVencimentosDescricao = FD.Pk_FolhasVencimentosDescricao
                FR.Fk_Rubrica = R.FK_Rubrica
                FR.Descricao = R.Descricao_Rubrica
                FR.Activ190Valor = R.Activ190_Valor
                FR.Activ191Valor = R.Activ191_Valor
                FR.Activ192Valor = R.Activ192_Valor
                FR.Activ197Valor = R.Activ197_Valor
                FR.Activ198Valor = R.Activ198_Valor
                FR.Activ199Valor = R.Activ199_Valor
                FR.Activ957Valor = R.Activ957_Valor
                FR.Activ519Valor = R.Activ519_Valor
                FR.Save(Utilizador)
                ' The line key is written back, so the DTO carries the stored keys after the call.
                R.PK_FolhaVencDescrRubricas = FR.Pk_FolhasVencimentosDescricaoRubricas
            Next
        Next
    End Sub

    ''' <summary>Deletes a month's stored sheets (rubric lines, sheets, header).</summary>
    Public Sub ApagaFolhaVencimentos(ByVal PKFolhaVencimentos As Integer, ByVal Utilizador As String, ByVal TipoLog As String)
        ' A key of 0 means nothing was stored, so no delete runs.
        If PKFolhaVencimentos = 0 Then Exit Sub
        ' Deletes run from children to parent, in the reverse of the save order. Rubric lines are
        ' found through a subquery on the header's sheets, then the sheets are deleted, then the
        ' header.
        SQL.X(CnFolhas, "DELETE FROM " & Tables.FolhasVencimentosDescricaoRubrica & " WHERE " & FolhasVencimentosDescricaoRubrica.Columns.Fk_FolhaVencimentosDescricao & " IN (SELECT " &
              FolhasVencimentosDescricao.Columns.Pk_FolhasVencimentosDescricao & " FROM " & Tables.FolhasVencimentosDescricao & " WHERE " & FolhasVencimentosDescricao.Columns.Fk_FolhaVencimentos & " = @PK)",
              SQL.Parameter("PK", PKFolhaVencimentos))
        SQL.X(CnFolhas, "DELETE FROM " & Tables.FolhasVencimentosDescricao & " WHERE " & FolhasVencimentosDescricao.Columns.Fk_FolhaVencimentos & " = @PK", SQL.Parameter("PK", PKFolhaVencimentos))
        SQL.X(CnFolhas, "DELETE FROM " & Tables.FolhasVencimento & " WHERE " & FolhasVencimento.Columns.Pk_FolhasVencimentos & " = @PK", SQL.Parameter("PK", PKFolhaVencimentos))
    End Sub

    ''' <summary>The value of the month's stored employer Social Security sheets of a funding source (SoEntidadePatronal: those sheets only, else every sheet).</summary>
    Public Function GetTotalFolhaVencimentosSS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal SoEntidadePatronal As Boolean) As Double
        ' Only stored sheets are read, since both Recalcular and CalculaSeNaoGravada are False. A
        ' month never stored gives 0.
        Dim Folhas As DTOFolhaVencimentos = DaDadosFolhaVencimentos(IDEscola, Ano, Mes, FF, True, False, False, False, "")
        ' Example: one sheet of 1000 and a Social Security sheet of 200 give 200 when
        ' SoEntidadePatronal is True and 1200 when it is False.
        Return GLOBAL_.UtilService.Arredonda(Folhas.FolhaVenc_Descricao.Where(Function(d) d.EntidadePatronal_SS OrElse Not SoEntidadePatronal).Sum(Function(d) d.Valor_Folha), 2)
    End Function

    ''' <summary>The latest change among the payment slips given (the latest made), "" when none.</summary>
    Function DaUltimaDataAlteracaoGuiasVencimentos(ByVal LPKS As List(Of Integer)) As String
        ' A null or empty list returns "" without querying.
        If LPKS Is Nothing OrElse LPKS.Count = 0 Then Return ""
        ' Each key gets its own parameter, @PK0, @PK1 and so on, and the query returns the newest
        ' CreatedOn among them.
        Dim T As DataTable = SQL.Q(CnFolhas, "SELECT MAX(" & GuiasVencimento.Columns.CreatedOn & ") AS Data FROM " & Tables.GuiasVencimento & " WHERE " &
                                   GuiasVencimento.Columns.Pk_GuiaVencimento & " IN (" & String.Join(",", LPKS.Select(Function(x, i) "@PK" & i)) & ")",
                                   LPKS.Select(Function(x, i) SQL.Parameter("PK" & i, CInt(x))).ToArray())
        ' No row, or a null maximum, gives "".
        If T.Rows.Count = 0 OrElse IsDBNull(T.Rows(0)("Data")) Then Return ""
        ' CStr formats the date with the current culture.
        Return CStr(T.Rows(0)("Data"))
    End Function
#End Region

#Region "Descontos"
    ''' <summary>
    ''' The month's deductions by deduction for the funding sources given (IDVinculo/NomeVinculo narrow to a
    ''' bond's sheet; 0 and "": every bond). TodosOsTipos: every kind of deduction, else the kinds other than
    ''' the statutory ones (ADSE, CGA, IRS, Social Security).
    ''' </summary>
    Public Function DaValoresDescontosFolhaVencimentos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal LFonteFinanc As List(Of Integer), ByVal IDVinculo As Integer,
                                                       ByVal NomeVinculo As String, ByVal FolhaUnica As Boolean, ByVal IgnorarVinculoFolhaUnica As Boolean, ByVal TodosOsTipos As Boolean) As List(Of DTOGuiaDescontoVencimento)
        ' The kinds are every distinct TipoDesconto in the Desconto table. A null kind becomes 0.
        Dim Tipos As List(Of Integer) = SQL.Q(CnFolhas, "SELECT DISTINCT " & Desconto.Columns.TipoDesconto & " FROM " & Tables.Desconto).Rows.Cast(Of DataRow) _
                                           .Select(Function(r) r.Try(Desconto.Columns.TipoDesconto, 0)).ToList()
        If Not TodosOsTipos Then Tipos.RemoveAll(Function(t) {3, 4, 5, 12, 33, 555}.Contains(t))
        Dim L As New List(Of DTOGuiaDescontoVencimento)
        ' With no kinds left, the empty list is returned and no deduction query runs.
        If Tipos.Count = 0 Then Return L
        ' L starts empty, so the result holds only the entries appended by this call.
        DaValoresDescontosFolhaVencimentos_TCOM_PA(IDEscola, Ano, Mes, LFonteFinanc, IDVinculo, NomeVinculo, FolhaUnica, Tipos, L, IgnorarVinculoFolhaUnica)
        Return L
    End Function

    ''' <summary>
    ''' Each sheet of the month (the sheets given, else the stored or worked-out ones) with the deductions of
    ''' its payslips and its net value; the employer's sheets carry none.
    ''' </summary>
    Public Function CalculaFolhasVencimentosDescontos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal FolhaUnica As Boolean,
                                                      ByVal IgnorarVinculoFolhaUnica As Boolean, ByVal TratarDiasHorarioIncompleto As Boolean, ByVal Folhas As DTOFolhaVencimentos,
                                                      ByVal NIFEscola As String) As List(Of DTOFolhaVencimentosDescontos)
        ' Without given sheets, the stored ones are used, or they are calculated when none are
        ' stored.
        If Folhas Is Nothing Then Folhas = DaDadosFolhaVencimentos(IDEscola, Ano, Mes, FF, True, False, TratarDiasHorarioIncompleto, True, NIFEscola)
        Dim Res As New List(Of DTOFolhaVencimentosDescontos)
        For Each D As DTOFolhaVencimentosDescricao In Folhas.FolhaVenc_Descricao
            Dim Descontos As New List(Of DTODescontos)
            ' Employer sheets skip the lookup, so their deductions stay empty and their net equals
            ' their value.
            If Not (D.EntidadePatronal_ADSE OrElse D.EntidadePatronal_CGA OrElse D.EntidadePatronal_SS) Then
                ' A sheet is treated as single only when both the caller and the sheet set say so.
                Dim Unica As Boolean = FolhaUnica AndAlso Folhas.Folha_Unica
                ' A single sheet passes bond 0 and no name. Any other sheet passes its own bond
                ' key and name, with one funding source and every deduction kind.
                For Each G As DTOGuiaDescontoVencimento In DaValoresDescontosFolhaVencimentos(IDEscola, Ano, Mes, New List(Of Integer) From {FF}, If(Unica, 0, D.FK_Vinculo), If(Unica, "", D.Descricao_Folha), Unica, IgnorarVinculoFolhaUnica, True)
                    ' Each deduction is loaded to fill its code, description, order, email and
                    ' percentage flag. The amount comes from the guide entry.
                    Dim DS As New Desconto(G.FK_Desconto)
                    Descontos.Add(New DTODescontos(G.FK_Desconto, DS.DescontoX, DS.Descricao, "", "", "", 0, "", G.Tipo_Desconto, DS.Descricao, "", DS.Ordem, DS.Email,
                                                   If(DS.DescontaValorPercent, "S", "N"), G.Valor_Guia, 2, "", "", ""))
                Next
            End If
            ' Example: a sheet of 1500.00 with 320.45 in deductions gives a net of 1179.55. Both
            ' the total and the net are rounded to cents.
            Dim TotalDescontos As Double = GLOBAL_.UtilService.Arredonda(Descontos.Sum(Function(x) x.Valor_Descontar), 2)
            Res.Add(New DTOFolhaVencimentosDescontos(D.PK_FolhaVencDescricao, Mes, D.Descricao_Folha, D.Numero_Folha, D.Valor_Folha, TotalDescontos,
                                                     GLOBAL_.UtilService.Arredonda(D.Valor_Folha - TotalDescontos, 2), D.Data_Pagamento, Descontos))
        Next
        Return Res
    End Function
#End Region

End Class

End Namespace
