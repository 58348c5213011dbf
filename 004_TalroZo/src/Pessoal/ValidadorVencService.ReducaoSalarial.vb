' Runs three monthly payroll checks for one school, year and month, each returning a list of
' DTOValidadorDadosFunc rows to report, or an empty list when nothing is flagged. The first check
' finds CGA discounts where no salary reduction rate was applied and the remuneration is above a
' reference minimum. The second compares fixed-value discount totals per worker and discount
' between the previous month and the given month. The third rebuilds the Social Security file
' totals per funding source and sets them against payroll sheet totals plus discounts. The three
' methods share no state and can be called in any order, since each creates its own services and
' runs its own queries.
Imports TalroZo.DALDTOsPESSOAL
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonicHelper
Imports TalroZo.GLOBAL_
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports System.Data

Namespace Pessoal
  Partial Public Class ValidadorVencService

#Region "Vencimentos, Descontos e Outras Remunerações..."

#Region "Separador"
    ''' <summary>
    ''' Método que devolve os funcionários com descontos para a CGA sem taxa de redução salarial aplicada e com remuneração acima do valor mínimo de referência...
    ''' </summary>
    Private Function Check_DescontosCGASemReducaoSalarial(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
      ' Stays empty on every early exit, so callers get an empty list rather than Nothing when the
      ' check does not apply.
      Dim ret As New List(Of DTOValidadorDadosFunc)
      Dim service As New UtilService()
      Dim VencService As New RubricasVencimentosService
      Dim ValorMinimoReferencia As Double
      Dim SQL As String
      Dim dt As DataTable
      ' Every year after 2016 skips the check. In 2016, month values 10 to 12 and the coded values
      ' 210 to 212 and 310 to 312 also skip it. Other 2016 months and all earlier years go on to
      ' the query.
      If Ano > 2016 Then
        Return ret 'validacao já não efectuada, fica nas novas validacoes CGA 16102017
      ElseIf Ano = 2016 AndAlso {10, 11, 12, 210, 211, 212, 310, 311, 312}.Contains(Mes) Then
        Return ret '02112017 CODIGO PASSA A SER '210' varias alteracoes
      End If

      ' The rubric list is used here only as a gate: a school with no rubrics returned for the
      ' reduction rate gets no results, and the list takes no part in the query.
      Dim listaRubrTaxaCGAReducao As List(Of Integer) = VencService.GetListaRubricasAplicarTaxaReducao(IDEscola)
      If listaRubrTaxaCGAReducao.Count = 0 Then Return ret

      ' The reference minimum depends on year and month and becomes the lower bound for the CGA
      ' remuneration in the WHERE clause.
      ValorMinimoReferencia = UtilVencimentosService.GetValorMinimoReferenciaAplicacaoTaxaReducao(Ano, Mes)

      ' MIN of the vencimento key gives one vencimento id per group. Because the CGA remuneration
      ' is part of the GROUP BY, a worker with two different remuneration values in the month
      ' comes back as two rows.
      SQL = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " &
                    Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " &
                    Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                    Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " &
                    Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " &
                    VencimentosDescontosCGA.RemuneracaoColumn.QualifiedName & " AS TotalCGA "
      SQL += "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
      SQL += Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
      SQL += Tables.VencimentosDescontosCGA & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_Vencimento & " INNER JOIN "
      SQL += Tables.CodigosSituacaoCGA & " ON " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " = " & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA & " INNER JOIN "
      SQL += Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
      SQL += Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " "
      ' School, year and month are bound as parameters, and only discounts of type 4 are joined
      ' in.
      SQL += "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.Desconto & "." & Desconto.Columns.TipoDesconto & " = 4) "
      ' The situation code must be type 'P' with code '01', the movement code '0', the vencimento
      ' reduction rate 0, and the remuneration strictly above the minimum. The minimum is written
      ' into the SQL as a literal. Replace turns the Double into text and swaps a comma decimal
      ' separator for a dot, so 1500,5 under a comma culture becomes 1500.5 and still parses as a
      ' number in SQL.
      SQL += "AND (" & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Tipo & " = 'P') AND (" & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Codigo & " = '01') AND (" & VencimentosDescontosCGA.CodigoMovimentoColumn.QualifiedName & " = '0') AND (" & Vencimento.TaxaReducaoSalarialColumn.QualifiedName & " = 0) AND (" & VencimentosDescontosCGA.RemuneracaoColumn.QualifiedName & " > " & Replace(ValorMinimoReferencia, ",", ".") & ") "
      SQL += "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & VencimentosDescontosCGA.RemuneracaoColumn.QualifiedName

      ' Only the three named parameters are passed, and they must match the @IDEscola, @Ano and
      ' @Mes markers in the text.
      dt = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter("Ano", Ano), MilaLia.Core.SQL.Parameter("Mes", Mes))
      For Each ddr As DataRow In dt.Rows
        ' Each Try call falls back to its second argument when the column gives no usable value. A
        ' missing Docente therefore counts as "S", and the comparison is exact with no trimming.
        Dim PK_Vencimento As Integer = ddr.Try(Of Integer)("Pk_Vencimento", 0)
        Dim PK_Pessoal As Integer = ddr.Try(Of Integer)("Pk_Pessoal", 0)
        Dim Numproc As Integer = ddr.Try(Of Integer)("Numproc", 0)
        Dim Nome As String = ddr.Try(Of String)("Nome", "")
        Dim Docente As Boolean = (ddr.Try(Of String)("Docente", "S") = "S")
        Dim ValorVenc As Double = ddr.Try(Of Double)("TotalCGA", 0)
        ' The three numeric slots stay at zero. The CGA remuneration is passed as text with a euro
        ' sign appended.
        ret.Add(New DTOValidadorDadosFunc(PK_Vencimento, PK_Pessoal, Numproc, Nome, Docente, 0.00, 0.00, 0.00, ValorVenc & "€"))
      Next

      Return ret
    End Function

    ''' <summary>
    ''' Método que trata e devolve os descontos com valores diferentes entre o mês anterior e o mês atual...
    ''' </summary>
    Private Function Check_DescontosValoresDiferentesMesAnteriorAtual(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
      Dim ret As New List(Of DTOValidadorDadosFunc)
      Dim service As New UtilService()

      Dim AnoAnterior As Integer = 0
      Dim MesAnterior As Integer = 0

      'TIPOS DE DESCONTO 3, 4, 5, 12, 33
      Dim TipoDesconto As String = "(3, 4, 5, 12, 33)"

      ' January wraps to December of the year before: Ano 2017, Mes 1 gives 2016/12, while Mes 5
      ' gives 2017/4.
      Select Case Mes
        Case 1
          MesAnterior = 12
          AnoAnterior = Ano - 1
        Case Else
          MesAnterior = Mes - 1
          AnoAnterior = Ano
      End Select

      Dim SQL As String
      ' Previous-month query: it sums the non-zero discount values per worker and discount,
      ' keeping only discounts marked 'V' whose type is outside the listed types. MIN keeps one
      ' vencimento id per group.
      SQL = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " &
                    Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " &
                    Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                    Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " &
                    Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " &
                    Desconto.Columns.Pk_Desconto & ", " &
                    Desconto.Columns.DescontoX & " AS Desconto, " &
                    "SUM(" & VencimentosDesconto.Columns.Valor & ") AS ValorDesconto  "
      SQL += "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
      SQL += Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
      SQL += Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
      SQL += Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " "
      SQL += "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @AnoAnterior) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @MesAnterior) AND (" & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Valor & " <> 0) AND (" & Tables.Desconto & "." & Desconto.Columns.TipoDesconto & " NOT IN " & TipoDesconto & ") AND (" & Tables.Desconto & "." & Desconto.Columns.DescontaValorPercent & " = 'V')  "
      SQL += "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & Desconto.Columns.Pk_Desconto & ", " & Desconto.Columns.DescontoX & "  "
      ' The previous month's year and month are bound through their own parameter names,
      ' @AnoAnterior and @MesAnterior.
      Dim dtMesAnterior As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter("AnoAnterior", AnoAnterior), MilaLia.Core.SQL.Parameter("MesAnterior", MesAnterior))

      Dim SQL2 As String
      ' Same shape as the previous-month query, but filtered on @Ano and @Mes, so the rows of both
      ' tables line up by worker and discount key.
      SQL2 = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " &
                    Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " &
                    Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                    Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " &
                    Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " &
                    Desconto.Columns.Pk_Desconto & ", " &
                    Desconto.Columns.DescontoX & " AS Desconto, " &
                    "SUM(" & VencimentosDesconto.Columns.Valor & ") AS ValorDesconto  "
      SQL2 += "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
      SQL2 += Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
      SQL2 += Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
      SQL2 += Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " "
      SQL2 += "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Valor & " <> 0) AND (" & Tables.Desconto & "." & Desconto.Columns.TipoDesconto & " NOT IN " & TipoDesconto & ") AND (" & Tables.Desconto & "." & Desconto.Columns.DescontaValorPercent & " = 'V')  "
      SQL2 += "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & Desconto.Columns.Pk_Desconto & ", " & Desconto.Columns.DescontoX & "  "
      Dim dtMesAtual As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, SQL2, MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter("Ano", Ano), MilaLia.Core.SQL.Parameter("Mes", Mes))

      ' Distinct workers taken from the current month only, in row order. A worker present only in
      ' the previous month is never examined.
      Dim listaIDsPessoal As New List(Of Integer)
      For Each dr As DataRow In dtMesAtual.Rows 'como é soma de descontos vai sempre apresentar apenas o primeiro
        If Not listaIDsPessoal.Contains(CInt(dr("PK_Pessoal"))) Then listaIDsPessoal.Add(CInt(dr("PK_Pessoal")))
      Next
      'para cada Trabalhador
      For i As Integer = 0 To listaIDsPessoal.Count - 1
        Dim Desconto As String = ""
        Dim PK_Vencimento As Integer = 0
        Dim PK_Pessoal As Integer = 0
        Dim Numproc As Integer = 0
        Dim Nome As String = ""
        Dim Docente As Boolean = False
        Dim ValorDesconto As Double = 0

        ' The worker's fields are overwritten on each matching row, so the values from the last
        ' current-month row are the ones reported.
        For Each ddr As DataRow In dtMesAtual.Select("PK_Pessoal = " & listaIDsPessoal(i) & "")
          Dim PK_Desconto As Integer = 0
          Dim DescontoX As String = ""
          If Not IsDBNull(ddr("PK_Desconto")) Then PK_Desconto = CInt(ddr("PK_Desconto"))
          If Not IsDBNull(ddr("Desconto")) Then DescontoX = CStr(ddr("Desconto"))

          If Not IsDBNull(ddr("Pk_Vencimento")) Then PK_Vencimento = CInt(ddr("Pk_Vencimento"))
          If Not IsDBNull(ddr("Pk_Pessoal")) Then PK_Pessoal = CInt(ddr("Pk_Pessoal"))
          If Not IsDBNull(ddr("Numproc")) Then Numproc = CInt(ddr("Numproc"))
          If Not IsDBNull(ddr("Nome")) Then Nome = CStr(ddr("Nome"))
          If Not IsDBNull(ddr("ValorDesconto")) Then ValorDesconto = CDbl(ddr("ValorDesconto"))
          If Not IsDBNull(ddr("Docente")) Then If Trim(CStr(ddr("Docente"))) = "S" Then Docente = True

          ' A discount with no previous-month row finds no match and is never flagged, so only
          ' discounts present in both months can differ.
          Dim driMesAnterior() As DataRow = dtMesAnterior.Select("PK_Pessoal = " & PK_Pessoal & " AND PK_Desconto = " & PK_Desconto & "")

          ' Only the first matching previous-month row is compared, because of the Exit For below.
          For Each ddr2 As DataRow In driMesAnterior
            Dim ValorDesc As Double = ddr2.Try(Of Double)("ValorDesconto", 0.0)
            ' Both sums go through service.Arredonda with 2 before they are compared, so the
            ' difference is judged at two decimals.
            If service.Arredonda(ValorDesconto, 2) <> service.Arredonda(ValorDesc, 2) Then
              ' Each difference overwrites Desconto, so when several discounts differ only the one
              ' found last is named in the result.
              Desconto = DescontoX
            End If
            Exit For
          Next
        Next
        ' Gives at most one entry per worker, and only if some discount differed.
        If Trim(Desconto) <> "" Then
          ret.Add(New DTOValidadorDadosFunc(PK_Vencimento, PK_Pessoal, Numproc, Nome, Docente, 0.00, 0.00, 0.00, Desconto))
        End If
      Next
      Return ret
    End Function

