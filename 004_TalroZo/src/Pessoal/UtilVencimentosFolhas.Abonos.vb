' Builds, for one school, year, month and funding source, a list of per-employee values for the
' given rubric, each row carrying a process number, name, rate text, activity, taxable base and
' value. The rubric record is read first: its Docente flag picks teaching or non-teaching staff,
' and its Retroactivo flag switches every entity filter to years before Ano. A pre-query then
' collects the employees who hold matching type-1 entries. One of five query branches fills a
' shared DataTable with the same column names. A final loop rounds each row, may drop zero rows,
' and turns each one into a DTOVencimentoAbono.
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALPESSOAL
Imports SubSonic
Imports InovarDal.SubSonicHelper
Imports TalroZo.DALDTOs

Namespace Pessoal
    Partial Public Class UtilVencimentosFolhas

        ''' <summary>
        ''' Only the first true flag, in the order EntidadeADSE, EntidadeCGA, EntidadeSS,
        ''' FolhaUnica, picks the query. CodigosCGAIgnorar has .Count read in the CGA and SS
        ''' branches, so it must be a list there, even when empty. The result holds one DTO per
        ''' table row that passes the zero filter.
        ''' </summary>
        Public Function GetValoresAbonosFolhaVencimentosComFuncionarios(
            IDEscola As Integer,
            Ano As Integer,
            Mes As Integer,
            FonteFinanc As Integer,
            IDVinculo As Integer,
            FolhaUnica As Boolean,
            IDRubrica As Integer,
            EntidadeADSE As Boolean,
            EntidadeCGA As Boolean,
            EntidadeSS As Boolean,
            IgnorarValoresZero As Boolean,
            CodigosCGAIgnorar As List(Of String)
            ) As List(Of DTOVencimentoAbono)

            Dim Util As New UtilService()
            ' Every branch leaves its rows here under the names Processo, Nome, Valor and
            ' Actividade, which the final loop reads. ADSE, CGA and SS rows also carry Taxa and
            ' Tributavel.
            Dim dtCGATemp As New DataTable()
            Dim result As New List(Of DTOVencimentoAbono)

            'Verififca se Docente ou Não Docente
            Dim Docenciaaux As String = "S"
            ' Docenciaaux ("S"/"N") is compared with the Pessoal.Docente column. Docencia is -1
            ' for a teaching rubric and 0 otherwise, and it is passed as the first argument of
            ' each DTO.
            Dim Docencia As Integer = -1

            ' When set, the ADSE, CGA and SS filters keep only entries dated before Ano instead of
            ' from Ano onward.
            Dim anularCGA As Boolean = False

            ' The rubric named by IDRubrica supplies both switches above: Docente sets the staff
            ' type and Retroactivo sets the year direction.
            Dim Doce As New GalmelioDal.DALPESSOAL.TabelaRubrica(IDRubrica)
            If Not Doce.Docente Then
                Docenciaaux = "N"
                Docencia = 0
            End If

            If Doce.Retroactivo = True Then
                anularCGA = True
            End If

            Dim DocenteCom As New List(Of Integer)

            ' Finds distinct employees with a salary record for the year, month and funding source
            ' that has an allowance entry whose rubric is TipoAbono 1 and shares this rubric's
            ' Docente flag. This query has no school filter.
            Dim StrQ As String = "select distinct fk_pessoal from vencimentos inner join VencimentosAbonos on PK_Vencimento = FK_Vencimento" &
                " inner join TabelaRubricas on Pk_TabelaRubrica=FK_Abono "
            StrQ &= "where (Ano = @Ano) and (Mes = @Mes) and (FonteFinanciamento = @FonteFinanc)" &
                " and (TipoAbono = 1) and (TabelaRubricas.Docente = @Doc) "

            ' Turns Docencia into the bit compared with TabelaRubricas.Docente: -1 (teaching)
            ' gives 1, and 0 (non-teaching) gives 0.
            Dim compl As Integer = If(Docencia = 0, 0, 1)
            Dim dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, StrQ, SQL.Parameter("Ano", Ano), {
                SQL.Parameter("Mes", Mes),
                SQL.Parameter("FonteFinanc", FonteFinanc),
                SQL.Parameter("Doc", compl)
                })

            ' With no rows, DocenteCom stays empty and the entity branches filter on
            ' Pessoal.Docente with Docenciaaux instead of an IN list.
            If dt.Rows.Count > 0 Then
                DocenteCom = dt.ColumnAsList("fk_pessoal")
            End If

            ' The mapping loop below tests EntidadeSS and EntidadeADSE/EntidadeCGA again on their
            ' own. The row shape it expects therefore follows those flags, not only the branch
            ' that ran here.
            Select Case True
                Case EntidadeADSE

                    ' Per process number, name and activity, sums Remuneracao as Tributavel and
                    ' ValorEntidade as Valor. Taxa is an empty string so the mapping loop can read
                    ' that column.
                    Dim StrSQL As String = DB.Select(
                        GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & " AS Processo", Vencimento.NomeColumn.QualifiedName,
                        " SUM(" & VencimentosDescontosADSE.Columns.Remuneracao & ") AS Tributavel ",
                        " SUM(" & VencimentosDescontosADSE.Columns.ValorEntidade & ") AS Valor, '' AS Taxa ", Vencimento.Columns.Actividade) _
                    .From(VencimentosDescontosADSE.Schema) _
                    .InnerJoin(Vencimento.Pk_VencimentoColumn, VencimentosDescontosADSE.Fk_VencimentoColumn) _
                    .InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn) _
                    .BuildSqlStatement()

                    ' The WHERE text is appended to the statement built by SubSonic, so the built
                    ' SELECT must end without a WHERE clause of its own.
                    StrSQL &= "WHERE (" & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Vencimento.Columns.Ano & " = @Ano) AND (" _
                        & Vencimento.Columns.Mes & " = @Mes) AND (" & Vencimento.Columns.FonteFinanciamento & " = @FonteFinanc) "

                    ' The employee list from the pre-query takes priority. The Docente column
                    ' filter applies only when that list is empty.
                    If DocenteCom.Count > 0 Then
                        StrSQL &= "And (" & Vencimento.Fk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(DocenteCom) & ") "
                    Else
                        StrSQL &= "And (" & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & " = @Docente) "
                    End If

                    ' Example with Ano = 2024: a retroactive rubric keeps AnoDesconto 2023 and
                    ' earlier, and any other rubric keeps 2024 onward.
                    If anularCGA Then
                        StrSQL &= " And (" & VencimentosDescontosADSE.Columns.AnoDesconto & " < @Ano) "
                    Else
                        StrSQL &= " And (" & VencimentosDescontosADSE.Columns.AnoDesconto & " >= @Ano) "
                    End If

                    ' Movement type 9 is left out here and read by the second query, which is
                    ' subtracted afterwards.
                    StrSQL &= "And (" & VencimentosDescontosADSE.TipoMovimentoColumn.QualifiedName & " <> 9) "

                    StrSQL &= "GROUP BY " & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Vencimento.NomeColumn.QualifiedName & ", " & Vencimento.Columns.Actividade & " "

                    ' @Docente is sent even when the IN list replaced the Docente filter, in which
                    ' case the SQL doesn't reference it.
                    dtCGATemp = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, StrSQL,
                        SQL.Parameter("IDEscola", IDEscola), {
                        SQL.Parameter("Ano", Ano),
                        SQL.Parameter("Mes", Mes),
                        SQL.Parameter("FonteFinanc", FonteFinanc),
                        SQL.Parameter("Docente", Docenciaaux)
                        })

                    '----------------------------------------------------
                    '---ADSE Regularizacao----

                    StrSQL = DB.Select(
                        GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & " AS Processo", Vencimento.NomeColumn.QualifiedName,
                        " SUM(" & VencimentosDescontosADSE.Columns.Remuneracao & ") AS Tributavel ",
                        " SUM(" & VencimentosDescontosADSE.Columns.ValorEntidade & ") AS Valor, '' AS Taxa ", Vencimento.Columns.Actividade) _
                    .From(VencimentosDescontosADSE.Schema) _
                    .InnerJoin(Vencimento.Pk_VencimentoColumn, VencimentosDescontosADSE.Fk_VencimentoColumn) _
                    .InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn) _
                    .BuildSqlStatement()

                    StrSQL &= "WHERE (" & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Vencimento.Columns.Ano & " = @Ano) AND (" _
                        & Vencimento.Columns.Mes & " = @Mes) AND (" & Vencimento.Columns.FonteFinanciamento & " = @FonteFinanc) "

                    If DocenteCom.Count > 0 Then
                        StrSQL &= "And (" & Vencimento.Fk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(DocenteCom) & ") "
                    Else
                        StrSQL &= "And (" & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & " = @Docente) "
                    End If

                    If anularCGA Then
                        StrSQL &= " And (" & VencimentosDescontosADSE.Columns.AnoDesconto & " < @Ano) "
                    Else
                        StrSQL &= " And (" & VencimentosDescontosADSE.Columns.AnoDesconto & " >= @Ano) "
                    End If

                    StrSQL &= "And (" & VencimentosDescontosADSE.TipoMovimentoColumn.QualifiedName & " = 9) "

                    StrSQL &= "GROUP BY " & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Vencimento.NomeColumn.QualifiedName & ", " & Vencimento.Columns.Actividade & " "

                    ' These per-employee totals are subtracted from the matching rows of dtCGATemp
                    ' and are never returned themselves.
                    Dim dtADSERegular As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, StrSQL,
                        SQL.Parameter("IDEscola", IDEscola), {
                        SQL.Parameter("Ano", Ano),
                        SQL.Parameter("Mes", Mes),
                        SQL.Parameter("FonteFinanc", FonteFinanc),
                        SQL.Parameter("Docente", Docenciaaux)
                        })

                    '----------------------------------------------------
                    'juncao
                    For Each row As DataRow In dtADSERegular.Rows
                        ' Matches on Processo alone, so an employee with several activity rows has
                        ' the full amount taken from each. A row with no Processo falls back to 0,
                        ' and regularisation rows with no main row are ignored.
                        For Each row2 As DataRow In dtCGATemp.Select("Processo = " & row.Try("Processo", 0))
                            ' Example: main Tributavel 1500.00 and Valor 120.50, regularisation
                            ' 300.00 and 20.25, give 1200.00 and 100.25, each rounded to 2
                            ' decimals.
                            row2("Tributavel") = Math.Round(row2.Try(Of Double)("Tributavel", 0) - row.Try(Of Double)("Tributavel", 0), 2)
                            row2("Valor") = Math.Round(row2.Try(Of Double)("Valor", 0) - row.Try(Of Double)("Valor", 0), 2)
                        Next
                    Next


                ' Sums Remuneracao as Tributavel and EntidadePatronal as Valor. The join to
                ' CodigosSituacaoCGA exists so that rows can be excluded by situation code.
                Case EntidadeCGA

                    Dim StrSQL As String = DB.Select(
                        GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & " AS Processo", Vencimento.NomeColumn.QualifiedName,
                        " SUM(" & VencimentosDescontosCGA.Columns.Remuneracao & ") AS Tributavel ",
                        " SUM(" & VencimentosDescontosCGA.Columns.EntidadePatronal & ") AS Valor, '' AS Taxa ", Vencimento.Columns.Actividade) _
                    .From(VencimentosDescontosCGA.Schema) _
                    .InnerJoin(Vencimento.Pk_VencimentoColumn, VencimentosDescontosCGA.Fk_VencimentoColumn) _
                    .InnerJoin(CodigosSituacaoCGA.Pk_CodigoSituacaoCGAColumn, VencimentosDescontosCGA.Fk_CodigoSituacaoCGAColumn) _
                    .InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn) _
                    .BuildSqlStatement()

                    StrSQL &= "WHERE (" & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Vencimento.Columns.Ano & " = @Ano) AND (" _
                        & Vencimento.Columns.Mes & " = @Mes) AND (" & Vencimento.Columns.FonteFinanciamento & " = @FonteFinanc) "

                    If DocenteCom.Count > 0 Then
                        StrSQL &= "And (" & Vencimento.Fk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(DocenteCom) & ") "
                    Else
                        StrSQL &= "And (" & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & " = @Docente) "
                    End If

                    ' DataEfeito is compared with 1 January of Ano, the @AnoInicio value, passed
                    ' through CONVERT with style 105.
                    If anularCGA Then
                        StrSQL &= " And (" & VencimentosDescontosCGA.Columns.DataEfeito & " < CONVERT(DATETIME,@AnoInicio,105)) "
                    Else
                        StrSQL &= " And (" & VencimentosDescontosCGA.Columns.DataEfeito & " >= CONVERT(DATETIME,@AnoInicio,105)) "
                    End If

                    ' An empty list adds no condition. Otherwise, rows whose situation code is in
                    ' the list are dropped before summing.
                    If CodigosCGAIgnorar.Count > 0 Then
                        StrSQL &= "And (" & CodigosSituacaoCGA.CodigoColumn.QualifiedName & " Not IN " & UtilService.BuildIN(CodigosCGAIgnorar) & ") "
                    End If

                    StrSQL &= "GROUP BY " & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Vencimento.NomeColumn.QualifiedName & ", " & Vencimento.Columns.Actividade & " "

                    ' AnoInicio is built as 1 January of Ano and feeds the date comparison above.
                    dtCGATemp = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, StrSQL,
                        SQL.Parameter("IDEscola", IDEscola), {
                        SQL.Parameter("Ano", Ano),
                        SQL.Parameter("AnoInicio", New DateTime(Ano, 1, 1).Date),
                        SQL.Parameter("Mes", Mes),
                        SQL.Parameter("FonteFinanc", FonteFinanc),
                        SQL.Parameter("Docente", Docenciaaux)
                        })

                ' Here the table is built by hand with the same column names, so the mapping loop
                ' can read it the same way. It is then filled from two queries.
                Case EntidadeSS

                    ' Rows.Add below passes values by position, so the order Processo, Nome,
                    ' Valor, Tributavel, Taxa, Actividade must stay as declared.
                    dtCGATemp = New DataTable
                    dtCGATemp.Columns.Add("Processo", GetType(Integer))
                    dtCGATemp.Columns.Add("Nome", GetType(String))
                    dtCGATemp.Columns.Add("Valor", GetType(Double))
                    dtCGATemp.Columns.Add("Tributavel", GetType(Double))
                    dtCGATemp.Columns.Add("Taxa", GetType(String))
                    dtCGATemp.Columns.Add("Actividade", GetType(String))
                    dtCGATemp.AcceptChanges()

                    ' Sums CGA remuneration per employee, SS rate and activity. Only salary
                    ' records with a nonzero TaxaEntidadeSS are kept, and the excluded situation
                    ' codes still apply.
                    Dim StrSQL As String = DB.Select(
                        GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & " AS Processo", Vencimento.NomeColumn.QualifiedName,
                        " SUM(" & VencimentosDescontosCGA.Columns.Remuneracao & ") AS Remuneracao",
                        Vencimento.Columns.TaxaEntidadeSS, Vencimento.Columns.Actividade) _
                    .From(VencimentosDescontosCGA.Schema) _
                    .InnerJoin(Vencimento.Pk_VencimentoColumn, VencimentosDescontosCGA.Fk_VencimentoColumn) _
                    .InnerJoin(CodigosSituacaoCGA.Pk_CodigoSituacaoCGAColumn, VencimentosDescontosCGA.Fk_CodigoSituacaoCGAColumn) _
                    .InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn) _
                    .BuildSqlStatement()

                    StrSQL &= "WHERE (" & Vencimento.Columns.Fk_Escola & " = @IDEscola) And (" & Vencimento.Columns.Ano & " = @Ano) And (" _
                    & Vencimento.Columns.Mes & " = @Mes) And (" & Vencimento.Columns.FonteFinanciamento & " = @FonteFinanc) AND (" _
                    & Vencimento.Columns.TaxaEntidadeSS & " <> 0) "

                    If DocenteCom.Count > 0 Then
                        StrSQL &= "And (" & Vencimento.Fk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(DocenteCom) & ") "
                    Else
                        ' Unlike the other branches, the Docente value goes into the SQL as a
                        ' literal. Docenciaaux can only be "S" or "N" here.
                        StrSQL &= "And (" & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & " = '" & Docenciaaux & "') "
                    End If

                    If anularCGA Then
                        StrSQL &= " AND (" & VencimentosDescontosCGA.Columns.DataEfeito & " < CONVERT(DATETIME,@AnoC,105)) "
                    Else
                        StrSQL &= " AND (" & VencimentosDescontosCGA.Columns.DataEfeito & " >= CONVERT(DATETIME,@AnoC,105)) "
                    End If

                    If CodigosCGAIgnorar.Count > 0 Then
                        StrSQL &= "AND (" & CodigosSituacaoCGA.CodigoColumn.QualifiedName & " NOT IN " & UtilService.BuildIN(CodigosCGAIgnorar) & ") "
                    End If

                    StrSQL &= "GROUP BY " & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Vencimento.NomeColumn.QualifiedName & ", " & Vencimento.Columns.TaxaEntidadeSS & ", " & Vencimento.Columns.Actividade & " "

                    ' No @Docente parameter is sent, because that filter is inline text in this
                    ' query.
                    Dim dtCGAST As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, StrSQL,
                        SQL.Parameter("AnoC", New DateTime(Ano, 1, 1).Date), {
                            SQL.Parameter("Ano", Ano),
                            SQL.Parameter("IDEscola", IDEscola),
                            SQL.Parameter("Mes", Mes),
                            SQL.Parameter("FonteFinanc", FonteFinanc)
                            })

                    ' Each CGA row is added with Valor 0 and its summed remuneration as
                    ' Tributavel. For a rate of 11, Nome becomes "Name (11 %)" and Taxa becomes
                    ' "11 %".
                    For Each row As DataRow In dtCGAST.Rows
                        Dim Remuneracao As Double = 0
                        dtCGATemp.Rows.Add(CInt(row("Processo")), CStr(row("Nome")) & " (" & CStr(row("TaxaEntidadeSS")) & " %)", Remuneracao, CDbl(row("Remuneracao")), CStr(row("TaxaEntidadeSS")) & " %", CStr(row("Actividade")))
                    Next

                    dtCGATemp.AcceptChanges()

                    ' Reads the individual social security entries. The GROUP BY below includes
                    ' their primary key, so each entry stays a separate row.
                    StrSQL = DB.Select(
                        GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & " AS Processo", Vencimento.NomeColumn.QualifiedName,
                        VencimentosDescontosSegSocial.Columns.ValorAbono,
                        VencimentosDescontosSegSocial.Columns.ValorDesconto,
                        VencimentosDescontosSegSocial.Columns.SinalDias,
                        Vencimento.Columns.TaxaEntidadeSS,
                        Vencimento.Columns.Actividade).From(VencimentosDescontosSegSocial.Schema) _
                    .InnerJoin(Vencimento.Pk_VencimentoColumn, VencimentosDescontosSegSocial.Fk_VencimentoColumn) _
                    .InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn) _
                    .BuildSqlStatement()

                    StrSQL &= "WHERE (" & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Vencimento.Columns.Ano & " = @Ano) AND (" _
                    & Vencimento.Columns.Mes & " = @Mes) AND (" & Vencimento.Columns.FonteFinanciamento & " = @FonteFinanc) "


                    If DocenteCom.Count > 0 Then
                        StrSQL &= "And (" & Vencimento.Fk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(DocenteCom) & ") "
                    Else
                        StrSQL &= "And  (" & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & " = @Docente) "
                    End If

                    ' The first four characters of AnoMesReferencia are compared with Ano as the
                    ' year of reference.
                    If anularCGA Then
                        StrSQL &= " And (LEFT(" & VencimentosDescontosSegSocial.Columns.AnoMesReferencia & ", 4) < @Ano) "
                    Else
                        StrSQL &= " And (LEFT(" & VencimentosDescontosSegSocial.Columns.AnoMesReferencia & ", 4) >= @Ano) "
                    End If

                    StrSQL &= "GROUP BY " & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Vencimento.NomeColumn.QualifiedName & "," & VencimentosDescontosSegSocial.Columns.Pk_VencimentoDescontoSegSocial & ", " & VencimentosDescontosSegSocial.Columns.ValorDesconto & ", " & VencimentosDescontosSegSocial.Columns.SinalDias & ", " & VencimentosDescontosSegSocial.Columns.ValorAbono & ", " & Vencimento.Columns.TaxaEntidadeSS & ", " _
                        & Vencimento.Columns.Actividade & " "

                    Dim dtCGANC As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, StrSQL, SQL.Parameter("IDEscola", IDEscola), {
                        SQL.Parameter("Ano", Ano),
                        SQL.Parameter("Mes", Mes),
                        SQL.Parameter("FonteFinanc", FonteFinanc),
                        SQL.Parameter("Docente", Docenciaaux)
                        })

                    For Each row As DataRow In dtCGANC.Rows
                        Dim Taxa As Double = CDbl(row("TaxaEntidadeSS")) / 100
                        Dim ValorAbono As Double = CDbl(row("ValorAbono"))

                        Dim ValorAbonoOriginal As Double = CDbl(row("ValorAbono"))

                        ' The DBNull check comes first. A SinalDias of "-" flips the sign, so an
                        ' abono of 50 is stored as -50.
                        If Not row("SinalDias") Is DBNull.Value Then

                            If row.Try(Of String)("SinalDias", "") = "-" Then
                                ValorAbono = -1 * ValorAbono
                                ValorAbonoOriginal = -1 * ValorAbonoOriginal
                            End If
                        End If

                        ' In these rows the discount amount becomes Valor, and the signed abono
                        ' amount goes into the Tributavel position on the next line.
                        Dim Remuneracao As Double = CDbl(row("ValorDesconto"))

                        dtCGATemp.Rows.Add(CInt(row("Processo")), CStr(row("Nome")) & " (" & CStr(row("TaxaEntidadeSS")) & " %)", Remuneracao,
                                           ValorAbonoOriginal, CStr(row("TaxaEntidadeSS")) & " %", CStr(row("Actividade")))

                    Next

                    dtCGATemp.AcceptChanges()



                ' Lists the rubric's amounts per employee. The GROUP BY includes Valor, so equal
                ' amounts for one employee and activity collapse into a single row, and different
                ' amounts stay separate.
                Case FolhaUnica

                    Dim StrSQL As String = DB.Select(
             GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & " AS Processo", Vencimento.NomeColumn.QualifiedName, VencimentosAbono.ValorColumn.QualifiedName, Vencimento.ActividadeColumn.QualifiedName) _
            .From(VencimentosAbono.Schema) _
            .InnerJoin(Vencimento.Pk_VencimentoColumn, VencimentosAbono.Fk_VencimentoColumn) _
            .InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn) _
            .BuildSqlStatement()

                    StrSQL &= "Where (" & Vencimento.Columns.Fk_Escola & " = @IDEscola)" _
                    & " And (" & VencimentosAbono.Columns.Fk_Abono & " = @IDRubrica)" _
                    & " And (" & Vencimento.Columns.Ano & " = @Ano) " _
                    & "And (" & Vencimento.Columns.Mes & " = @Mes) " _
                    & "And (" & Vencimento.Columns.FonteFinanciamento & " = @FonteFinanc) "

                    ' Link type 7 is handled on its own. Asking for 7 returns only link 7. Any
                    ' other IDVinculo returns every link except 7, and the value itself is not
                    ' used in the filter.
                    If IDVinculo = 7 Then
                        StrSQL &= "And (" & Vencimento.Fk_VinculoColumn.QualifiedName & " = @IDVinculo) "
                    Else
                        StrSQL &= "And (" & Vencimento.Fk_VinculoColumn.QualifiedName & " <> 7) "
                    End If

                    StrSQL &= "GROUP BY " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & Vencimento.NomeColumn.QualifiedName & ", " & VencimentosAbono.ValorColumn.QualifiedName & ", " _
                        & Vencimento.ActividadeColumn.QualifiedName & " "

                    ' Sorting by name fixes the order of the returned list for this branch.
                    StrSQL &= "Order BY " & Vencimento.NomeColumn.QualifiedName & " "

                    dtCGATemp = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, StrSQL, SQL.Parameter("IDEscola", IDEscola), {
                        SQL.Parameter("Ano", Ano),
                        SQL.Parameter("IDRubrica", IDRubrica),
                        SQL.Parameter("Mes", Mes),
                        SQL.Parameter("FonteFinanc", FonteFinanc),
                        SQL.Parameter("IDVinculo", IDVinculo)
                        })

                ' Unlike FolhaUnica, this sums Valor per Processo, name and activity. These rows have no
                ' Taxa or Tributavel columns.
                Case Else

                    ' Unlike FolhaUnica, the link filter here is an exact match on IDVinculo. The
                    ' values go through SubSonic's fluent Where/IsEqualTo calls rather than SQL
                    ' text.
                    dtCGATemp = DB.Select(
                    New Aggregate(GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn, "Processo", AggregateFunction.GroupBy),
                    New Aggregate(Vencimento.NomeColumn, "Nome", AggregateFunction.GroupBy),
                     New Aggregate(VencimentosAbono.ValorColumn, "Valor", AggregateFunction.Sum),
                    New Aggregate(Vencimento.ActividadeColumn, "Actividade", AggregateFunction.GroupBy)) _
                    .From(VencimentosAbono.Schema) _
                    .InnerJoin(Vencimento.Pk_VencimentoColumn, VencimentosAbono.Fk_VencimentoColumn) _
                    .InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn) _
                    .Where(Vencimento.Columns.Fk_Escola) _
                    .IsEqualTo(IDEscola) _
                    .And(VencimentosAbono.Columns.Fk_Abono) _
                    .IsEqualTo(IDRubrica) _
                    .And(Vencimento.Columns.Ano) _
                    .IsEqualTo(Ano) _
                    .And(Vencimento.Columns.Mes) _
                    .IsEqualTo(Mes) _
                    .And(Vencimento.Columns.FonteFinanciamento) _
                    .IsEqualTo(FonteFinanc) _
                    .And(Vencimento.Columns.Fk_Vinculo) _
                    .IsEqualTo(IDVinculo) _
                    .OrderAsc(Vencimento.NomeColumn.QualifiedName _
                    ).ExecuteDataSet.Tables(0)
            End Select

            ' SS rows are always added, even with Valor 0, because IgnorarValoresZero is only
            ' checked on the other paths.
            For Each row As DataRow In dtCGATemp.Rows
                If EntidadeSS Then

                    ' Actividade goes through CInt, so it must hold a numeric value. Tributavel is
                    ' read with a default of 0, and both amounts are rounded to 2 decimals by
                    ' Arredonda.
                    result.Add(New DTOVencimentoAbono(Docencia, 0, 0, CStr(row("Processo")), CStr(row("Nome")), CStr(row("Taxa")), CInt(row("Actividade")), False, UtilService.Arredonda(row.Try(Of Double)("Tributavel", 0), 2), UtilService.Arredonda(CDbl(row("Valor")), 2), 0))

                ElseIf CDbl(row("Valor")) <> 0 Then
                    ' ADSE and CGA rows pass their Taxa and Tributavel. FolhaUnica and default
                    ' rows lack those columns, so an empty rate and 0 are passed instead.
                    If EntidadeADSE Or EntidadeCGA Then
                        result.Add(New DTOVencimentoAbono(Docencia, 0, 0, CStr(row("Processo")), CStr(row("Nome")), CStr(row("Taxa")), CInt(row("Actividade")), False, UtilService.Arredonda(row.Try(Of Double)("Tributavel", 0), 2), UtilService.Arredonda(CDbl(row("Valor")), 2), 0))
                    Else
                        result.Add(New DTOVencimentoAbono(Docencia, 0, 0, CStr(row("Processo")), CStr(row("Nome")), "", CInt(row("Actividade")), False, 0, UtilService.Arredonda(CDbl(row("Valor")), 2), 0))
                    End If
                Else
                    ' Zero rows are kept only when IgnorarValoresZero is False. An ADSE employee
                    ' fully offset by regularisation (20.25 − 20.25 = 0) is therefore dropped when
                    ' it is True.
                    If Not IgnorarValoresZero Then
                        If EntidadeADSE Or EntidadeCGA Then
                            result.Add(New DTOVencimentoAbono(Docencia, 0, 0, CStr(row("Processo")), CStr(row("Nome")), CStr(row("Taxa")), CInt(row("Actividade")), False, UtilService.Arredonda(row.Try(Of Double)("Tributavel", 0), 2), UtilService.Arredonda(CDbl(row("Valor")), 2), 0))
                        Else
                            result.Add(New DTOVencimentoAbono(Docencia, 0, 0, CStr(row("Processo")), CStr(row("Nome")), "", CInt(row("Actividade")), False, 0, UtilService.Arredonda(CDbl(row("Valor")), 2), 0))
                        End If
                    End If
                End If
            Next
            ' The list follows dtCGATemp's row order. This is alphabetical by name for FolhaUnica
            ' and the default branch, and for the other branches it is whatever order the queries
            ' return.
            Return result
        End Function

    End Class
End Namespace
