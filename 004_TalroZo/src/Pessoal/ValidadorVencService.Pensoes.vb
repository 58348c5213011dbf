' Runs four payroll consistency checks for one school, year and month, each returning a new list
' of DTOValidadorDadosFunc entries and an empty list when nothing is flagged. Every check builds a
' SQL text from the data layer's qualified column names, binds IDEscola, Ano and Mes as named
' parameters, and runs it with SQL.Q on the Pessoal connection. The first check filters entirely
' in SQL, so every returned row becomes an entry. The second and third read amounts from each row
' and keep only the rows that fail an in-memory rule. The last compares a stored sum with a sum
' taken from a fresh recalculation of each payslip through VencimentosService.
Imports InovarDal.DALPESSOAL
Imports Relatorios.Profissional.Utils
Imports TalroZo.DALDTOsPESSOAL
Imports System.Data.SqlClient
Imports MilaLia.Avaliacoes.Core
Imports TalroZo.DALDTOs
Imports SubSonic
Imports TalroZo.GLOBAL_.UtilService
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports InovarDal

Namespace Pessoal
Partial Public Class ValidadorVencService
 ''' <summary>
 ''' Flags payslips where a staff discount of type 14, 15, 16 or 17 has a stored percentage
 ''' different from taxa, and reports that stored percentage.
 ''' </summary>
 Private Function Check_DescontoTipoADSEPercErrada(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
		Dim out As New List(Of DTOValidadorDadosFunc)
		Dim u As New GLOBAL_.UtilService
		' Expected percentage; a discount whose stored percentage equals it is filtered out in the
		' WHERE clause.
		Dim taxa = 3.5

		' Years before 2014 are not checked, so Ano = 2013 returns an empty list while 2014 runs
		' the query.
		If Ano < 2014 Then
			Return out
		End If

		Dim query As String = "SELECT " & Vencimento.Pk_VencimentoColumn.QualifiedName & ", " & Vencimento.FonteFinanciamentoColumn.QualifiedName & ", " &
												InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & InovarDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & InovarDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " &
												InovarDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " &
												PessoalDesconto.ValorPercentagemColumn.QualifiedName & "  "
		query &= "FROM " & Tables.PessoalDesconto & " INNER JOIN "
		query &= Tables.Vencimento & " ON " & PessoalDesconto.Fk_PessoalColumn.QualifiedName & " = " & Vencimento.Fk_PessoalColumn.QualifiedName & " INNER JOIN "
		query &= Tables.Desconto & " ON " & PessoalDesconto.Fk_DescontoColumn.QualifiedName & " = " & Desconto.Pk_DescontoColumn.QualifiedName & " INNER JOIN "
		' The last join matches both the discount and the payslip, so a discount configured for
		' the person but not applied on this payslip produces no row.
		query &= Tables.VencimentosDesconto & " ON " & Desconto.Pk_DescontoColumn.QualifiedName & " = " & VencimentosDesconto.Fk_DescontoColumn.QualifiedName & " AND "
		query &= Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & VencimentosDesconto.Fk_VencimentoColumn.QualifiedName & " INNER JOIN  " &
					 Tables.Pessoal & " ON " & Vencimento.Fk_PessoalColumn.QualifiedName & " = " & InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "

		' taxa is converted to text with the current culture, so under a comma-decimal culture 3.5
		' becomes "3,5"; Replace turns it into "3.5" so SQL reads one numeric literal.
		query &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) " &
					 "AND (" & Desconto.TipoDescontoColumn.QualifiedName & " IN (14, 15, 16, 17)) AND " &
					 "(" & PessoalDesconto.ValorPercentagemColumn.QualifiedName & " <> " & Replace(taxa, ",", ".") & ")  "
		query &= "ORDER BY " & InovarDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "

		' Only the school, year and month are parameters; the type list and the rate are literal
		' parts of the SQL text.
		Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

		For Each r As DataRow In dt.Rows
			Dim pkvenc As Integer = DataRows.Try(r, "Pk_Vencimento", 0)
			Dim pkPess As Integer = DataRows.Try(r, "Pk_Pessoal", 0)
			Dim numproc As Integer = DataRows.Try(r, "Numproc", 0)
			Dim nome As String = DataRows.Try(r, "Nome", "")
			Dim docente As Boolean = False
			' Trim is only reached with a real value, so a null Docente counts as not docente;
			' trimming lets a padded value such as "S " still match.
			If r("Docente") IsNot DBNull.Value Then
				If Trim(r("Docente")) = "S" Then
					docente = True
				End If
			End If
			Dim fonte As Integer = DataRows.Try(r, "FonteFinanciamento", 0)

			Dim ValorPercentagem As Double = DataRows.Try(r, "ValorPercentagem", 0R)

			' Amounts are passed as zero and the last argument carries the stored percentage that
			' differs from taxa.
			out.Add(New DTOValidadorDadosFunc(pkvenc, pkPess, numproc, nome, docente, 0D, 0D, 0D, ValorPercentagem))
		Next

		Return out
	End Function

	''' <summary>
	''' Flags payslips where an income-tax category is present in VencimentosDescontosIR but absent
	''' in VencimentosDescontosIRSSupl, or the reverse, for the normal and pension categories.
	''' </summary>
	Private Function Check_DiferencasIRSPensoes(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
		Dim out As New List(Of DTOValidadorDadosFunc)
		' The cut-off is exclusive of 2019: Ano = 2019 is still checked and Ano = 2020 returns an
		' empty list.
		If Ano >= 2020 Then Return out 'A partir de 2020 nao precisa desta verificação
		Dim u As New GLOBAL_.UtilService
		' Each alias adds a taxable value to its discount, so a category counts as present
		' whenever that sum is nonzero.
		Dim query As String = "SELECT " & Vencimento.Pk_VencimentoColumn.QualifiedName & ", " & Vencimento.FonteFinanciamentoColumn.QualifiedName & ", " &
												InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & InovarDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & InovarDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " &
												InovarDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " &
												VencimentosDescontosIR.ValorTributavelCorrenteAnoColumn.QualifiedName & " + " & VencimentosDescontosIR.DescontoCorrenteAnoColumn.QualifiedName & " AS IRSNormal, "

		query &= " " & VencimentosDescontosIR.ValorTributavelPensoesColumn.QualifiedName & "  + " & VencimentosDescontosIR.DescontoPensoesColumn.QualifiedName & " AS IRSPensoes, "

		query &= " " & VencimentosDescontosIRSSupl.ValorTributavelColumn.QualifiedName & " + " & VencimentosDescontosIRSSupl.ValorDescontoColumn.QualifiedName & " AS IRSSNormal, "

		query &= " " & VencimentosDescontosIRSSupl.ValorTributavelFeriasColumn.QualifiedName & " + " & VencimentosDescontosIRSSupl.ValorDescontoFeriasColumn.QualifiedName & " AS IRSSFerias, "

		query &= " " & VencimentosDescontosIRSSupl.ValorTributavelNatalColumn.QualifiedName & " + " & VencimentosDescontosIRSSupl.ValorDescontoNatalColumn.QualifiedName & " AS IRSSNatal, "

		query &= " " & VencimentosDescontosIRSSupl.ValorTributavelPensoesColumn.QualifiedName & " + " & VencimentosDescontosIRSSupl.ValorDescontoPensoesColumn.QualifiedName & " AS IRSSPensoes  "

		query &= "FROM " & Tables.VencimentosDescontosIR & " INNER JOIN "
		query &= Tables.Vencimento & " ON " & VencimentosDescontosIR.Fk_VencimentoColumn.QualifiedName & " = " & Vencimento.Pk_VencimentoColumn.QualifiedName & " INNER JOIN "
		' Both joins are inner, so a payslip lacking a row in either income-tax table is never
		' returned or checked.
		query &= Tables.VencimentosDescontosIRSSupl & " ON " & Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & VencimentosDescontosIRSSupl.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
		query &= Tables.Pessoal & " ON " & Vencimento.Fk_PessoalColumn.QualifiedName & " = " & InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "

		query &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) "

		' Only rows whose pension IRS sum or normal IRS sum is nonzero come back.
		query &= "AND (((" & VencimentosDescontosIR.ValorTributavelPensoesColumn.QualifiedName & " + " & VencimentosDescontosIR.DescontoPensoesColumn.QualifiedName & ")" &
					 " <> 0) OR " &
					 "((" & VencimentosDescontosIR.ValorTributavelCorrenteAnoColumn.QualifiedName & "  + " & VencimentosDescontosIR.DescontoCorrenteAnoColumn.QualifiedName & ") <> 0))  "
		query &= "ORDER BY " & InovarDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "

		Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

		For Each r As DataRow In dt.Rows
			Dim IRSNormal As Double = DataRows.Try(r, "IRSNormal", 0R)
			Dim IRSPensoes As Double = DataRows.Try(r, "IRSPensoes", 0R)
			Dim IRSSNormal As Double = DataRows.Try(r, "IRSSNormal", 0R)
			Dim IRSSFerias As Double = DataRows.Try(r, "IRSSFerias", 0R)
			Dim IRSSNatal As Double = DataRows.Try(r, "IRSSNatal", 0R)
			Dim IRSSPensoes As Double = DataRows.Try(r, "IRSSPensoes", 0R)
			' Stays False unless at least one of the two category pairs below disagrees.
			Dim Distribuido As Boolean = False

			' Example: IRSNormal 250 with IRSSNormal 0 and IRSSFerias 0 is flagged; IRSNormal 0
			' with IRSSFerias 40 is also flagged; 250 with IRSSNormal 200 passes.
			If IRSNormal <> 0 Then   'se existe IRS tem que existir o IRSSNormal e IRSS Ferias
				If IRSSNormal + IRSSFerias = 0 Then
					Distribuido = True
				End If
			Else
				If IRSNormal = 0 Then  'se nao existe irs nao tem que existir IRSS Normal e IRSS Férias
					If IRSSNormal + IRSSFerias <> 0 Then
						Distribuido = True
					End If
				End If
			End If

			' The pension pair is tested on its own, so IRSPensoes 0 with IRSSPensoes 15 flags the
			' row even if the normal pair agrees.
			If IRSPensoes <> 0 Then   'se existe IRS Pensões têm que existir IRSS Pensões
				If IRSSPensoes = 0 Then
					Distribuido = True
				End If
			Else
				If IRSPensoes = 0 Then  'se nao existe irs Pensões não têm que existir IRSS Pensões
					If IRSSPensoes <> 0 Then
						Distribuido = True
					End If
				End If
			End If

			' Rows where both pairs agree produce no entry.
			If Not Distribuido Then Continue For

			Dim pkvenc As Integer = DataRows.Try(r, "Pk_Vencimento", 0)
			Dim pkPess As Integer = DataRows.Try(r, "Pk_Pessoal", 0)
			Dim numproc As Integer = DataRows.Try(r, "Numproc", 0)
			Dim nome As String = DataRows.Try(r, "Nome", "")
			Dim docente As Boolean = False
			If r("Docente") IsNot DBNull.Value Then
				If Trim(r("Docente")) = "S" Then
					docente = True
				End If
			End If
			Dim fonte As Integer = DataRows.Try(r, "FonteFinanciamento", 0)

			' Every entry from this check carries the same fixed text and zero amounts.
			out.Add(New DTOValidadorDadosFunc(pkvenc, pkPess, numproc, nome, docente, 0D, 0D, 0D, "Distribuição dos Descontos"))
		Next

		Return out
	End Function

	''' <summary>
	''' Flags payslips with a nonzero holiday or Christmas total but no base value recorded for that
	''' same allowance.
	''' </summary>
	Private Function Check_FaltaValoresParciaisSFN(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
		Dim out As New List(Of DTOValidadorDadosFunc)
		Dim u As New GLOBAL_.UtilService
		Dim query As String = "SELECT " & Vencimento.Pk_VencimentoColumn.QualifiedName & ", " & Vencimento.FonteFinanciamentoColumn.QualifiedName & ", " &
												InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & InovarDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & InovarDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " &
												InovarDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "

		'Ferias
		query &= " " & VencimentosSubFeriasNatal.ValorVencBaseFeriasColumn.QualifiedName & ", " &
			VencimentosSubFeriasNatal.VencimentoBaseFeriasColumn.QualifiedName & ", " &
			VencimentosSubFeriasNatal.TotalFColumn.QualifiedName & ", "

		'Natal
		query &= " " & VencimentosSubFeriasNatal.ValorVencBaseNatalColumn.QualifiedName & ", " &
			VencimentosSubFeriasNatal.VencimentoBaseNatalColumn.QualifiedName & ", " &
			VencimentosSubFeriasNatal.TotalNColumn.QualifiedName & " "

		query &= "FROM " & Tables.VencimentosSubFeriasNatal & " INNER JOIN "
		query &= Tables.Vencimento & " ON " & VencimentosSubFeriasNatal.Fk_VencimentoColumn.QualifiedName & " = " & Vencimento.Pk_VencimentoColumn.QualifiedName & " INNER JOIN "
		query &= Tables.Pessoal & " ON " & Vencimento.Fk_PessoalColumn.QualifiedName & " = " & InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "

		query &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) "
		' SQL keeps only rows with a nonzero TotalF or TotalN; the base-value test happens in the
		' loop.
		query &= "AND ((" & VencimentosSubFeriasNatal.TotalFColumn.QualifiedName & " <> 0) OR " &
					 "(" & VencimentosSubFeriasNatal.TotalNColumn.QualifiedName & " <> 0)) "

		query &= "ORDER BY " & InovarDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "

		Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

		For Each r As DataRow In dt.Rows
			Dim TotalF As Double = DataRows.Try(r, "TotalF", 0R)
			Dim VencimentoBaseFerias As Double = DataRows.Try(r, "VencimentoBaseFerias", 0R)
			Dim ValorVencBaseFerias As Double = DataRows.Try(r, "ValorVencBaseFerias", 0R)
			Dim TotalN As Double = DataRows.Try(r, "TotalN", 0R)
			Dim VencimentoBaseNatal As Double = DataRows.Try(r, "VencimentoBaseNatal", 0R)
			Dim ValorVencBaseNatal As Double = DataRows.Try(r, "ValorVencBaseNatal", 0R)

			Dim FaltaValorParcial As Boolean = False

			' Example: TotalF 800 with both holiday base values 0 is flagged; if either base is
			' nonzero the sum is nonzero and it passes, unless the two cancel out, as with 100 and
			' -100.
			If TotalF <> 0 And VencimentoBaseFerias + ValorVencBaseFerias = 0 Then
				FaltaValorParcial = True
			End If

			' The Christmas test is independent, so a row missing only the Christmas base is still
			' flagged.
			If TotalN <> 0 And VencimentoBaseNatal + ValorVencBaseNatal = 0 Then
				FaltaValorParcial = True
			End If

			If Not FaltaValorParcial Then Continue For

			Dim pkvenc As Integer = DataRows.Try(r, "Pk_Vencimento", 0)
			Dim pkPess As Integer = DataRows.Try(r, "Pk_Pessoal", 0)
			Dim numproc As Integer = DataRows.Try(r, "Numproc", 0)
			Dim nome As String = DataRows.Try(r, "Nome", "")
			Dim docente As Boolean = False
			If r("Docente") IsNot DBNull.Value Then
				If Trim(r("Docente")) = "S" Then
					docente = True
				End If
			End If
			Dim fonte As Integer = DataRows.Try(r, "FonteFinanciamento", 0)

			' Entries from this check carry zero amounts and empty text.
			out.Add(New DTOValidadorDadosFunc(pkvenc, pkPess, numproc, nome, docente, 0D, 0D, 0D, ""))
		Next

		Return out
	End Function

  ''' <summary>
  ''' Compares, per payslip, the stored sum of type 18 allowance entries with the sum of type 18
  ''' entries produced by recalculating that payslip, and reports the recalculated value when they
  ''' differ.
  ''' </summary>
  Private Function Check_VerificaValorParentalidade(IDEscola As Integer, Ano As Integer, Mes As Integer, Angola As Boolean, NIFEscola As String) As List(Of DTOValidadorDadosFunc)
    Dim out As New List(Of DTOValidadorDadosFunc)
    Dim u As New GLOBAL_.UtilService
    ' Provides DaVencimentoFuncionario, which rebuilds the payslip in memory for the comparison.
    Dim vencS As New VencimentosService
    Dim u2 As New UtilVencimentosService

    Dim query As String = "SELECT " & Vencimento.Pk_VencimentoColumn.QualifiedName & ", " &
                        Vencimento.Columns.FonteFinanciamento & ", " &
                        InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " &
                        InovarDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " &
                        InovarDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " &
                        InovarDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " &
                        Vencimento.ActividadeColumn.QualifiedName & ", " &
                        "SUM(" & VencimentosAbono.ValorColumn.QualifiedName & ") AS Valor "

    query &= "FROM " & Tables.VencimentosAbono & " INNER JOIN "
    query &= Tables.Vencimento & " ON " & VencimentosAbono.Fk_VencimentoColumn.QualifiedName & " = " & Vencimento.Pk_VencimentoColumn.QualifiedName & " INNER JOIN "
    query &= Tables.Pessoal & " ON " & Vencimento.Fk_PessoalColumn.QualifiedName & " = " & InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " INNER JOIN "
    query &= Tables.TabelaRubrica & " ON " & VencimentosAbono.Fk_AbonoColumn.QualifiedName & " = " & TabelaRubrica.Pk_TabelaRubricaColumn.QualifiedName & " "

    query &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes)  "
    ' The stored side counts only non-retroactive rubrics of type 18 with a nonzero value.
    query &= "AND (" & TabelaRubrica.RetroactivoColumn.QualifiedName & " = 0) AND (" & TabelaRubrica.TipoAbonoColumn.QualifiedName & " = 18) AND (" & VencimentosAbono.ValorColumn.QualifiedName & " <> 0) "

    ' Grouping on every selected column except the value gives one row per payslip, whose
    ' type-18 entries are summed and compared with the whole recalculated sum.
    query &= "GROUP BY " & Vencimento.Pk_VencimentoColumn.QualifiedName & ", " &
           Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ",  " &
           Vencimento.Columns.FonteFinanciamento & ", " &
           InovarDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " &
           Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & ", " &
           InovarDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " &
           Vencimento.ActividadeColumn.QualifiedName & " "

    ' No ORDER BY is added, so rows come back in whatever order the database returns.
    Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

    For Each r As DataRow In dt.Rows
      Dim docente As Boolean = False

      ' Stored sum of the type 18 entries for this payslip, 0 when the value is null.
      Dim _valor As Double = DataRows.Try(r, "Valor", 0R)

      'Vencimentos do Funcionário
      Dim pkvenc As Integer = DataRows.Try(r, "Pk_Vencimento", 0)
      Dim pkPess As Integer = DataRows.Try(r, "Pk_Pessoal", 0)
      Dim numproc As Integer = DataRows.Try(r, "Numproc", 0)
      Dim nome As String = DataRows.Try(r, "Nome", "")
      Dim fonte As Integer = DataRows.Try(r, "FonteFinanciamento", 0)
      Dim actividade As Integer = DataRows.Try(r, "Actividade", 0)

      If r("Docente") IsNot DBNull.Value Then
        If Trim(r("Docente")) = "S" Then
          docente = True
        End If
      End If

      'FUNCIONARIO E CARREIRA
      Dim oDTOVenc = vencS.DaVencimentoFuncionario(IDEscola, pkPess, Ano, Mes, fonte, actividade, 0, True, "", -1, "", False, -1, Angola, 0, NIFEscola, False)  'Estamos sempre a CALCULAR

      Dim totalIrsPensoes As Double = 0

      ' The recalculated side filters only by type 18, with no retroactive or zero-value
      ' condition, unlike the query.
      Dim listaabonoPensoes As IEnumerable(Of DTOVencimentoAbono) = oDTOVenc.Vencimentos_Abonos.Where(Function(x) x.Tipo_Abono = 18)
      ' When no recalculated entry has type 18, totalIrsPensoes stays 0, so any nonzero stored sum
      ' is flagged.
      If Not listaabonoPensoes Is Nothing AndAlso listaabonoPensoes.Count > 0 Then
        totalIrsPensoes = listaabonoPensoes.Sum(Function(x) x.Valor_Abono)
      End If

      ' Both sides are rounded to two decimals before comparing, so 120.004 and 120.001 both
      ' become 120.00 and pass, while 120.00 against 119.50 is flagged.
      If GLOBAL_.UtilService.Arredonda(_valor, 2) <> GLOBAL_.UtilService.Arredonda(totalIrsPensoes, 2) Then
        ' The message appends the unrounded recalculated total, converted to text with the current
        ' culture.
        out.Add(New DTOValidadorDadosFunc(pkvenc, pkPess, numproc, nome, docente, 0D, 0D, 0D, "Valor Recalculado: " & totalIrsPensoes))
      End If
    Next


    Return out
  End Function

End Class
End Namespace
