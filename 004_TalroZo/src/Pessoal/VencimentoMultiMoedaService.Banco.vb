Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsPESSOAL

Namespace Pessoal
Partial Public Class VencimentoMultiMoedaService

    ''' <summary>
    ''' The month's bank transfers in the second currency: one line per person with the month's payslips' amount in
    ''' that currency (VencimentoOutraMoedaValores), the person's second-currency IBAN, BIC and tax number, the bank
    ''' (its code, the IBAN's four digits after the check digits, named from ListaBancos) and the person's currency
    ''' (TipoVencimentoMultimoeda); Moeda narrows to one currency ("" for all).
    ''' </summary>
    Public Function GetFicheiroBanco(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal MesBloqueado As Boolean, ByVal ListaBancos As Dictionary(Of String, String),
                                     ByVal Moeda As String, ByVal LogUtilizadorIP As String) As DTOFicheiroBancoMultiMoeda
        ' Short aliases for the slip, staff and second-currency value tables keep the query below
        ' readable.
        Dim V As String = Tables.Vencimento, P As String = Tables.Pessoal, OM As String = Tables.VencimentoOutraMoedaValor
        ' The inner joins keep only slips that have second-currency value rows. Grouping by person
        ' gives one row each, with NULL values counted as 0 in the sum. MAX takes the staff
        ' fields, which are the same across a group because staff is joined on the person key.
        ' Rows are sorted by name.
        Dim S As String = "SELECT " & V & "." & Vencimento.Columns.Fk_Pessoal & " AS FK_Pessoal, MAX(" & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & ") AS Numproc, MAX(" & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & ") AS Nome, " &
                          "MAX(" & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nif_MultiMoeda & ") AS NIF, MAX(" & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Iban_MultiMoeda & ") AS IBAN, MAX(" &
                          P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Swift_Bic_MultiMoeda & ") AS BIC, MAX(" & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.TipoVencimentoMultimoeda & ") AS Moeda, SUM(ISNULL(" &
                          OM & "." & VencimentoOutraMoedaValor.Columns.ValorFinalOutraMoeda & ", 0)) AS Valor FROM " & V & " INNER JOIN " & OM & " ON " & OM & "." & VencimentoOutraMoedaValor.Columns.Fk_Vencimento & " = " & V & "." & Vencimento.Columns.Pk_Vencimento &
                          " INNER JOIN " & P & " ON " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " = " & V & "." & Vencimento.Columns.Fk_Pessoal &
                          " WHERE (" & V & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & V & "." & Vencimento.Columns.Mes & " = @Mes)" &
                          " GROUP BY " & V & "." & Vencimento.Columns.Fk_Pessoal & " ORDER BY Nome"
        ' School, year and month are passed as SQL parameters, not spliced into the query text.
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
        Dim Linhas As New List(Of DTOLinhaFicheiroBancoMultiMoeda)
        For Each R As DataRow In T.Rows
            Dim MoedaPessoa As String = Trim(R.Try("Moeda", ""))
            ' A row is skipped only when a currency filter is given and the person has a
            ' different, non-empty currency. People with no currency recorded pass any filter.
            If Moeda <> "" AndAlso MoedaPessoa <> "" AndAlso MoedaPessoa <> Moeda Then Continue For
            ' Spaces are removed so the bank code below is read from fixed positions.
            Dim IBAN As String = Replace(Trim(R.Try("IBAN", "")), " ", "")
            ' The four characters after the country code and check digits form the bank code. An
            ' IBAN shorter than 8 characters gives an empty code.
            Dim Codigo As String = If(IBAN.Length >= 8, IBAN.Substring(4, 4), "")
            Dim NomeBanco As String = ""
            ' A missing ListaBancos or an unknown code leaves the bank name empty.
            If ListaBancos IsNot Nothing AndAlso ListaBancos.ContainsKey(Codigo) Then NomeBanco = ListaBancos(Codigo)
            ' The summed value is rounded to two decimals, e.g. 1234.567 becomes 1234.57.
            Dim Valor As Double = GLOBAL_.UtilService.Arredonda(R.Try(Of Double)("Valor", 0), 2)
            ' The same rounded Valor is passed in two argument positions.
            Linhas.Add(New DTOLinhaFicheiroBancoMultiMoeda(0, 0, R.Try("FK_Pessoal", 0), R.Try("Numproc", 0), R.Try("Nome", ""), R.Try("NIF", ""), IBAN, Trim(R.Try("BIC", "")), Codigo, NomeBanco,
                                                           MoedaPessoa, Valor, False, Valor))
        Next
        ' With no matching rows the list is empty, not Nothing.
        Return New DTOFicheiroBancoMultiMoeda With {._ListaVencimentos = Linhas}
    End Function

End Class
End Namespace