#End Region 'OK 19 01 2017

#Region "Folhas Vencimentos data correcta"
    ''' <summary>
    ''' Método que efectua a validação de para cada folha devolve o totais de vencimentos, devolve as diferenças e indica que diferenças é que são...
    ''' </summary>
    Private Function Check_DiferencasFolhasVencFicheiroSS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal TratarDiasHorarioIncompleto As Boolean) As List(Of DTOValidadorDadosFunc)
      Dim ret As New List(Of DTOValidadorDadosFunc)
      Dim UtilFolhas As New UtilVencimentosFolhas
      Dim SService As New SegurancaSocialService
      Dim DesconService As New DescontosService

      Dim listaValoresGridTaxas As New Dictionary(Of String, List(Of Double))
      ' A file key of 0 means no Social Security file was produced for the month, and the method
      ' then returns the empty list.
      Dim ficheiroSS As DTOFicheiroSS = SService.DaFicheiroSS(IDEscola, Ano, Mes, True, TratarDiasHorarioIncompleto, "", False)
      If ficheiroSS.PK_FicheiroSS <> 0 Then
        ' Entries 0 to 2 are looked up by the FF 111, FF 123 and FF 242 codes for the year and
        ' month, and the first value of each is taken as that source's file total. Entry 3 maps
        ' each rate key to a list of remunerations.
        Dim dicionariosValoresGridTaxasSS As List(Of Dictionary(Of String, List(Of Double))) = SService.GetDicionariosValoresGridTaxasSS_Ficheiro(Ano, Mes, ficheiroSS.FicheiroSS_Valores, 0)
        'FF111
        Dim ValorTotalFF111 As Double = 0.00
        Dim ValorTotalFF123 As Double = 0.00
        Dim ValorTotalFF242 As Double = 0.00

        Dim ValorTotalSegSoc As Double = 0.00
        ValorTotalFF111 = dicionariosValoresGridTaxasSS.Item(0)(FFService.GetFF_111(Ano, ""))(0)
        ValorTotalFF123 = dicionariosValoresGridTaxasSS.Item(1)(FFService.GetFF_123(Ano, Mes, ""))(0)
        ValorTotalFF242 = dicionariosValoresGridTaxasSS.Item(2)(UtilVencimentosService.GetFF242(Ano))(0)
        listaValoresGridTaxas = dicionariosValoresGridTaxasSS.Item(3)
        ' For each rate key the remunerations are summed, multiplied by the rate percentage over
        ' 100 and rounded to 2 decimals. For example, 1000 and 500 at 23.75 give 1500 × 0.2375 =
        ' 356.25, which is added to ValorTotalSegSoc.
        For Each key As String In listaValoresGridTaxas.Keys
          Dim TotalRemuneracao As Double = 0.00
          Dim ValorTotalCalculadoTaxa As Double = 0.00
          For i As Integer = 0 To listaValoresGridTaxas(key).Count - 1
            TotalRemuneracao += listaValoresGridTaxas(key)(i)
          Next
          Dim Taxa As Tuple(Of Double, String) = SService.GetValorTaxaDoubleGridTaxasSS(key)
          ValorTotalCalculadoTaxa = UtilService.Arredonda(TotalRemuneracao * (Taxa.Item1 / 100), 2)
          ValorTotalSegSoc += ValorTotalCalculadoTaxa
        Next
        ' When the three source totals do not add up to the rate-based total, the gap is moved
        ' into FF111 so that the three again add up to ValorTotalSegSoc. For example, sources
        ' summing to 1000.00 against 999.98 take 0.02 off FF111. The test compares rounded values,
        ' but the adjustment uses the unrounded total.
        Dim ValorTotal As Double = UtilService.Arredonda(ValorTotalFF111 + ValorTotalFF123 + ValorTotalFF242, 2)
        If ValorTotal <> UtilService.Arredonda(ValorTotalSegSoc, 2) Then
          If ValorTotal > ValorTotalSegSoc Then
            ValorTotalFF111 -= ValorTotal - ValorTotalSegSoc
          Else
            ValorTotalFF111 += ValorTotalSegSoc - ValorTotal
          End If
        End If

        Dim TotalDescontosFF111 As Double = 0.00
        Dim TotalDescontosFF123 As Double = 0.00
        Dim TotalDescontosFF242 As Double = 0.00
        ' The discount totals per funding source are all taken for the single discount id returned
        ' by DaIDDescontoSS.
        Dim IDDescontoSS As Integer = DesconService.DaIDDescontoSS
        TotalDescontosFF111 = SService.DaValorTotalDescontosSS(IDEscola, Ano, Mes, FFService.GetFF_111(Ano, ""), IDDescontoSS)
        TotalDescontosFF123 = SService.DaValorTotalDescontosSS(IDEscola, Ano, Mes, FFService.GetFF_123(Ano, Mes, ""), IDDescontoSS)
        TotalDescontosFF242 = SService.DaValorTotalDescontosSS(IDEscola, Ano, Mes, UtilVencimentosService.GetFF242(Ano), IDDescontoSS)


        'validar, se o total da folha de vencimentos é igual com o valor no ficheiro...
        Dim ValorVencFolha111 As Double = 0.00
        Dim ValorVencFolha123 As Double = 0.00
        Dim ValorVencFolha242 As Double = 0.00
        ' The sheet totals start at zero, so a sheet total is fetched only when that source has
        ' non-zero discounts. Otherwise it stays 0 and the difference below is simply the file
        ' total.
        If ValorVencFolha111 = 0.00 And TotalDescontosFF111 <> 0.00 Then ValorVencFolha111 = UtilFolhas.GetTotalFolhaVencimentosSS(IDEscola, Ano, Mes, FFService.GetFF_111(Ano, ""), True)
        If ValorVencFolha123 = 0.00 And TotalDescontosFF123 <> 0.00 Then ValorVencFolha123 = UtilFolhas.GetTotalFolhaVencimentosSS(IDEscola, Ano, Mes, FFService.GetFF_123(Ano, Mes, ""), True)
        If ValorVencFolha242 = 0.00 And TotalDescontosFF242 <> 0.00 Then ValorVencFolha242 = UtilFolhas.GetTotalFolhaVencimentosSS(IDEscola, Ano, Mes, UtilVencimentosService.GetFF242(Ano), True)

        ' Difference = file total − (sheet total + discounts), each side rounded to 2 decimals.
        ' For example, 500.00 − (400.00 + 100.00) = 0 produces no entry.
        Dim GetDiferencasFF111 As Double = UtilService.Arredonda(ValorTotalFF111, 2) - UtilService.Arredonda((ValorVencFolha111 + TotalDescontosFF111), 2)
        Dim GetDiferencasFF123 As Double = UtilService.Arredonda(ValorTotalFF123, 2) - UtilService.Arredonda((ValorVencFolha123 + TotalDescontosFF123), 2)
        Dim GetDiferencasFF242 As Double = UtilService.Arredonda(ValorTotalFF242, 2) - UtilService.Arredonda((ValorVencFolha242 + TotalDescontosFF242), 2)
        ' One entry per funding source with a non-zero difference. The name slot carries the
        ' source label and the first numeric slot the rounded difference, with no worker keys.
        If GetDiferencasFF111 <> 0.00 Then ret.Add(New DTOValidadorDadosFunc(0, 0, 0, "Fonte de Financiamento " & FFService.GetFF_111(Ano, "") & "", False, UtilService.Arredonda(GetDiferencasFF111, 2), 0.00, 0.00, ""))
        If GetDiferencasFF123 <> 0.00 Then ret.Add(New DTOValidadorDadosFunc(0, 0, 0, "Fonte de Financiamento " & FFService.GetFF_123(Ano, Mes, "") & "", False, UtilService.Arredonda(GetDiferencasFF123, 2), 0.00, 0.00, ""))
        If GetDiferencasFF242 <> 0.00 Then ret.Add(New DTOValidadorDadosFunc(0, 0, 0, "Fonte de Financiamento " & UtilVencimentosService.GetFF242(Ano), False, UtilService.Arredonda(GetDiferencasFF242, 2), 0.00, 0.00, ""))
      End If
      ' Empty when there is no file or when all three differences are zero.
      Return ret
    End Function

#End Region

#End Region

  End Class
End Namespace
