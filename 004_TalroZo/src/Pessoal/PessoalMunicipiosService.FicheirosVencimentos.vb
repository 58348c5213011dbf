' Builds spreadsheet exports of employee pay data and text or table extracts of absence records.
' GenerateFicheirosVencimentos flattens a list of employee records into six DataTables, compares
' family-allowance and deduction data with the previous month's list so unchanged entries are left
' out, and writes each table as an .xls file in the given folder. GetMapaFeriasCsv queries
' whole-day absences of selected types for a year and condenses them into one semicolon-separated
' line per employee and month. The two SIGA methods read Config(1): one returns its export flag,
' and the other gathers credentials, the school's MISI code and the absence table into a tuple
' whose first item is empty on success or holds an error message.
Imports InovarDal.DALPESSOAL
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.String
Imports SubSonic
Imports System.IO
Imports System.Text
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates

Namespace Pessoal
Partial Public Class PessoalMunicipiosService


    ''' <summary>
    ''' Fills all tables in one pass over LDto, then writes them. LDtoMesAnterior is matched to LDto
    ''' by _Nif. It must not be Nothing whenever a record has family-allowance or deduction data,
    ''' because Exists is called on it directly. Files are written as PathRoot plus a backslash and
    ''' a fixed name, so PathRoot should not end with a separator.
    ''' </summary>
    Public Sub GenerateFicheirosVencimentos(ByVal PathRoot As String, ByVal LDto As List(Of DTOMunicipioVencimento), ByVal LDtoMesAnterior As List(Of DTOMunicipioVencimento))
        Dim FicheiroSaida As String = ""

        'PESSOAL

        Dim dt As New DataTable
        ' The order of columns here must match the order of arguments in the matching Rows.Add
        ' call below, because Rows.Add fills the columns by position.
        dt.Columns.Add("NIF", GetType(String))
        dt.Columns.Add("Processo", GetType(String))
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("Categoria_Profissional", GetType(String))
        dt.Columns.Add("Vinculo", GetType(String))
        dt.Columns.Add("IBAN", GetType(String))
        dt.Columns.Add("BIC_SWIFT", GetType(String))
        dt.Columns.Add("Vencimento_Base", GetType(Double))
        dt.Columns.Add("Horario_Semanal", GetType(Double))
        dt.Columns.Add("Estado_Civil", GetType(String))
        dt.Columns.Add("Numero_Titulares_IRS", GetType(Integer))
        dt.Columns.Add("Numero_Dependentes_IRS", GetType(Integer))
        dt.Columns.Add("Declarante_Deficiente_IRS", GetType(String))
        dt.Columns.Add("Taxa_Fixa_IRS", GetType(Double))
        dt.Columns.Add("Isento_IRS", GetType(String))
        dt.Columns.Add("Numero_Dias_Sub_Refeicao", GetType(Integer))
        dt.Columns.Add("Numero_Dias_Abono_Falhas", GetType(Integer))
        dt.Columns.Add("Numero_Municipio", GetType(String))
        dt.AcceptChanges()

        'FALTAS

        Dim dtf As New DataTable
        dtf.Columns.Add("NIF", GetType(String))
        dtf.Columns.Add("Processo", GetType(String))
        dtf.Columns.Add("Nome", GetType(String))
        dtf.Columns.Add("Descricao_Falta", GetType(String))
        dtf.Columns.Add("Data_Falta", GetType(String))
        dtf.Columns.Add("Dias", GetType(Integer))
        dtf.Columns.Add("Horas", GetType(Double))
        dtf.Columns.Add("Numero_Municipio", GetType(String))
        dtf.AcceptChanges()

        'HORAS EXTRA

        Dim dth As New DataTable
        dth.Columns.Add("NIF", GetType(String))
        dth.Columns.Add("Processo", GetType(String))
        dth.Columns.Add("Nome", GetType(String))
        dth.Columns.Add("Data", GetType(String))
        dth.Columns.Add("Horas", GetType(Double))
        dth.Columns.Add("Numero_Municipio", GetType(String))
        dth.AcceptChanges()

        'TRABALHO NOTURNO

        Dim dtn As New DataTable
        dtn.Columns.Add("NIF", GetType(String))
        dtn.Columns.Add("Processo", GetType(String))
        dtn.Columns.Add("Nome", GetType(String))
        dtn.Columns.Add("Data", GetType(String))
        dtn.Columns.Add("Horas", GetType(Double))
        dtn.Columns.Add("Numero_Municipio", GetType(String))
        dtn.AcceptChanges()

        'SUBSIDIO FAMILIAR

        Dim dtsf As New DataTable
        dtsf.Columns.Add("NIF", GetType(String))
        dtsf.Columns.Add("Processo", GetType(String))
        dtsf.Columns.Add("Nome", GetType(String))
        dtsf.Columns.Add("Escalao_Abono", GetType(String))
        dtsf.Columns.Add("Gravidez", GetType(String))
        dtsf.Columns.Add("Numero_Filhos_Menor_12_Meses", GetType(Integer))
        dtsf.Columns.Add("Numero_Filhos_Entre_12_36_Meses", GetType(Integer))
        dtsf.Columns.Add("Numero_Filhos_Maior_36_Meses", GetType(Integer))
        dtsf.Columns.Add("Numero_Filhos_Deficientes", GetType(Integer))
        dtsf.Columns.Add("Regime_Monoparental", GetType(String))
        dtsf.Columns.Add("Numero_Municipio", GetType(String))
        dtsf.AcceptChanges()

        'DESCONTOS

        Dim dtd As New DataTable
        dtd.Columns.Add("NIF", GetType(String))
        dtd.Columns.Add("Processo", GetType(String))
        dtd.Columns.Add("Nome", GetType(String))
        dtd.Columns.Add("Sigla_Desconto", GetType(String))
        dtd.Columns.Add("Descricao_Desconto", GetType(String))
        dtd.Columns.Add("Numero_Beneficiario", GetType(String))
        dtd.Columns.Add("Percentagem_Ou_Valor", GetType(String))
        dtd.Columns.Add("Valor_A_Aplicar", GetType(Double))
        dtd.Columns.Add("Numero_Municipio", GetType(String))
        dt.AcceptChanges()


        For Each dto In LDto
            ' Boolean flags become the text "Sim" or "Não" for the spreadsheet. Every record in
            ' LDto produces exactly one row here, whatever its other data.
            dt.Rows.Add(dto._Nif, dto._Processo, dto._NomeFuncionario, dto._CategoriaProfissional, dto._Vinculo, dto._Iban, dto._BicSwift, dto._VencimentoBase, dto._HorarioSemanal, dto._EstadoCivil, dto._NumTitularesIRS, dto._NumDependentesIRS, If(dto._DeclaranteDefecienteIRS, "Sim", "Não"), dto._TaxaFixaIRS, If(dto._IsentoIRS, "Sim", "Não"), dto._NumDiasSubsidioRefeicao, dto._NumDiasAbonoFalhas, dto._NumeroFuncMunicipio)

            If Not dto._Faltas Is Nothing Then
                For Each dtof In dto._Faltas
                    ' The NIF comes from the absence item, but the process number, name and
                    ' municipality number come from the parent employee record. Dates are stored
                    ' as short-date text, so their format follows the current culture.
                    dtf.Rows.Add(dtof._Nif, dto._Processo, dto._NomeFuncionario, dtof._DescricaoFalta, dtof._DataFalta.ToShortDateString, dtof._Dias, dtof._Horas, dto._NumeroFuncMunicipio)
                Next
            End If


            If Not dto._HorasExtra Is Nothing Then
                For Each dtoh In dto._HorasExtra
                    dth.Rows.Add(dtoh._Nif, dto._Processo, dto._NomeFuncionario, dtoh._Data.ToShortDateString, dtoh._Horas, dto._NumeroFuncMunicipio)
                Next
            End If

            If Not dto._TrabalhoNoturno Is Nothing Then
                For Each dton In dto._TrabalhoNoturno
                    ' Unlike the absence and overtime rows, the date value is passed without
                    ' ToShortDateString, so its text depends on how the String column converts it.
                    dtn.Rows.Add(dton._Nif, dto._Processo, dto._NomeFuncionario, dton._Data, dton._Horas, dto._NumeroFuncMunicipio)
                Next
            End If


            If Not dto._SubsidioFamiliar Is Nothing Then

                Dim dtoSf = dto._SubsidioFamiliar
                Dim addRegisto As Boolean = True

                'Verifica que alguma alteração deste subsidio, em relação ao mes anterior, senão não relata o registo (não aparece no ficheiro)
                If LDtoMesAnterior.Exists(Function(x) x._Nif = dto._Nif) Then
                    ' Exists has already shown that a match is present, so FirstOrDefault cannot
                    ' return Nothing here. Only the first record with that NIF is compared.
                    Dim sfMesAnterior = LDtoMesAnterior.FirstOrDefault(Function(x) x._Nif = dto._Nif)._SubsidioFamiliar

                    If Not sfMesAnterior Is Nothing Then

                        ' A row is left out only when all seven fields equal the previous month's
                        ' values. For example, if the only change is a move from one to two
                        ' children under 12 months, a row is still written. A new employee, or one
                        ' with no allowance last month, is always written.
                        If dtoSf._EscalaoAbono = sfMesAnterior._EscalaoAbono And
                            dtoSf._Gravidez = sfMesAnterior._Gravidez And
                            dtoSf._NumFilhosMenor12Meses = sfMesAnterior._NumFilhosMenor12Meses And
                            dtoSf._NumFilhos12Meses36Meses = sfMesAnterior._NumFilhos12Meses36Meses And
                            dtoSf._NumFilhosMaior36Meses = sfMesAnterior._NumFilhosMaior36Meses And
                            dtoSf._NumFilhosDeficientes = sfMesAnterior._NumFilhosDeficientes And
                            dtoSf._RegimeMonoparental = sfMesAnterior._RegimeMonoparental Then
                            'Não acrescenta registo ao datatable por ser exatamente igual ao mês anterior
                            addRegisto = False
                        End If
                    End If
                End If

                If addRegisto = True Then
                    dtsf.Rows.Add(dtoSf._Nif, dto._Processo, dto._NomeFuncionario, dtoSf._EscalaoAbono, If(dtoSf._Gravidez, "Sim", "Não"), dtoSf._NumFilhosMenor12Meses, dtoSf._NumFilhos12Meses36Meses, dtoSf._NumFilhosMaior36Meses, dtoSf._NumFilhosDeficientes, If(dtoSf._RegimeMonoparental, "Sim", "Não"), dto._NumeroFuncMunicipio)
                End If

            End If

            If Not dto._Descontos Is Nothing Then

                ' When this flag is False, the employee was not in last month's list. The
                ' per-deduction comparison is then skipped, so every deduction is reported.
                Dim addRegistoDesc As Boolean = True

                'Verifica se o funcionário existia no mes anterior, para comparar os descontos
                If LDtoMesAnterior.Exists(Function(x) x._Nif = dto._Nif) Then
                    'Se existiu no mes anterior loop pelos descontos deste mes e vê se existe no mes anterior
                Else
                    addRegistoDesc = False
                End If

                For Each dtod In dto._Descontos

                    ' Defaults to True, so a deduction is written unless an identical one is found
                    ' in the previous month.
                    Dim addRegistoDescMesAnt As Boolean = True

                    'Verifica que a comparação deste desconto não existe igual no mês anterior para o mesmo user
                    If addRegistoDesc Then

                        ' The previous deduction list is looked up again for each deduction. If it
                        ' is Nothing or empty, every current deduction is reported.
                        Dim listaDescontosMesAnt = LDtoMesAnterior.FirstOrDefault(Function(x) x._Nif = dto._Nif)._Descontos

                        If Not listaDescontosMesAnt Is Nothing AndAlso listaDescontosMesAnt.Count > 0 Then

                            ' Deductions are paired by _SiglaDesconto only. If the previous month
                            ' holds several entries with the same code, only the first one is
                            ' compared.
                            Dim objDescontoMesAnt = listaDescontosMesAnt.FirstOrDefault(Function(x) x._SiglaDesconto = dtod._SiglaDesconto)

                            If objDescontoMesAnt Is Nothing Then
                                'Não existe no mes anterior, por isso tem de ser reportado
                            Else
                                'Existe no mes anterior, por isso, não existe a necessidade de reportar, a menos que o desconto seja diferente do mes anterior

                                If dtod._NumBeneficiario = objDescontoMesAnt._NumBeneficiario And
                                    dtod._PercentagemValor = objDescontoMesAnt._PercentagemValor And
                                    dtod._ValorAplicar = objDescontoMesAnt._ValorAplicar Then
                                    'Não acrescenta registo ao datatable por ser exatamente igual ao mês anterior
                                    addRegistoDescMesAnt = False
                                End If

                            End If

                        End If

                    End If

                    ' Example: last month a deduction with a given code had value 10 and this
                    ' month it has 12, so it is written. If all three compared fields are equal,
                    ' it is skipped.
                    If addRegistoDescMesAnt Then
                        dtd.Rows.Add(dtod._Nif, dto._Processo, dto._NomeFuncionario, dtod._SiglaDesconto, dtod._DescricaoDesconto, dtod._NumBeneficiario, dtod._PercentagemValor, dtod._ValorAplicar, dto._NumeroFuncMunicipio)
                    End If
                Next
            End If

        Next

        'PESSOAL XLS

        FicheiroSaida = PathRoot & "\Pessoal.xls"

        ' Pessoal.xls is written even when it has no rows. The other five files are written only
        ' when their tables contain rows.
        Using oms = New MemoryStream
            dt.ToExcelStream(oms)
            Using oFilestream As New FileStream(FicheiroSaida, FileMode.Create)
                ' GetBuffer returns the stream's whole internal buffer, so Position is used as the
                ' byte count. This relies on ToExcelStream leaving the position at the end of what
                ' it wrote.
                oFilestream.Write(oms.GetBuffer(), 0, CInt(oms.Position))
                oFilestream.Flush()
            End Using
        End Using

        'FALTAS XLS

        If dtf.Rows.Count > 0 Then
            FicheiroSaida = PathRoot & "\Faltas.xls"
            Using oms = New MemoryStream
                dtf.ToExcelStream(oms)
                Using oFilestream As New FileStream(FicheiroSaida, FileMode.Create)
                    oFilestream.Write(oms.GetBuffer(), 0, CInt(oms.Position))
                    oFilestream.Flush()
                End Using
            End Using
        End If

        'HORAS EXTRA XLS

        If dth.Rows.Count > 0 Then
            FicheiroSaida = PathRoot & "\HorasExtra.xls"
            Using oms = New MemoryStream
                dth.ToExcelStream(oms)
                Using oFilestream As New FileStream(FicheiroSaida, FileMode.Create)
                    oFilestream.Write(oms.GetBuffer(), 0, CInt(oms.Position))
                    oFilestream.Flush()
                End Using
            End Using
        End If

        If dtn.Rows.Count > 0 Then
            FicheiroSaida = PathRoot & "\TrabalhoNoturno.xls"
            Using oms = New MemoryStream
                dtn.ToExcelStream(oms)
                Using oFilestream As New FileStream(FicheiroSaida, FileMode.Create)
                    oFilestream.Write(oms.GetBuffer(), 0, CInt(oms.Position))
                    oFilestream.Flush()
                End Using
            End Using
        End If

        'SUBSIDIO FAMILIAR XLS

        If dtsf.Rows.Count > 0 Then
            FicheiroSaida = PathRoot & "\SubsidioFamiliar.xls"
            Using oms = New MemoryStream
                dtsf.ToExcelStream(oms)
                Using oFilestream As New FileStream(FicheiroSaida, FileMode.Create)
                    oFilestream.Write(oms.GetBuffer(), 0, CInt(oms.Position))
                    oFilestream.Flush()
                End Using
            End Using
        End If

        'DESCONTOS XLS

        If dtd.Rows.Count > 0 Then
            FicheiroSaida = PathRoot & "\Descontos.xls"
            Using oms = New MemoryStream
                dtd.ToExcelStream(oms)
                Using oFilestream As New FileStream(FicheiroSaida, FileMode.Create)
                    oFilestream.Write(oms.GetBuffer(), 0, CInt(oms.Position))
                    oFilestream.Flush()
                End Using
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Returns one line per employee and month with at least one counted weekday absence. Each line
    ''' has the fields CF;year;first date;last date;count;municipality number.
    ''' </summary>
    Public Function GetMapaFeriasCsv(ByVal AnoCivil As Integer, ByVal ListaPKSPessoal As List(Of Integer)) As StringBuilder

        Dim u As New TalroZo.GLOBAL_.UtilService
        Dim strOutput As New StringBuilder

        Dim faltasService As New FaltasService
        ' This absence ID is looked up by its letter code at run time, and the other IDs in the
        ' list are fixed.
        Dim idFaltaF94 = faltasService.DaIDFaltaPelaLetra("F94")
        'Todos os ID que identificam as faltas de ferias
        Dim faltasStr As String = "(56, 44, 62, " & idFaltaF94 & ")"

        Dim tabelasGerais As New TalroZo.Pessoal.TabelasGeraisService
        ' The holidays for the year are loaded once and checked for every absence row below.
        Dim feriados = tabelasGerais.GetListaFeriados(AnoCivil)

        Dim strSql As String = DB.Select(GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, "CAST(" & GalmelioDal.DALPESSOAL.Pessoal.Columns.Cf & " AS INT) AS CF ", GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome, FaltasFuncionario.Columns.Data_Falta, "MONTH(" & FaltasFuncionario.Columns.Data_Falta & ") AS Mes", "DAY(" & FaltasFuncionario.Columns.Data_Falta & ") AS Dia", FaltasFuncionario.Columns.MeioDia, FaltasFuncionario.Columns.Horas, GalmelioDal.DALPESSOAL.Pessoal.Columns.NumeroFuncionarioMunicipio).From(FaltasFuncionario.Schema).InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, FaltasFuncionario.Id_FuncionarioColumn).BuildSqlStatement
        ' Only whole days are kept: MeioDia must be 0 and Horas must be null or 0. The year is
        ' passed as a parameter, while the ID list and the staff keys are placed into the SQL text
        ' directly.
        strSql &= "WHERE (" & FaltasFuncionario.Columns.AnoCivil & " = @AnoCivil) AND (" & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & " = 'N') AND (" & FaltasFuncionario.Columns.Id_Falta & " IN " & faltasStr & ") AND (" & FaltasFuncionario.Columns.MeioDia & " = 0) AND ((" & FaltasFuncionario.Columns.Horas & " IS NULL) OR (" & FaltasFuncionario.Columns.Horas & " = 0)) "
        strSql &= "AND (" & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " IN " & TalroZo.GLOBAL_.UtilService.BuildIN(ListaPKSPessoal, "") & ") "
        ' Sorting by CF and date keeps each employee's absences in date order. The grouping below
        ' also sorts again in its own Select calls.
        strSql &= "ORDER BY " & GalmelioDal.DALPESSOAL.Pessoal.Columns.Cf & ", " & FaltasFuncionario.Columns.Data_Falta & " "

        Dim dtDados As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, { _
                                  SQL.Parameter(Of Integer)("AnoCivil", AnoCivil) _
                              })

        ' The column is aliased CF in the query. DataTable column lookup ignores case, so "Cf"
        ' still finds it.
        Dim idsCf = dtDados.Distinct("Cf").ToList()

        For k As Integer = 0 To idsCf.Count - 1
            Dim CF As Integer = idsCf(k) ' é o cf

            ' Months are taken from this employee's rows and handled in ascending order. Each
            ' month becomes at most one output line.
            Dim ListaMeses = dtDados.Select("CF = " & CF & "", "Mes ASC").Distinct("Mes")

            For Each MES As Integer In ListaMeses

                ' MinValue marks that no date has been seen yet in this month. The first row's
                ' date then becomes the start date, even if that day is a weekend or holiday.
                Dim dataInicio As Date = DateTime.MinValue
                Dim dataAuxiliar As Date = DateTime.MinValue
                Dim qtdeFaltas As Integer = 0
                Dim NumFuncMunicipio As String = ""

                ' Rows come in date order, so dataAuxiliar ends up holding the last absence date
                ' of the month. The start and end dates span the whole month's absences, not
                ' separate runs of consecutive days.
                For Each falta As DataRow In dtDados.Select("CF = " & CF & " AND Mes = " & MES & "", "Data_Falta ASC")

                    If dataInicio = DateTime.MinValue Then
                        ' If Data_Falta cannot be read, 1 January 1900 is used instead.
                        dataInicio = falta.Try("Data_Falta", New Date(1900, 1, 1)).Date
                    End If

                    ' This is assigned before the weekend check, so a Saturday or Sunday can still
                    ' become the line's end date.
                    dataAuxiliar = falta.Try("Data_Falta", New Date(1900, 1, 1)).Date
                    NumFuncMunicipio = falta.Try("NumeroFuncionarioMunicipio", "")

                    'Antes de ver se as faltas são seguidas, verificar se não existem Sábados e Domingos 
                    'Caso seja um feriado também não será contabilizado como falta
                    If feriados.Where(Function(x) x._DataFeriadoDate = dataAuxiliar).Count > 0 Then
                        'Feriados não vão ser considerados como falta
                    Else

                        ' Example: absences on Friday the 3rd, Saturday the 4th and Monday the
                        ' 6th, none of them holidays, give a count of 2 with start date the 3rd
                        ' and end date the 6th.
                        Select Case dataAuxiliar.DayOfWeek

                            ' Continue For here moves on to the next absence row in the enclosing
                            ' For Each.
                            Case DayOfWeek.Sunday, DayOfWeek.Saturday
                                'Os Sábados e Domingos não são considerados como faltas
                                Continue For

                            Case Else
                                'A partir daqui conta com sendo uma falta, porque trata-se de um dia normal
                                qtdeFaltas += 1

                        End Select

                    End If

                Next

                ' A month whose only absences fall on weekends or holidays has a count of 0 and
                ' produces no line.
                If qtdeFaltas > 0 Then
                    strOutput.AppendLine(CF & ";" & AnoCivil & ";" & dataInicio.To_ddmmyyyy_ZeroPadded & ";" & dataAuxiliar.To_ddmmyyyy_ZeroPadded & ";" & qtdeFaltas & ";" & NumFuncMunicipio)
                End If
            Next
        Next

        Return strOutput

    End Function

    ''' <summary>
    ''' Returns False when configuration record 1 does not exist or its export flag has no value.
    ''' Otherwise it returns the stored flag.
    ''' </summary>
    Public Function checkEnviaFaltasParaSIGA() As Boolean

        Dim oConfig As New Config(1)

        If oConfig.IsNew Then Return False

        If oConfig.ExportaDadosParaSIGAHasValue Then Return oConfig.ExportaDadosParaSIGA

        Return False

    End Function

    ''' <summary>
    ''' Returns a tuple of (message, login, password, absences table, end date, MISI code). An empty
    ''' message means success. Each failure returns a message with empty credentials and an empty
    ''' table, and the school code is filled in only after it has been read.
    ''' </summary>
    Public Function GetFaltasSIGA_ParaAutomatico(ByVal AnoCivil As Integer) As Tuple(Of String, String, String, DataTable, Date, String)

        Try
            Dim user As String = ""
            Dim passw As String = ""
            Dim codEscolaMISI As String = ""

            Dim o As New Config(1)
            If o.IsNew Then Return Tuple.Create("Não conseguiu carregar configurações", "", "", New DataTable, DateTime.Now.Date, "")
            ' The login and password are copied only when the field is not DBNull, so a missing
            ' value stays as an empty string and fails the check below.
            If Not o.LoginSigaFaltas Is DBNull.Value Then user = o.LoginSigaFaltas
            If Not o.PasswSigaFaltas Is DBNull.Value Then passw = o.PasswSigaFaltas
            If Trim(user) = "" OrElse Trim(passw) = "" Then Return Tuple.Create("Não existem parametros de acesso ao SIGA", "", "", New DataTable, DateTime.Now.Date, "")

            Dim escola As New Escola(1)
            If escola.IsNew Then Return Tuple.Create("Não conseguiu carregar dados da escola", "", "", New DataTable, DateTime.Now.Date, "")
            If Not escola.CodigoEscolaMISI Is DBNull.Value Then codEscolaMISI = escola.CodigoEscolaMISI
            If Trim(codEscolaMISI) = "" Then Return Tuple.Create("Não existe Código Escola MISI", "", "", New DataTable, DateTime.Now.Date, "")

            Dim ListaPessoal = GetListaPessoalExportar(AnoCivil)
            ' Only staff whose Campo_Extra is True are kept for the SIGA export.
            Dim ListaPessoalSemFaltasQueEnviar = ListaPessoal.Where(Function(x) x.Campo_Extra) 'Campo_Extra diz respeito ao codigo que e precisado para enviar para o SIGA automatico
            If ListaPessoalSemFaltasQueEnviar.Count = 0 Then Return Tuple.Create("Não existem funcionários para enviar", "", "", New DataTable, DateTime.Now.Date, codEscolaMISI)

            ' The date range always covers 1 January to 31 December of the current system year.
            ' AnoCivil is used only to load the staff list.
            Dim currentDate As New DateTime(Now.Year, 1, 1)
            Dim dataInicio As Date = currentDate.Date

            currentDate = New DateTime(Now.Year, 12, 31)
            Dim dataFIm As Date = currentDate.Date

            If dataFIm < dataInicio Then dataFIm = dataInicio.Date

            ' Staff keys are de-duplicated before the query, so an employee listed more than once
            ' is only requested once.
            Dim dt = ExpFaltasParaMunicipio_SIGA(ListaPessoalSemFaltasQueEnviar.Select(Function(x) x.PK_Pessoal).Distinct.ToList, dataInicio, dataFIm)
            If dt.Rows.Count = 0 Then Return Tuple.Create("Não existem faltas para enviar", "", "", New DataTable, dataFIm.Date, codEscolaMISI)

            Return Tuple.Create("", user, passw, dt, dataFIm.Date, codEscolaMISI)
        Catch ex As Exception
            ' Any exception is turned into a message holding the full exception text, so callers
            ' must check the first item rather than catch errors.
            Return Tuple.Create(ex.ToString, "", "", New DataTable, DateTime.Now.Date, "")
        End Try

    End Function

End Class
End Namespace
