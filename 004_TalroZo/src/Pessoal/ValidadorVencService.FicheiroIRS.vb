' Checks one school's stored IRS file for a given year and month against payroll data and returns
' one validation row per employee whose figures disagree. Check_DiferencasFicheiroIRS loads the
' stored file through IRSService.DaFicheiroIRS, recalculates the file lines with a routine chosen
' by year and month, and compares the two sets in both directions by employee and income type.
' Check_DiferencasTotalIRS_TotalFicheiroIRS instead sums IRS discounts straight from the payroll
' tables and compares each employee's total with the sum of Retencao_Ano in the stored file. Both
' return an empty list when nothing differs.
Imports System.Web
Imports System.Data.SqlClient

Imports MilaLia.Core

Imports TalroZo.DALDTOsPESSOAL
Imports InovarDal.DALPESSOAL

Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports InovarDal.SubSonicHelper
Imports TalroZo.Pessoal

Namespace Pessoal
    Partial Public Class ValidadorVencService

#Region "Metodos Privados"

#Region "IRS - Constrole/Teste"

        ''' <summary>
        ''' Compares stored file lines with freshly calculated ones. Each mismatch becomes a
        ''' DTOValidadorDadosFunc with payslip id 0, teacher flag False and zero amounts; only the
        ''' message text describes the difference.
        ''' </summary>
        Private Function Check_DiferencasFicheiroIRS(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
            Dim res As New List(Of DTOValidadorDadosFunc)

            Dim irsSvc As New IRSService
            ' Employee ids flagged in the first pass. The second pass skips every calculated line
            ' of these employees, whatever the income type, so an employee is reported from one
            ' side only.
            Dim lstFuncProbl As New List(Of Integer)

            ' From 2019 onward the check is not run, and the file is not even loaded.
            If Ano >= 2019 Then
                Return res
            End If

            Dim dto As DTOFicheiroIRS = irsSvc.DaFicheiroIRS(IDEscola, Ano, Mes, True, "", False)

            'Caso não haja Ficheiro para este Ano/Mês apenas sai
            If dto.PK_FicheiroIRS = 0 Then
                ' A primary key of 0 means no file is stored for this period, so there is nothing
                ' to compare.
                Return res
            End If

            ' Despite its name, this flag is set for months 1 to 5 of 2014.
            Dim MesJanFevMarch2014 As Boolean = False

            Select Case Ano

                Case 2014
                    ' Caso seja Jan, Feb, Mar, Apr, Mai
                    If Mes = 1 Or Mes = 2 Or Mes = 3 Or Mes = 4 Or Mes = 5 Then ' Mes em que não existem Retroativos
                        MesJanFevMarch2014 = True
                    End If

            End Select

            Dim lstIRS As New List(Of DTOLinhaFicheiroIRS)

            ' The order of the tests picks the routine. For example, 2014/3 uses the January–May
            ' routine. Any period for which checkIRSAposJunho2014 returns True uses the after-June
            ' routine, even when the year is 2015 or later. Otherwise 2015 onward uses the
            ' from-2015 routine, and anything else uses the plain monthly one.
            If MesJanFevMarch2014 Then
                lstIRS = irsSvc.CalculaValoresFicheiroIRS_MensalJanFevMarAbrMai_2014(IDEscola, Ano, Mes, 0)
            Else
                If UtilVencimentosService.checkIRSAposJunho2014(Ano, Mes) Then
                    lstIRS = irsSvc.CalculaValoresFicheiroIRS_MensalAposJunho2014(IDEscola, Ano, Mes, 0)
                ElseIf Ano >= 2015 Then
                    lstIRS = irsSvc.CalculaValoresFicheiroIRS_MensalAPartir2015(IDEscola, Ano, Mes, 0)
                Else
                    lstIRS = irsSvc.CalculaValoresFicheiroIRS_Mensal(IDEscola, Ano, Mes, 0)
                End If
            End If

            ' First pass: each stored line is matched to calculated lines with the same employee
            ' and income type. Only the first match is compared.
            For Each l In dto.FicheiroIRS_Linhas

                Dim idFuncionario As Integer = l.FK_Pessoal
                Dim tipoRendimentoFunc As String = l.Tipo_Rendimento

                Dim lL = lstIRS.Where(Function(x) x.FK_Pessoal = idFuncionario AndAlso x.Tipo_Rendimento = tipoRendimentoFunc).ToList

                ' The stored line has no calculated counterpart, so the income type is reported.
                If lL Is Nothing OrElse lL.Count = 0 Then
                    lstFuncProbl.Add(l.FK_Pessoal)
                    res.Add(New DTOValidadorDadosFunc(0, l.FK_Pessoal, l.Numero_Processo, l.Nome_Funcionario, False, 0, 0, 0, "Tipo Rendimento " & tipoRendimentoFunc))
                Else
                    'Elemento no ficheiro; verificar se os valores batem certo
                    If l.AnosAnteriores_Valor <> lL.Item(0).AnosAnteriores_Valor Then ' anos anteriores
                        ' The ElseIf chain reports only the first differing field, in this order:
                        ' previous years, contributions, supplementary IRS, year income,
                        ' retention, unions. The amount shown is stored minus calculated, rounded
                        ' to 2 places. For example, stored Retencao_Ano 120.50 and calculated
                        ' 118.25 give "Retenção 2.25".
                        lstFuncProbl.Add(l.FK_Pessoal)
                        res.Add(New DTOValidadorDadosFunc(0, l.FK_Pessoal, l.Numero_Processo, l.Nome_Funcionario, False, 0, 0, 0, "Anos Anteriores " & Math.Round(l.AnosAnteriores_Valor - lL.Item(0).AnosAnteriores_Valor, 2)))
                    ElseIf l.Contribuicao_Final <> lL.Item(0).Contribuicao_Final Then ' contribuições
                        lstFuncProbl.Add(l.FK_Pessoal)
                        res.Add(New DTOValidadorDadosFunc(0, l.FK_Pessoal, l.Numero_Processo, l.Nome_Funcionario, False, 0, 0, 0, "Contribuições " & Math.Round(l.Contribuicao_Final - lL.Item(0).Contribuicao_Final, 2)))
                    ElseIf l.Desconto_IRSSuplementar <> lL.Item(0).Desconto_IRSSuplementar Then
                        lstFuncProbl.Add(l.FK_Pessoal)
                        res.Add(New DTOValidadorDadosFunc(0, l.FK_Pessoal, l.Numero_Processo, l.Nome_Funcionario, False, 0, 0, 0, "IRS Supl " & Math.Round(l.Desconto_IRSSuplementar - lL.Item(0).Desconto_IRSSuplementar, 2)))
                    ElseIf l.Rendimentos_Ano <> lL.Item(0).Rendimentos_Ano Then
                        lstFuncProbl.Add(l.FK_Pessoal)
                        res.Add(New DTOValidadorDadosFunc(0, l.FK_Pessoal, l.Numero_Processo, l.Nome_Funcionario, False, 0, 0, 0, "Rendimentos do Ano " & Math.Round(l.Rendimentos_Ano - lL.Item(0).Rendimentos_Ano, 2)))
                    ElseIf l.Retencao_Ano <> lL.Item(0).Retencao_Ano Then
                        lstFuncProbl.Add(l.FK_Pessoal)
                        res.Add(New DTOValidadorDadosFunc(0, l.FK_Pessoal, l.Numero_Processo, l.Nome_Funcionario, False, 0, 0, 0, "Retenção " & Math.Round(l.Retencao_Ano - lL.Item(0).Retencao_Ano, 2)))
                    ElseIf l.Quotizacao_Sindicatos <> lL.Item(0).Quotizacao_Sindicatos Then
                        lstFuncProbl.Add(l.FK_Pessoal)
                        res.Add(New DTOValidadorDadosFunc(0, l.FK_Pessoal, l.Numero_Processo, l.Nome_Funcionario, False, 0, 0, 0, "Sindicatos " & Math.Round(l.Quotizacao_Sindicatos - lL.Item(0).Quotizacao_Sindicatos, 2)))
                    End If

                End If

            Next

            ' Second pass: walks the calculated lines to find ones missing from the stored file,
            ' or that differ for employees not already flagged.
            For Each l In lstIRS

                Dim idFuncionario As Integer = l.FK_Pessoal
                Dim tipoRendimentoFunc As String = l.Tipo_Rendimento

                If lstFuncProbl.Contains(idFuncionario) Then
                    Continue For
                End If

                ' This query is not materialised with ToList, so the Count and the (0) accesses
                ' below each run the filter again over the stored lines.
                Dim ldtoIrs = dto.FicheiroIRS_Linhas.Where(Function(x) x.FK_Pessoal = idFuncionario AndAlso x.Tipo_Rendimento = tipoRendimentoFunc)

                If ldtoIrs Is Nothing OrElse ldtoIrs.Count = 0 Then
                    ' The calculated line has no stored counterpart for this employee and income
                    ' type.
                    res.Add(New DTOValidadorDadosFunc(0, l.FK_Pessoal, l.Numero_Processo, l.Nome_Funcionario, False, 0, 0, 0, "Tipo Rendimento " & tipoRendimentoFunc))
                Else
                    'Elemento no ficheiro; verificar se os valores batem certo
                    If l.AnosAnteriores_Valor <> ldtoIrs(0).AnosAnteriores_Valor Then ' anos anteriores
                        ' Here the difference is calculated minus stored, the opposite sign of the
                        ' first pass. Calculated 118.25 against stored 120.50 shows "Anos
                        ' Anteriores -2.25"-style negatives.
                        res.Add(New DTOValidadorDadosFunc(0, l.FK_Pessoal, l.Numero_Processo, l.Nome_Funcionario, False, 0, 0, 0, "Anos Anteriores " & Math.Round(l.AnosAnteriores_Valor - ldtoIrs(0).AnosAnteriores_Valor, 2)))
                    ElseIf l.Contribuicao_Final <> ldtoIrs(0).Contribuicao_Final Then ' contribuições
                        res.Add(New DTOValidadorDadosFunc(0, l.FK_Pessoal, l.Numero_Processo, l.Nome_Funcionario, False, 0, 0, 0, "Contribuições " & Math.Round(l.Contribuicao_Final - ldtoIrs(0).Contribuicao_Final, 2)))
                    ElseIf l.Desconto_IRSSuplementar <> ldtoIrs(0).Desconto_IRSSuplementar Then
                        res.Add(New DTOValidadorDadosFunc(0, l.FK_Pessoal, l.Numero_Processo, l.Nome_Funcionario, False, 0, 0, 0, "IRS Supl " & Math.Round(l.Desconto_IRSSuplementar - ldtoIrs(0).Desconto_IRSSuplementar, 2)))
                    ElseIf l.Rendimentos_Ano <> ldtoIrs(0).Rendimentos_Ano Then
                        res.Add(New DTOValidadorDadosFunc(0, l.FK_Pessoal, l.Numero_Processo, l.Nome_Funcionario, False, 0, 0, 0, "Rendimentos do Ano " & Math.Round(l.Rendimentos_Ano - ldtoIrs(0).Rendimentos_Ano, 2)))
                    ElseIf l.Retencao_Ano <> ldtoIrs(0).Retencao_Ano Then
                        res.Add(New DTOValidadorDadosFunc(0, l.FK_Pessoal, l.Numero_Processo, l.Nome_Funcionario, False, 0, 0, 0, "Retenção " & Math.Round(l.Retencao_Ano - ldtoIrs(0).Retencao_Ano, 2)))
                    ElseIf l.Quotizacao_Sindicatos <> ldtoIrs(0).Quotizacao_Sindicatos Then
                        res.Add(New DTOValidadorDadosFunc(0, l.FK_Pessoal, l.Numero_Processo, l.Nome_Funcionario, False, 0, 0, 0, "Sindicatos " & Math.Round(l.Quotizacao_Sindicatos - ldtoIrs(0).Quotizacao_Sindicatos, 2)))
                    End If

                End If

            Next

            Return res
        End Function

        ''' <summary>
        ''' Compares per-employee IRS totals taken from payroll records with per-employee totals in
        ''' the stored file. The result rows carry a real payslip id and teacher flag, unlike the
        ''' other check.
        ''' </summary>
        Private Function Check_DiferencasTotalIRS_TotalFicheiroIRS(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
            Dim res As New List(Of DTOValidadorDadosFunc)

            Dim utilSvc As New UtilService
            Dim irsSvc As New IRSService

            Dim sSearch As String
            ' Builds a grouped query over payroll discounts of TipoDesconto 5 for the school, year
            ' and month, with one row per employee. MIN(Pk_Vencimento) picks a single payslip id
            ' to report. The DescontoCorrenteAno alias already adds six IR columns, including
            ' holiday and Christmas subsidies, retroactive adjustments and termination amounts.
            sSearch = "SELECT MIN(" & Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PK_Vencimento, " & InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & InovarDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & InovarDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & InovarDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "
            sSearch += "SUM(" & VencimentosDesconto.Columns.Valor & ") AS TotalDesconto , SUM(" & VencimentosDescontosIR.Columns.DescontoCorrenteAno & " + " & VencimentosDescontosIR.Columns.DescontoSubFerias & " + " & VencimentosDescontosIR.Columns.DescontoSubNatal & " + " & VencimentosDescontosIR.Columns.AcertoRetroativos & " + " & VencimentosDescontosIR.Columns.TotalRescicao & " + " & VencimentosDescontosIR.Columns.CategoriaA68Desconto & " ) AS DescontoCorrenteAno, "
            sSearch += "SUM(" & VencimentosDescontosIR.Columns.DescontoAnosAnteriores & ") AS DescontoAnosAnteriores, SUM(" & VencimentosDescontosIR.Columns.DescontoPensoes & ") AS DescontoPensoes,  "
            sSearch += "SUM(" & VencimentosDescontosIR.Columns.DescontoTrabSuplementar & ") AS DescontoTrabSupl, SUM(" & VencimentosDescontosIR.Columns.DescontoTrabSuplementarAA & ") AS DescontoTrabSuplAA, "
            sSearch += "SUM(" & VencimentosDescontosIR.Columns.DescontoNatalAA & ") AS DescontoNatalAA, SUM(" & VencimentosDescontosIR.Columns.DescontoFeriasAA & ") AS DescontoFeriasAA "
            sSearch += "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
            sSearch += Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
            sSearch += Tables.VencimentosDescontosIR & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosIR & "." & VencimentosDescontosIR.Columns.Fk_Vencimento & " INNER JOIN "
            sSearch += Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
            sSearch += Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " "
            sSearch += "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.Desconto & "." & Desconto.Columns.TipoDesconto & " = 5) "
            sSearch += "GROUP BY  " & Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente

            ' School, year and month are bound as SQL parameters. Only the table and column names
            ' from the data layer are concatenated into the text.
            Dim dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, sSearch, SQL.Parameter("IDEscola", IDEscola), {SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes)})

            ' Loaded with the same arguments as in Check_DiferencasFicheiroIRS. It is loaded once
            ' and searched for every payroll row.
            Dim dtoIRS As DTOFicheiroIRS = irsSvc.DaFicheiroIRS(IDEscola, Ano, Mes, True, "", False)
            'Ciclo nos totais de IRS
            For Each r As DataRow In dt.Rows
                Dim isDocente As Boolean = False
                ' The payroll side of the comparison is the sum of these six aliases. r.Try
                ' supplies 0.0 when a value is missing, so an employee with no IR amounts totals
                ' 0.
                Dim totDescontosIRS As Double = r.Try("DescontoCorrenteAno", 0.0) + r.Try("DescontoAnosAnteriores", 0.0) + _
                                                r.Try("DescontoTrabSupl", 0.0) + r.Try("DescontoTrabSuplAA", 0.0) + _
                                                r.Try("DescontoNatalAA", 0.0) + r.Try("DescontoFeriasAA", 0.0)

                Dim idFolha As Integer = r.Try("Pk_Vencimento", 0)
                Dim funcionario As Integer = r.Try("Pk_Pessoal", 0)
                Dim numProc As Integer = r.Try("Numproc", 0)
                Dim Nome As String = r.Try("Nome", "")

                ' The teacher flag is set only when Docente, after trimming, is exactly "S". Null
                ' or any other value leaves it False.
                If r("Docente") IsNot DBNull.Value Then
                    If Trim(r("Docente")) = "S" Then
                        isDocente = True
                    End If
                End If

                ' An employee with payroll but no file lines is compared against 0, so any
                ' non-zero payroll total is reported. Employees present only in the file are never
                ' visited, because the loop runs over query rows.
                Dim totFicheiroIRS As Double = 0
                If dtoIRS.FicheiroIRS_Linhas.Exists(Function(x) x.FK_Pessoal = funcionario) Then
                    Dim ldto = dtoIRS.FicheiroIRS_Linhas.Where(Function(x) x.FK_Pessoal = funcionario)
                    totFicheiroIRS = ldto.Sum(Function(x) x.Retencao_Ano)
                End If

                ' Both sides are rounded to 2 places before comparing. For example, 150.004
                ' against 150 gives 150.00 on both sides and no report. The message prints the
                ' unrounded values with CStr.
                If utilSvc.Arredonda(totFicheiroIRS, 2) <> utilSvc.Arredonda(totDescontosIRS, 2) Then
                    ' quando Lista do Banco é diferente da Lista do Ficheiro
                    res.Add(New DTOValidadorDadosFunc(idFolha, funcionario, numProc, Nome, isDocente, 0, 0, 0, "Vencimento: " & CStr(totDescontosIRS) & "€; Ficheiro: " & CStr(totFicheiroIRS) & "€"))
                End If

            Next

            ' Holds one entry per employee whose rounded totals differ. It is empty when the query
            ' returns no rows.
            Return res

        End Function

#End Region

#End Region


    End Class
End Namespace
