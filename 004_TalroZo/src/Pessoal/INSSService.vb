' Builds, stores, edits, logs and exports monthly social-security contribution files per school,
' year and month, each made of a FicheiroINss header and FicheiroINSSValore lines. DaFicheiroINSS
' is the entry point. It looks up the file for a month. When none exists and the month is not
' blocked, it computes lines with CalculaValoresFicheiroINSS_Angola or CalculaValoresFicheiroINSS
' from payroll tables and persists them through GravaFicheiroINSS and GravaLinhaFicheiroINSS.
' Deletions, logged line saves and GravaRegistoGerouFicheiroINSS write before and after values
' through InsereRegistoFicheiroINSSValoresLOG, and the newest log entry drives the last-change
' date. Event types travel as numeric text codes "0" to "10" and are converted with CInt on save,
' while CriaFicheiroExportacaoINSS turns a line list into semicolon-separated fixed-width text.
Imports SubSonic
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports TalroZo.GLOBAL_.UtilService
Imports TalroZo.DALDTOsPESSOAL

Namespace Pessoal
    ''' <summary>
    ''' The class holds no fields; each method opens its own records or runs its own queries, so
    ''' calls share state only through the database.
    ''' </summary>
    Public Class INSSService

        ''' <summary>
        ''' Maps an event-type code to its label, used to fill the description slot of each
        ''' DTOLinhaFicheiroINSS. Codes "1" to "10" match GetTiposEventosINSS, but "0", an empty
        ''' code and any unknown code all give an empty string rather than the "--" placeholder the
        ''' dictionary shows for "0".
        ''' </summary>
        Private Function DaDescricaoTipoEvento(Tipo As String) As String
            'Admissão Demissão Retorno LicençaMaternidade  AcidenteTrabalho SMO- ServiçoMilitarObrigatório  DoençaProfissional DoençaPessoal Falecimento Falta
            Select Case Tipo
                Case "1"
                    Return "Admissão"
                Case "2"
                    Return "Demissão"
                Case "3"
                    Return "Retorno"
                Case "4"
                    Return "Licença Maternidade"
                Case "5"
                    Return "Acidente de Trabalho"
                Case "6"
                    Return "SMO - Serviço Militar Obrigatório"
                Case "7"
                    Return "Doença Profissional"
                Case "8"
                    Return "Doença Pessoal"
                Case "9"
                    Return "Falecimento"
                Case "10"
                    Return "Falta"
                Case "0"
                    Return ""
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Returns the code-to-label pairs for event-type choices, with "0" shown as "--"; "0" is
        ''' also the code the calculation methods store when no event applies. The keys are the same
        ''' text codes later passed to CInt when a line or log entry is saved, so any key added here
        ''' must stay numeric text.
        ''' </summary>
        Public Function GetTiposEventosINSS() As Dictionary(Of String, String)
            Dim L As New Dictionary(Of String, String)
            L.Add("0", "--")
            L.Add("1", "Admissão")
            L.Add("2", "Demissão")
            L.Add("3", "Retorno")
            L.Add("4", "Licença Maternidade")
            L.Add("5", "Acidente de Trabalho")
            L.Add("6", "SMO - Serviço Militar Obrigatório")
            L.Add("7", "Doença Profissional")
            L.Add("8", "Doença Pessoal")
            L.Add("9", "Falecimento")
            L.Add("10", "Falta")

            Return L
        End Function

        ''' <summary>
        ''' The header is loaded by key and its CreatedOn is formatted with To_ddmmyyyyhhmmss.
        ''' </summary>
        Public Function DaDataCriacaoFicheiroINSS(IDFicheiro As Integer) As String
            Dim F As New FicheiroINss(IDFicheiro)
            Return To_ddmmyyyyhhmmss(F.CreatedOn)
        End Function

        ''' <summary>
        ''' Returns the most recent change time of a file: the newest ModifiedOn among its log
        ''' entries, or the header's own ModifiedOn when the file has no log entries or the top
        ''' value is null.
        ''' </summary>
        Public Function DaUltimaDataAlteracaoFicheiroINSS(IDFicheiro As Integer) As String
            Dim Data As String = ""
            ' Ordering descending by ModifiedOn puts the latest change in row 0, which is the only
            ' row read below.
            Dim DS As DataSet = DB.Select(FicheiroINSSValoresLog.Columns.ModifiedOn).From(FicheiroINSSValoresLog.Schema) _
                .Where(FicheiroINSSValoresLog.Columns.Fk_FicheiroINSS).IsEqualTo(IDFicheiro) _
                .OrderDesc(FicheiroINSSValoresLog.Columns.ModifiedOn).ExecuteDataSet

            ' Both checks are needed: an empty result has no row 0, and a DBNull value would make
            ' CDate fail.
            If DS.Tables(0).Rows.Count <> 0 Then
                If DS.Tables(0).Rows(0).Item(0) IsNot DBNull.Value Then
                    Data = To_ddmmyyyyhhmmss(CDate(DS.Tables(0).Rows(0).Item(0)))
                End If
            End If

            ' Data is still empty only when the log had no rows or a null top value, which
            ' triggers the fallback to the header record.
            If Data = "" Then
                Dim F As New FicheiroINss(IDFicheiro)
                Data = To_ddmmyyyyhhmmss(F.ModifiedOn)
            End If

            Return Data
        End Function

        ''' <summary>
        ''' Returns the highest month that has a file for this school and year, or 0 when there is
        ''' none, because Mes keeps its default when no row comes back. For example, files for
        ''' months 1, 2 and 5 give 5.
        ''' </summary>
        Public Function DaUltimoMesGravadoFicheiroINSS(IDEscola As Integer, Ano As Integer) As Integer
            ' -- procura o ultimo mes para este ano
            Dim Mes As Integer
            ' Descending order on Mes puts the maximum in row 0, so no MAX aggregate is needed.
            Dim DS As DataSet = DB.Select(FicheiroINss.Columns.Mes).From(FicheiroINss.Schema) _
                .Where(FicheiroINss.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(FicheiroINss.Columns.Ano).IsEqualTo(Ano) _
                .OrderDesc(FicheiroINss.Columns.Mes).ExecuteDataSet

            If DS.Tables(0).Rows.Count > 0 Then
                Mes = DataRows.Try(DS.Tables(0).Rows(0), "Mes", 0)
            End If

            Return Mes
        End Function

        ''' <summary>
        ''' Finds the primary key of the file for one school, year and month; 0 means no file, and
        ''' DaFicheiroINSS treats 0 as the signal to calculate and create one. If several headers
        ''' match, the first row returned is used, since no ordering is applied.
        ''' </summary>
        Public Function DaIDFicheiroINSS(IDEscola As Integer, Ano As Integer, Mes As Integer) As Integer
            Dim IDFicheiro As Integer
            Dim DS As DataSet = DB.Select(FicheiroINss.Columns.Pk_FicheiroINSS).From(FicheiroINss.Schema) _
                .Where(FicheiroINss.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(FicheiroINss.Columns.Ano).IsEqualTo(Ano) _
                .And(FicheiroINss.Columns.Mes).IsEqualTo(Mes) _
                .ExecuteDataSet

            If DS.Tables(0).Rows.Count > 0 Then
                IDFicheiro = DataRows.Try(DS.Tables(0).Rows(0), "Pk_FicheiroINSS", 0)
            End If

            Return IDFicheiro
        End Function

        ''' <summary>
        ''' Returns the employer social-security number stored as NumeroEntidadeINSS. With PKFich 0
        ''' it takes the value from the school's newest file, judged by highest primary key, so a
        ''' new month inherits the number last saved. With a non-zero PKFich it reads that file's
        ''' own header.
        ''' </summary>
        Public Function GetNISSEntidade(IDEscola As Integer, PKFich As Integer) As String
            If PKFich = 0 Then
                ' -- vai buscar na escola
                Dim DS As DataSet = DB.Select(FicheiroINss.Columns.NumeroEntidadeINSS).From(FicheiroINss.Schema) _
                    .Where(FicheiroINss.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                    .OrderDesc(FicheiroINss.Columns.Pk_FicheiroINSS) _
                    .ExecuteDataSet
                If DS.Tables(0).Rows.Count > 0 Then
                    Return DataRows.Try(Of String)(DS.Tables(0).Rows(0), "NumeroEntidadeINSS", "")

                Else

                    ' A school that has no file yet yields an empty string.
                    Return ""
                End If
            Else
                ' -- vai buscar a este mês
                Dim F As New FicheiroINss(PKFich)
                Return F.NumeroEntidadeINSS
            End If
        End Function

        ''' <summary>
        ''' Deletes one line after writing an "APAGOU (Linha)" log entry. The line and its header
        ''' are loaded first because the log needs the header's school, year and month and the
        ''' line's current values. Those same current values fill both the initial and the new slots
        ''' of the log entry.
        ''' </summary>
        Public Sub ApagaLinhaFicheiroINSS(PKLinhaFicheiroINSS As Integer, Utilizador As String)
            Dim F As New FicheiroINSSValore(PKLinhaFicheiroINSS)
            Dim Fich As New FicheiroINss(F.Fk_FicheiroINSS)

            ' -- guarda Log 
            Dim DataEvento As String = ""
            ' The stored event date is formatted only when present, so an unset date is logged as
            ' an empty string, which the log writer stores as no date.
            If F.DataEventoHasValue Then
                DataEvento = To_ddmmyyyy_ZeroPadded(F.DataEvento)
            End If
            InsereRegistoFicheiroINSSValoresLOG("APAGOU (Linha)", Fich.Fk_Escola, Fich.Ano, Fich.Mes, Fich.Pk_FicheiroINSS, F.Pk_FicheiroINSSValor, F.Fk_Pessoal, _
                                                F.NomeBeneficiario, F.NumeroINSS, F.NumeroProcesso, F.NumeroDias, F.ValorRemuneracao, F.ValorComisaoBonus, F.ValorSubFerias, _
                                                F.TipoEvento, DataEvento, F.Observacoes, F.Categoria, F.TaxaFuncionario, F.TaxaEntidade, F.ValorDescontoFuncionario, F.ValorDescontoEntidade, _
                                                F.NumeroDias, F.ValorRemuneracao, F.ValorComisaoBonus, F.ValorSubFerias, F.TipoEvento, DataEvento, F.Observacoes, F.Categoria, F.TaxaFuncionario, F.TaxaEntidade, F.ValorDescontoFuncionario, F.ValorDescontoEntidade, Utilizador)

            ' The delete runs after the log call so that the values read above are recorded before
            ' the row disappears.
            FicheiroINSSValore.Delete(PKLinhaFicheiroINSS)
        End Sub

        ''' <summary>
        ''' Removes a whole file. It logs an "APAGOU (Recalcular)" entry holding only the keys plus
        ''' zero or "0" values, deletes every line whose Fk_FicheiroINSS is this file, then deletes
        ''' the header. Afterwards DaIDFicheiroINSS returns 0 for that month, so the next
        ''' DaFicheiroINSS call recalculates it unless the month is blocked.
        ''' </summary>
        Public Sub ApagaFicheiroINSS(IDFicheiroINSS As Integer, Utilizador As String)
            ' The header is read before anything is deleted so that its school, year and month can
            ' go into the log entry.
            Dim F As New FicheiroINss(IDFicheiroINSS)

            ' -- guarda Log 
            InsereRegistoFicheiroINSSValoresLOG("APAGOU (Recalcular)", F.Fk_Escola, F.Ano, F.Mes, IDFicheiroINSS, 0, 0, _
                                                "", "", 0, 0, 0, 0, 0, _
                                                "0", "", "", "", 0, 0, 0, 0, _
                                                0, 0, 0, 0, _
                                                "0", "", "", "", 0, 0, 0, 0, Utilizador)

            ' Lines go before the header so that no line is left referring to a removed header.
            FicheiroINSSValore.Delete(FicheiroINSSValore.Columns.Fk_FicheiroINSS, IDFicheiroINSS)

            ' The header row itself is removed last, by primary key.
            FicheiroINss.Delete(IDFicheiroINSS)
        End Sub

        ''' <summary>
        ''' Builds candidate lines from payroll discounts: one row per salary and type-80 discount
        ''' in the month list, ordered by employee name. Each row uses the salary's incidence base
        ''' as remuneration and takes the employee and employer discount values, the employer rate
        ''' and the category from the salary. The benefit number and employee percentage come from
        ''' the person's discount setup. Lines carry key 0, zero days and event "0", so all are
        ''' inserted as new when saved, and rows with a zero employee discount are dropped.
        ''' </summary>
        Public Function CalculaValoresFicheiroINSS_Angola(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOLinhaFicheiroINSS)
            Dim UVS As New UtilVencimentosService

            Dim L As New List(Of DTOLinhaFicheiroINSS)
            ' -- Passo I)
            ' -- traz o NumBeneficiario de cada um
            Dim DS_PessoalNumBenef As DataSet = DB.Select(PessoalDesconto.Fk_PessoalColumn.QualifiedName, PessoalDesconto.NumBeneficiarioColumn.QualifiedName, PessoalDesconto.ValorPercentagemColumn.QualifiedName) _
                                    .From(PessoalDesconto.Schema) _
                                    .InnerJoin(Desconto.Pk_DescontoColumn, PessoalDesconto.Fk_DescontoColumn) _
                                    .Where(Desconto.Columns.TipoDesconto).IsEqualTo(80) _
                                    .ExecuteDataSet

            ' -- Passo II)
            ' -- condição do Mes (se Mes do Ano ou se Mes de Subsidio de Férias (subsidio de ferias mes 214, 314, ...)
            Dim MesesList As List(Of Integer)
            ' The month list also matches payroll months stored with a "2" or "3" prefix: Mes 5
            ' gives {5, 25, 35} and Mes 12 gives {12, 212, 312}. The values are integers, so they
            ' enter the IN clause as plain numbers.
            MesesList = (New Integer() {Mes, CInt("2" & Mes), CInt("3" & Mes)}).ToList()

            ' -- query que traz o TaxaEntidadeSS do vencimento, a base de incidência, o valor (Funcionario) e o valor da entidade do desconto
            ' -- condição Mes E Subsidio Ferias e Bonusviagem
            ' -- nota: traz somente os descontos do tipo INSS
            Dim QQ As String = "SELECT Vencimentos.FK_Pessoal, Pessoal.NUMPROC, Vencimentos.Nome, Vencimentos.TaxaEntidadeSS, Vencimentos.CategoriaProfissionalVenc, VencimentosDescontos.ValorIncidenciaDoDesconto, VencimentosDescontos.Valor, "
            QQ &= "VencimentosDescontos.ValorDescontoDaEntidade, Vencimentos.PK_Vencimento "
            QQ &= "FROM Vencimentos INNER JOIN "
            QQ &= "VencimentosDescontos ON Vencimentos.PK_Vencimento = VencimentosDescontos.FK_Vencimento INNER JOIN "
            QQ &= "Descontos ON VencimentosDescontos.FK_Desconto = Descontos.PK_Desconto INNER JOIN "
            QQ &= "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
            ' Year and school are bound as parameters; only the integer month list is concatenated
            ' into the SQL text.
            QQ &= "WHERE  (Vencimentos.Ano = @Ano) AND (Vencimentos.Mes IN " & BuildIN(MesesList, "") & ") AND (Vencimentos.FK_Escola = @IDEscola) AND (Descontos.TipoDesconto = 80) "
            QQ &= "ORDER BY " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "

            Dim DT_PessoalINSS_Enc As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QQ, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("IDEscola", IDEscola))

            ' -- e agora calculo os valores
            ' -- preencho o L
            Dim _FK_Pessoal As Integer, _NumProc As Integer, _NomeBenef As String, TaxaEntidadeSS As Double, TaxaFuncionarioSS As Double, ValorRemuneracao As Double,
                ValorComisaoBonus As Double, ValorSubFerias As Double, ValorDesconto As Double,
                _FK_Vencimento As Integer, ValorAbonos As Double, NumDias As Double, NumINSSEntidade As String, TipoEvento As String, DataEvento As String

            ' Each result row gives at most one line, so a person appears more than once when
            ' several of their salaries or discount rows match the listed months.
            For Each R As DataRow In DT_PessoalINSS_Enc.Rows
                ' -- traz os dados do R
                _FK_Pessoal = DataRows.Try(R, "FK_Pessoal", 0)
                _NumProc = DataRows.Try(R, "NUMPROC", 0)
                _NomeBenef = DataRows.Try(Of String)(R, "Nome", "")
                ' Holiday subsidy is not separated on this path and stays 0 for every line.
                ValorSubFerias = 0
                _FK_Vencimento = DataRows.Try(R, "PK_Vencimento", 0)
                ValorAbonos = 0


                ' -- info que tem o vencimento (isto está sempre preenchido e certo é o default)
                TaxaEntidadeSS = DataRows.Try(Of Double)(R, "TaxaEntidadeSS", 0)
                ' The discount's incidence base becomes the reported remuneration.
                ValorRemuneracao = DataRows.Try(Of Double)(R, "ValorIncidenciaDoDesconto", 0)

                NumINSSEntidade = ""
                TaxaFuncionarioSS = 0
                ' -- traz o NumBeneficiario para os universitários
                ' -- comparar o FK_Pessoal com o Fk_Pessoal do DS_PessoalNumBenef
                For Each RBen In DS_PessoalNumBenef.Tables(0).Select("FK_Pessoal = " & _FK_Pessoal & "")
                    NumINSSEntidade = DataRows.Try(Of String)(RBen, "NumBeneficiario", "")
                    TaxaFuncionarioSS = DataRows.Try(Of Double)(RBen, "ValorPercentagem", 0)
                Next

                ValorDesconto = DataRows.Try(Of Double)(R, "Valor", 0)

                ' A zero employee discount means nothing was withheld in that row, so no line is
                ' produced for it.
                If (ValorDesconto = 0) Then
                    Continue For
                End If

                ' No days, commission, event or date are derived here; these fields start at zero,
                ' "0" and empty.
                NumDias = 0
                ValorComisaoBonus = 0
                TipoEvento = "0"
                DataEvento = ""

                ' -- preenche as LinhasFicheiroINSS
                L.Add(New DTOLinhaFicheiroINSS(0, 0, _FK_Vencimento, _FK_Pessoal, _NumProc, _NomeBenef, NumINSSEntidade, NumDias, ValorRemuneracao, ValorComisaoBonus, ValorSubFerias,
                                               TipoEvento, DaDescricaoTipoEvento(TipoEvento), DataEvento, "", False, DataRows.Try(Of String)(R, "CategoriaProfissionalVenc", ""), TaxaFuncionarioSS, TaxaEntidadeSS, ValorDesconto, DataRows.Try(Of Double)(R, "ValorDescontoDaEntidade", 0)))
            Next

            Return L
        End Function

        ''' <summary>
        ''' Builds candidate lines from the other-currency salary tables for the school, year and
        ''' month list. Three queries run up front and are matched in memory by FK_Pessoal through
        ''' DataTable.Select. A line is kept only for a person with a non-zero type-80 discount
        ''' total. Its remuneration is that person's social-security-bearing allowances converted at
        ''' the exchange rate, and its day count is fixed at 30. Rows whose remuneration and SFN sum
        ''' are both zero are skipped.
        ''' </summary>
        Public Function CalculaValoresFicheiroINSS(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOLinhaFicheiroINSS)
            Dim UVS As New UtilVencimentosService

            Dim L As New List(Of DTOLinhaFicheiroINSS)
            ' -- Passo I)
            ' -- traz o NumBeneficiario de cada um
            Dim DS_PessoalNumBenef As DataSet = DB.Select(PessoalDesconto.Fk_PessoalColumn.QualifiedName, PessoalDesconto.NumBeneficiarioColumn.QualifiedName) _
                                    .From(PessoalDesconto.Schema) _
                                    .InnerJoin(Desconto.Pk_DescontoColumn, PessoalDesconto.Fk_DescontoColumn) _
                                    .Where(Desconto.Columns.TipoDesconto).IsEqualTo(80) _
                                    .ExecuteDataSet

            ' -- Passo II)
            ' -- condição do Mes (se Mes do Ano ou se Mes de Subsidio de Férias (subsidio de ferias mes 214, 314, ...)
            Dim MesesList As List(Of Integer)
            ' This adds a "4" prefix on top of the three the Angola variant uses; for Mes 7 the
            ' list is {7, 27, 37, 47}.
            MesesList = (New Integer() {Mes, CInt("2" & Mes), CInt("3" & Mes), CInt("4" & Mes)}).ToList()

            ' -- query que traz o TaxaCambio, INSSFuncionario (ValorFinalEuro) e INSSEntidade (ValorFinalMT) do outro vencimento
            ' -- condição Mes E Subsidio Ferias e Bonusviagem
            ' -- é feito o somatorio para trazer somente 1 registo por funcionário e vencimento
            Dim QQ As String = "SELECT " & VencimentoOutraMoedaConfig.TaxaCambioColumn.QualifiedName & ", " & VencimentoOutraMoedaValor.Fk_PessoalColumn.QualifiedName & ", SUM(" & VencimentoOutraMoedaValor.ValorFinalEuroColumn.QualifiedName & ") AS ValorFinalEuro, "
            QQ &= "SUM(" & VencimentoOutraMoedaValor.ValorFinalOutraMoedaColumn.QualifiedName & ") AS ValorFinalMT, SUM(" & VencimentoOutraMoedaValor.ValorSFNMTColumn.QualifiedName & ") AS ValorFinalSFN, " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", "
            QQ &= VencimentoOutraMoedaValor.Fk_VencimentoColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.EntidadePatronalSSColumn.QualifiedName & " "
            QQ &= "FROM " & Tables.VencimentoOutraMoedaConfig & " INNER JOIN " & Tables.VencimentoOutraMoedaValor & " ON "
            QQ &= VencimentoOutraMoedaConfig.Pk_VencimentoOutraMoedaConfigColumn.QualifiedName & " = " & VencimentoOutraMoedaValor.Fk_VencimentoOutraMoedaConfigColumn.QualifiedName & " INNER JOIN "
            QQ &= Tables.Pessoal & " ON " & VencimentoOutraMoedaValor.Fk_PessoalColumn.QualifiedName & " = " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
            QQ &= "WHERE (" & VencimentoOutraMoedaConfig.AnoColumn.QualifiedName & " = @Ano) AND (" & VencimentoOutraMoedaConfig.MesColumn.QualifiedName & " IN " & BuildIN(MesesList, "") & ") AND (" & VencimentoOutraMoedaConfig.Fk_EscolaColumn.QualifiedName & " = @IDEscola) "
            QQ &= "GROUP BY " & VencimentoOutraMoedaConfig.TaxaCambioColumn.QualifiedName & ", " & VencimentoOutraMoedaValor.Fk_PessoalColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & VencimentoOutraMoedaValor.Fk_VencimentoColumn.QualifiedName & ", "
            QQ &= GalmelioDal.DALPESSOAL.Pessoal.EntidadePatronalSSColumn.QualifiedName & " "
            QQ &= "ORDER BY " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "
            ' Rows come back ordered by name, which sets the order of the resulting lines.
            Dim DT_PessoalINSS_Enc As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QQ, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("IDEscola", IDEscola))

            ' -- query que traz o total dos abonos das rubricas com desconto de Segurança Social

            Dim QE As String = "SELECT SUM(" & VencimentosAbono.ValorColumn.QualifiedName & ") AS ValorAbono, " & Vencimento.Fk_PessoalColumn.QualifiedName & " "
            QE &= "FROM " & Tables.VencimentosAbono & " INNER JOIN "
            QE &= Tables.Vencimento & " ON " & VencimentosAbono.Fk_VencimentoColumn.QualifiedName & " = " & Vencimento.Pk_VencimentoColumn.QualifiedName & " INNER JOIN "
            QE &= Tables.TabelaRubrica & " ON " & VencimentosAbono.Fk_AbonoColumn.QualifiedName & " = " & TabelaRubrica.Pk_TabelaRubricaColumn.QualifiedName & " INNER JOIN "
            QE &= Tables.RubricasDescontaDesconto & " ON " & TabelaRubrica.Pk_TabelaRubricaColumn.QualifiedName & " = " & RubricasDescontaDesconto.Fk_RubricaColumn.QualifiedName & " "
            QE &= "WHERE (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " IN " & BuildIN(MesesList, "") & ") AND (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) "
            QE &= "AND (" & TabelaRubrica.TipoAbonoColumn.QualifiedName & " NOT IN (3, 33)) AND (" & RubricasDescontaDesconto.SegSocialColumn.QualifiedName & " <> 0) "
            QE &= "GROUP BY " & Vencimento.Fk_PessoalColumn.QualifiedName & " "
            QE &= "HAVING (SUM(" & VencimentosAbono.ValorColumn.QualifiedName & ") <> 0)"

            Dim DT_Pessoal_AbonosEnc As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QE, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("IDEscola", IDEscola))

            ' -- traz os Descontos
            ' -- quando o tipo de desconto é INSS Funcionario
            Dim QR As String = "SELECT " & Vencimento.Fk_PessoalColumn.QualifiedName & ", SUM(" & VencimentosDesconto.ValorColumn.QualifiedName & ") AS Valor, " & PessoalDesconto.NumBeneficiarioColumn.QualifiedName & " "
            QR &= "FROM " & Tables.Vencimento & " INNER JOIN "
            QR &= Tables.VencimentosDesconto & " ON " & Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & VencimentosDesconto.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
            QR &= Tables.PessoalDesconto & " ON " & Vencimento.Fk_PessoalColumn.QualifiedName & " = " & PessoalDesconto.Fk_PessoalColumn.QualifiedName & " AND "
            QR &= VencimentosDesconto.Fk_DescontoColumn.QualifiedName & " = " & PessoalDesconto.Fk_DescontoColumn.QualifiedName & " INNER JOIN "
            QR &= Tables.Desconto & " ON " & PessoalDesconto.Fk_DescontoColumn.QualifiedName & " = " & Desconto.Pk_DescontoColumn.QualifiedName & " "
            QR &= "WHERE (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " IN " & BuildIN(MesesList, "") & ") AND (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (Descontos.TipoDesconto = 80) "
            QR &= "GROUP BY " & Vencimento.Fk_PessoalColumn.QualifiedName & ", " & PessoalDesconto.NumBeneficiarioColumn.QualifiedName & " "
            QR &= "HAVING (SUM(" & VencimentosDesconto.ValorColumn.QualifiedName & ") <> 0)"

            Dim DT_PessoalDescontos As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QR, SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("IDEscola", IDEscola))
            ' -- e agora calculo os valores
            ' -- preencho o L
            Dim _FK_Pessoal As Integer, _NumProc As Integer, _NomeBenef As String, TaxaFuncionarioSS As Double, ValorRemuneracao As Double,
                ValorDesconto As Double, ValorComisaoBonus As Double, _FK_Vencimento As Integer, TaxaCambio As Double, ValorAbonos As Double,
                NumDias As Double, NumINSSEntidade As String, TipoEvento As String, DataEvento As String

            For Each R As DataRow In DT_PessoalINSS_Enc.Rows
                ' -- traz os dados do R
                _FK_Pessoal = DataRows.Try(R, "FK_Pessoal", 0)
                _NumProc = DataRows.Try(R, "NUMPROC", 0)
                _NomeBenef = DataRows.Try(Of String)(R, "Nome", "")
                ' The summed ValorFinalSFN is held in TaxaFuncionarioSS and later passed in the
                ' constructor slot that the Angola method fills with ValorSubFerias.
                TaxaFuncionarioSS = DataRows.Try(Of Double)(R, "ValorFinalSFN", 0)

                ' FK_Vencimento is a GROUP BY column, so each line keeps the salary its sums came
                ' from.
                _FK_Vencimento = DataRows.Try(R, "FK_Vencimento", 0)
                ' A zero or missing rate prevents any remuneration from being set below.
                TaxaCambio = DataRows.Try(Of Double)(R, "TaxaCambio", 0)
                ValorRemuneracao = 0
                NumINSSEntidade = ""

                ' -- traz o NumBeneficiario para os universitários
                ' -- comparar o FK_Pessoal com o Fk_Pessoal do DS_PessoalNumBenef
                For Each RBen In DS_PessoalNumBenef.Tables(0).Select("FK_Pessoal = " & _FK_Pessoal & "")
                    NumINSSEntidade = DataRows.Try(Of String)(RBen, "NumBeneficiario", "")
                Next

                ' -- traz o ValorDesconto do FK_Pessoal
                ' -- comparar o FK_Pessoal com o Fk_Pessoal do DS_PessoalDescontos
                Dim RDescontos As DataRow() = DT_PessoalDescontos.Select("FK_Pessoal = " & _FK_Pessoal & "")

                ' A person with no non-zero type-80 discount in these months gets no line; only
                ' the first matching row is read below.
                If RDescontos Is Nothing OrElse RDescontos.Count = 0 Then
                    Continue For
                End If

                ' -- passo 5), passo 500 (ver notas de calculos)
                ValorDesconto = DataRows.Try(Of Double)(RDescontos(0), "Valor", 0)
                If ValorDesconto = 0 Then
                    ' -- não vem para o FicheiroINSS, esta rubrica não é com desconto nesse mês
                    Continue For
                End If

                ' -- PASSO 4)
                ValorAbonos = 0
                ' -- traz total do Abonos das Rubricas com Desconto
                ' -- comparar o FK_Pessoal com o Fk_Pessoal do DS_Pessoal_AbonosEnc
                Dim RAbonos As DataRow() = DT_Pessoal_AbonosEnc.Select("FK_Pessoal = " & _FK_Pessoal & "")
                ' QE groups by person, so at most one row normally matches and the loop just reads
                ' that total, or leaves 0 when none matches.
                For Each RAbo In RAbonos
                    ValorAbonos += DataRows.Try(Of Double)(RAbo, "ValorAbono", 0)
                Next

                ' -- PASSO XX)
                ' -- coloca valor de Remuneração
                If ValorAbonos <> 0 AndAlso Not TaxaCambio = 0 Then
                    ' Remuneration is the allowance total times the exchange rate, passed to
                    ' Arredonda with 0 decimals: 1000 × 60.5 gives 60500, and 1500.5 × 62.3 =
                    ' 93481.15 gives 93481. With no allowances or a zero rate it stays 0.
                    ValorRemuneracao = TalroZo.GLOBAL_.UtilService.Arredonda(ValorAbonos * TaxaCambio, 0)
                End If

                ' Every calculated line on this path carries 30 days.
                NumDias = 30
                ' Category, rates and discount values are not filled on this path; the line is
                ' added with an empty category and zeros for them.
                ValorComisaoBonus = 0
                TipoEvento = "0"
                DataEvento = ""

                ' -- se não tem valores não adianta por na lista
                ' -- aparece aqui quando há vencimento há bonus de viagem mas ainda não foram calculados os descontos
                ' -- (por exemplo este mês ainda não foi calculados os descontos (só depois de fechar o mês) 
                ' -- e o bónus de viagem foi pago a um funcionário) 
                If ValorRemuneracao = 0 AndAlso ValorComisaoBonus = 0 AndAlso TaxaFuncionarioSS = 0 Then
                    ' ValorComisaoBonus is always 0 at this point, so in practice the skip depends
                    ' on the remuneration and the SFN sum both being zero.
                    Continue For
                End If

                ' -- passo 6), 7) e 8) (ver notas de calculos)
                ' -- passo 9) O ValorRemuneracao é inserido no DTOLinhaFicheiroINSS
                ' -- passo 10), 11) e 12) (ver notas de calculos)
                ' -- passo 14), 15) e 16) (ver notas de calculos)
                L.Add(New DTOLinhaFicheiroINSS(0, 0, _FK_Vencimento, _FK_Pessoal, _NumProc, _NomeBenef, NumINSSEntidade, NumDias, ValorRemuneracao, ValorComisaoBonus, TaxaFuncionarioSS,
                                               TipoEvento, DaDescricaoTipoEvento(TipoEvento), DataEvento, "", False, "", 0, 0, 0, 0))
            Next

            Return L
        End Function

        ''' <summary>
        ''' Returns the file for a school and month with its lines, creating it on first access. The
        ''' employer number is fetched before any creation, so a new file receives the number of the
        ''' school's newest existing file, or an empty one. With no file and MesBloqueado false, the
        ''' Angola flag picks the calculation. Lines are then reloaded from the database, so the
        ''' returned DTO carries their stored keys; the DTO's file key stays 0 when no file exists.
        ''' </summary>
        Public Function DaFicheiroINSS(IDEscola As Integer, Ano As Integer, Mes As Integer, MesBloqueado As Boolean,
                        LogUtilizadorIP As String, Angola As Boolean) As DTOFicheiroINSS
            ' -- carrega o ficheiro criado
            ' -- se não existir ficheiro (para o ano e mês), temos de o criar com os valores calculados no momento
            ' -- obtem o NISS de entidade comum para todas as linhas deste ficheiro (da Escola)
            Dim F As DTOFicheiroINSS = Nothing
            Dim L As List(Of DTOLinhaFicheiroINSS) = New List(Of DTOLinhaFicheiroINSS)
            ' A result of 0 here is what allows the calculation branch below to run.
            Dim IDFicheiro As Integer = DaIDFicheiroINSS(IDEscola, Ano, Mes)

            Dim NISSEntidade As String = GetNISSEntidade(IDEscola, 0)

            ' A blocked month is never calculated: the method returns whatever file already
            ' exists, or an empty one with key 0.
            If IDFicheiro = 0 And Not MesBloqueado Then
                ' -- calcula valores
                Dim LL As New List(Of DTOLinhaFicheiroINSS)
                If Angola Then
                    LL = CalculaValoresFicheiroINSS_Angola(IDEscola, Ano, Mes)
                Else
                    LL = CalculaValoresFicheiroINSS(IDEscola, Ano, Mes)
                End If

                ' An empty calculation creates no header, so the next call for that month tries
                ' the calculation again.
                If LL.Count > 0 Then
                    ' -- guarda ficheiro
                    IDFicheiro = GravaFicheiroINSS(0, IDEscola, Ano, Mes, NISSEntidade, LL, LogUtilizadorIP)
                End If
            End If

            ' -- carrega lista
            Dim DS As DataSet = DB.Select().From(FicheiroINSSValore.Schema) _
                .Where(FicheiroINSSValore.Columns.Fk_FicheiroINSS).IsEqualTo(IDFicheiro) _
                .ExecuteDataSet

            Dim TipoEvento As String, DataEventoS As String
            For Each R As DataRow In DS.Tables(0).Rows
                TipoEvento = DataRows.Try(Of String)(R, "TipoEvento", "")
                DataEventoS = ""
                ' A null event date stays an empty string; otherwise it is formatted zero-padded,
                ' and the Try fallback date is used only if the value cannot be read as a date.
                If Not R.Item("DataEvento") Is DBNull.Value Then
                    DataEventoS = To_ddmmyyyy_ZeroPadded(DataRows.Try(Of Date)(R, "DataEvento", New Date(1900, 1, 1)))
                End If
                ' The column names read here mirror those written in GravaLinhaFicheiroINSS, and
                ' the event description is rebuilt from the code on every load.
                L.Add(New DTOLinhaFicheiroINSS(DataRows.Try(R, "PK_FicheiroinSSValor", 0), IDFicheiro, DataRows.Try(R, "FK_Vencimento", 0), DataRows.Try(R, "FK_Pessoal", 0),
                                               DataRows.Try(R, "NumeroProcesso", 0), DataRows.Try(Of String)(R, "NomeBeneficiario", ""), DataRows.Try(Of String)(R, "NumeroINSS", ""), DataRows.Try(Of Double)(R, "NumeroDias", 0),
                                               DataRows.Try(Of Double)(R, "ValorRemuneracao", 0), DataRows.Try(Of Double)(R, "ValorComisaoBonus", 0), DataRows.Try(Of Double)(R, "ValorSubFerias", 0),
                                               TipoEvento, DaDescricaoTipoEvento(TipoEvento), DataEventoS, DataRows.Try(Of String)(R, "Observacoes", ""), DataRows.Try(Of Boolean)(R, "RegistoManual", False),
                                               DataRows.Try(Of String)(R, "Categoria", ""), DataRows.Try(Of Double)(R, "TaxaFuncionario", 0),
                                               DataRows.Try(Of Double)(R, "TaxaEntidade", 0), DataRows.Try(Of Double)(R, "ValorDescontoFuncionario", 0), DataRows.Try(Of Double)(R, "ValorDescontoEntidade", 0)))
            Next


            ' NISSEntidade is the value read at the start, not the header of this particular file.
            F = New DTOFicheiroINSS(IDFicheiro, IDEscola, Ano, Mes, NISSEntidade, L)

            Return F
        End Function

        ''' <summary>
        ''' Saves the header for a school and month, then each line in L under that header, without
        ''' log entries. Passing IDFicheiro 0 creates a new header, and saving the header first is
        ''' what gives Pk_FicheiroINSS a value for the lines. Existing lines of the file that are
        ''' absent from L are left untouched, and list items with key 0 are inserted as new rows.
        ''' </summary>
        Public Function GravaFicheiroINSS(IDFicheiro As Integer, IDEscola As Integer, Ano As Integer, Mes As Integer, INSSEntidade As String, L As List(Of DTOLinhaFicheiroINSS), LogUtilizadorIP As String) As Integer
            Dim F As New FicheiroINss(IDFicheiro)

            F.Fk_Escola = IDEscola
            F.Ano = Ano
            F.Mes = Mes
            F.NumeroEntidadeINSS = INSSEntidade
            F.Save(LogUtilizadorIP)

            For Each Linha As DTOLinhaFicheiroINSS In L
                ' InsereLOG is False, so lines saved in bulk after a calculation produce no
                ' per-line log entries.
                GravaLinhaFicheiroINSS(F.Pk_FicheiroINSS, Linha, False, "", LogUtilizadorIP)
            Next

            Return F.Pk_FicheiroINSS
        End Function

        ''' <summary>
        ''' Changes only the stored employer number of an existing file; an unknown key leaves IsNew
        ''' true and nothing is saved.
        ''' </summary>
        Public Sub UpdateNissEntidade(IDFicheiro As Integer, NissEntidade As String, UtilizadorLog As String)
            Dim F As New FicheiroINss(IDFicheiro)
            If Not F.IsNew Then
                F.NumeroEntidadeINSS = NissEntidade
                F.Save(UtilizadorLog)
            End If
        End Sub

        ''' <summary>
        ''' Inserts or updates one line from the DTO; key 0, or a key that is not found, gives a new
        ''' record. With InsereLOG set, the stored values are logged before they are overwritten. A
        ''' new line is logged as "GRAVOU (Novo Registo)" with zero initial values, and an existing
        ''' one as "GRAVOU (Editar Registo)" with its old values. The method returns the line's key
        ''' after Save.
        ''' </summary>
        Public Function GravaLinhaFicheiroINSS(IDFicheiroINSS As Integer, L As DTOLinhaFicheiroINSS, InsereLOG As Boolean, Utilizador As String, LogUtilizadorIP As String) As Integer
            Dim F As New FicheiroINSSValore(L._PKLinhaFicheiroINSS)
            If InsereLOG Then
                Dim FichINSS As New FicheiroINss(IDFicheiroINSS)
                If F.IsNew Then
                    InsereRegistoFicheiroINSSValoresLOG("GRAVOU (Novo Registo)", FichINSS.Fk_Escola, FichINSS.Ano, FichINSS.Mes, IDFicheiroINSS, 0, L._FKPessoal, _
                                                        L._NomeBeneficiario, L._NumeroINSS, L._NumeroProcesso, 0, 0, 0, 0, _
                                                        "0", "", "", "", 0, 0, 0, 0, _
                                                        L._NumeroDias, L._ValorRemuneracao, L._ValorComissaoBonus, L._ValorSubFerias, L._TipoEvento, L._DataEvento, L._Observacoes, L._CategoriaProfissional, L._TaxaFuncionario, L._TaxaEntidade, L._ValorDescontoFuncionario, L._ValorDescontoEntidade, Utilizador)

                Else
                    ' -- Ou seja, está-se a editar um Registo  
                    Dim DataEvento As String = ""
                    ' The old date is formatted only when present, so an unset date is logged as
                    ' empty.
                    If F.DataEventoHasValue Then
                        DataEvento = To_ddmmyyyy_ZeroPadded(F.DataEvento)
                    End If
                    InsereRegistoFicheiroINSSValoresLOG("GRAVOU (Editar Registo)", FichINSS.Fk_Escola, FichINSS.Ano, FichINSS.Mes, IDFicheiroINSS, F.Pk_FicheiroINSSValor, F.Fk_Pessoal, _
                                                        F.NomeBeneficiario, F.NumeroINSS, F.NumeroProcesso, F.NumeroDias, F.ValorRemuneracao, F.ValorComisaoBonus, F.ValorSubFerias, _
                                                        F.TipoEvento, DataEvento, F.Observacoes, F.Categoria, F.TaxaFuncionario, F.TaxaEntidade, F.ValorDescontoFuncionario, F.ValorDescontoEntidade, _
                                                        L._NumeroDias, L._ValorRemuneracao, L._ValorComissaoBonus, L._ValorSubFerias, L._TipoEvento, L._DataEvento, L._Observacoes, L._CategoriaProfissional, L._TaxaFuncionario, L._TaxaEntidade, L._ValorDescontoFuncionario, L._ValorDescontoEntidade, Utilizador)
                End If
            End If

            ' The line is attached to the given file key, even when the record being edited was
            ' loaded under another file.
            F.Fk_FicheiroINSS = IDFicheiroINSS

            F.Fk_Vencimento = L._FKVencimento
            F.Fk_Pessoal = L._FKPessoal
            F.NomeBeneficiario = L._NomeBeneficiario
            F.NumeroProcesso = L._NumeroProcesso
            F.NumeroINSS = L._NumeroINSS
            F.NumeroDias = L._NumeroDias
            F.ValorRemuneracao = L._ValorRemuneracao
            F.ValorComisaoBonus = L._ValorComissaoBonus
            F.ValorSubFerias = L._ValorSubFerias
            ' _TipoEvento must be numeric text, because CInt fails on an empty or non-numeric
            ' code; "0" stands for no event.
            F.TipoEvento = CInt(L._TipoEvento)
            ' An empty date string marks the column as having no value; otherwise CDateMinha
            ' parses it and the time part is dropped.
            If L._DataEvento <> "" Then
                F.DataEvento = CDateMinha(L._DataEvento).Date
            Else
                F.DataEventoHasValue = False
            End If
            F.Observacoes = L._Observacoes
            F.RegistoManual = L._RegistoManual
            F.Categoria = L._CategoriaProfissional
            F.TaxaFuncionario = L._TaxaFuncionario
            F.TaxaEntidade = L._TaxaEntidade
            F.ValorDescontoFuncionario = L._ValorDescontoFuncionario
            F.ValorDescontoEntidade = L._ValorDescontoEntidade

            ' LogUtilizadorIP is handed to Save as the user name for the record.
            F.Save(LogUtilizadorIP)

            Return F.Pk_FicheiroINSSValor
        End Function

        ''' <summary>
        ''' Writes a "GEROU FICHEIRO" log entry holding the file's keys and zeroed values. It
        ''' changes no file data, and CriaFicheiroExportacaoINSS itself writes no log.
        ''' </summary>
        Public Sub GravaRegistoGerouFicheiroINSS(C As DTOFicheiroINSS, Utilizador As String)
            InsereRegistoFicheiroINSSValoresLOG("GEROU FICHEIRO", C._FKEscola, C._AnoFicheiro, C._MesFicheiro, C._PKFicheiroINSS, 0, 0, _
                                                        "", "", 0, 0, 0, 0, 0, _
                                                        "0", "", "", "", 0, 0, 0, 0, _
                                                        0, 0, 0, 0, _
                                                        "0", "", "", "", 0, 0, 0, 0, Utilizador)
        End Sub

        ''' <summary>
        ''' Writes one FicheiroINSSValoresLog row holding the action, the file's school, year, month
        ''' and keys, the beneficiary, and two parallel sets of line values: the Inicial set from
        ''' before the change and the plain set after it. Both event types are numeric text passed
        ''' to CInt, so "0" is the required placeholder. Empty date strings are stored as no value.
        ''' </summary>
        Private Sub InsereRegistoFicheiroINSSValoresLOG(TipoLog As String, ByVal FK_Escola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FK_FicheiroINSS As Integer, ByVal FK_FicheiroINSSValores As Integer,
            ByVal FK_Pessoal As Integer, ByVal NomeBeneficiario As String, ByVal NumeroINSS As String, ByVal NumeroProcesso As Integer,
            ByVal NumeroDiasInicial As Double, ByVal ValorRemuneracaoInicial As Double, ByVal ValorComissaoBonusInicial As Double, ByVal ValorSubFeriasInicial As Double,
            ByVal TipoEventoInicial As String, ByVal DataEventoInicial As String, ByVal ObservacoesInicial As String, ByVal CategoriaProfissionalInicial As String, ByVal TaxaFuncInicial As Double, ByVal TaxaEntInicial As Double, ByVal DescontoFuncInicial As Double, ByVal DescontoEntInicial As Double,
            ByVal NumeroDias As Double, ByVal ValorRemuneracao As Double, ByVal ValorComissaoBonus As Double, ByVal ValorSubFerias As Double,
            ByVal TipoEvento As String, ByVal DataEvento As String, ByVal Observacoes As String, ByVal CategoriaProfissional As String, ByVal TaxaFunc As Double, ByVal TaxaEnt As Double, ByVal DescontoFunc As Double, ByVal DescontoEnt As Double,
            Utilizador As String
        )
            ' Key 0 makes this a new log row that Save inserts.
            Dim L As New FicheiroINSSValoresLog(0)

            L.TipoLog = TipoLog

            L.Fk_Escola = FK_Escola
            L.Ano = Ano
            L.Mes = Mes
            L.Fk_FicheiroINSS = FK_FicheiroINSS
            L.Fk_FicheiroINSSValores = FK_FicheiroINSSValores

            L.Fk_Pessoal = FK_Pessoal
            L.NomeBeneficiario = NomeBeneficiario
            L.NumeroINSS = NumeroINSS
            L.NumeroProcesso = NumeroProcesso

            L.NumeroDiasInicial = NumeroDiasInicial
            L.ValorRemuneracaoInicial = ValorRemuneracaoInicial
            L.ValorComisaoBonusInicial = ValorComissaoBonusInicial
            L.ValorSubFeriasInicial = ValorSubFeriasInicial
            ' Callers without a previous value pass "0" here, because CInt on an empty string
            ' would fail.
            L.TipoEventoInicial = CInt(TipoEventoInicial)
            If DataEventoInicial <> "" Then
                L.DataEventoInicial = CDateMinha(DataEventoInicial).Date
            Else
                L.DataEventoInicialHasValue = False
            End If
            L.ObservacoesInicial = ObservacoesInicial
            L.CategoriaInicial = CategoriaProfissionalInicial
            L.TaxaFuncionarioInicial = TaxaFuncInicial
            L.TaxaEntidadeInicial = TaxaEntInicial
            L.ValorDescontoFuncInicial = DescontoFuncInicial
            L.ValorDescontoEntInicial = DescontoEntInicial

            L.NumeroDias = NumeroDias
            L.ValorRemuneracao = ValorRemuneracao
            L.ValorComisaoBonus = ValorComissaoBonus
            L.ValorSubFerias = ValorSubFerias
            ' Same conversion rule as the initial event type: the value must be numeric text.
            L.TipoEvento = CInt(TipoEvento)
            If DataEvento <> "" Then
                L.DataEvento = CDateMinha(DataEvento).Date
            Else
                L.DataEventoHasValue = False
            End If

            L.Observacoes = Observacoes
            L.Categoria = CategoriaProfissional
            L.TaxaFuncionario = TaxaFunc
            L.TaxaEntidade = TaxaEnt
            L.ValorDescontoFuncionario = DescontoFunc
            L.ValorDescontoEntidade = DescontoEnt

            ' Mid keeps at most the first 50 characters of the user name given to Save; shorter
            ' names pass unchanged.
            L.Save(Mid(Utilizador, 1, 50))
        End Sub

        ''' <summary>
        ''' Produces one text line per DTO, with eight fields joined by ";": the line's NumeroINSS,
        ''' days, remuneration, commission or bonus, holiday subsidy, event code, event date and
        ''' observations. Numeric fields are left-padded with zeros to fixed widths, and amounts
        ''' lose their decimal separator, leaving two implied decimals and no sign. Each line ends
        ''' with the newline AppendLine adds.
        ''' </summary>
        Public Function CriaFicheiroExportacaoINSS(FicheiroINSSValores As List(Of DTOLinhaFicheiroINSS)) As System.Text.StringBuilder
            Dim Linha As String = ""
            Dim Res As New System.Text.StringBuilder
            ' The decimal separator is fetched once and handed to ColocaZerosNasCasasDecimais for
            ' every amount.
            Dim Sep As String = DaCaracterSeparadorDecimal()

            For Each F As DTOLinhaFicheiroINSS In FicheiroINSSValores
                ' -- obtem os valores e coloca o tamanho que devem ter
                Dim NumeroDiasStr = ColocaValoresParaPreencheString_Esquerda(CStr(CInt(F._NumeroDias)), 2, "0")
                ' The number is trimmed, then left-padded with zeros to 9 characters, so "12345"
                ' becomes "000012345". Days, on the line above, go through CInt first, so 30
                ' becomes "30", 7 becomes "07" and fractions are rounded away.
                Dim NumeroINSSEntidade As String = ColocaValoresParaPreencheString_Esquerda(Trim(F._NumeroINSS), 9, "0")
                ' The amount is rounded to 2 decimals, then ".", "," and "-" are stripped, so a
                ' formatted "1234,50" becomes "123450" and a negative amount is written as its
                ' magnitude. The next line pads it to 18 characters, giving "000000000000123450".
                Dim ValorRemuneracaoStr As String = Replace(Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(F._ValorRemuneracao, 2), Sep), ".", ""), ",", ""), "-", "")
                ValorRemuneracaoStr = ColocaValoresParaPreencheString_Esquerda(ValorRemuneracaoStr, 18, "0")
                Dim ValorComisaoBonusStr As String = Replace(Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(F._ValorComissaoBonus, 2), Sep), ".", ""), ",", ""), "-", "")
                ValorComisaoBonusStr = ColocaValoresParaPreencheString_Esquerda(ValorComisaoBonusStr, 18, "0")
                Dim ValorSubFeriasStr As String = Replace(Replace(Replace(ColocaZerosNasCasasDecimais(Arredonda(F._ValorSubFerias, 2), Sep), ".", ""), ",", ""), "-", "")
                ValorSubFeriasStr = ColocaValoresParaPreencheString_Esquerda(ValorSubFeriasStr, 18, "0")
                ' The event code is padded to 2 characters, so "5" becomes "05" and "10" stays
                ' "10".
                Dim TipoEventoStr As String = ColocaValoresParaPreencheString_Esquerda(Trim(F._TipoEvento), 2, "0")
                ' Slashes, hyphens and backslashes are removed, so a ten-character dd/mm/yyyy date
                ' becomes eight digits.
                Dim DataEventoStr As String = Replace(Replace(Replace(F._DataEvento, "-", ""), "/", ""), "\", "")
                ' An empty date stays empty rather than turning into zeros.
                If Trim(DataEventoStr) <> "" Then
                    DataEventoStr = ColocaValoresParaPreencheString_Esquerda(DataEventoStr, 8, "0")
                End If
                ' Observations are cut to 4000 characters, with ";" replaced by "," and CR or LF
                ' replaced by spaces, so free text cannot add fields or split a line.
                Dim ObservacoesStr As String = Replace(Replace(Replace(Mid(F._Observacoes, 1, 4000), ";", ","), vbCr, " "), vbLf, " ")

                ' -- compõe a linha
                Linha = NumeroINSSEntidade & ";" & NumeroDiasStr & ";" & ValorRemuneracaoStr & ";" & ValorComisaoBonusStr & ";" & ValorSubFeriasStr & ";" & TipoEventoStr & ";" & DataEventoStr & ";" & ObservacoesStr
                ' Lines follow the order of the input list; no sorting is applied here.
                Res.AppendLine(Linha)

            Next

            Return Res
        End Function

    End Class
End Namespace
