' Builds lists for paying payroll deductions and salary sheets by reading the Pessoal database and
' mapping each row to a DTO. The deduction-guide functions build SQL text joining GuiasVencimento
' to Desconto and run it through SQL.Q. The salary-sheet function uses SubSonic queries to find
' months with unpaid sheets and hands each month to CalculaFolhasVencimentosDescontos. The
' functions share no state and can be called in any order; each builds and returns its own new
' list.
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports InovarDal.DBDatabase
Imports SubSonic
Imports InovarDal.SubSonicHelper
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.UtilService
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates

Namespace Pessoal

    Partial Public Class UtilVencimentosFolhas

        ''' <summary>
        ''' Returns the guides of one civil year and funding source, narrowed by MesGuia. 0 means
        ''' the whole year, 1 to 12 a calendar month of DataGuia, and above 12 an additional month
        ''' matched on MesAdicional. Guides of PENHORA deductions then get the email of the
        ''' garnishing entity when PessoalPenhora has one.
        ''' </summary>
        Public Function DaGuiasDescontosVencimentos(ByVal IDEscola As Integer,
                                                   ByVal Ano As Integer,
                                                   ByVal MesGuia As Integer,
                                                   ByVal FonteFinanc As Integer,
                                                   ByVal ListagemParaMenuGuias As Boolean
                                                   ) As List(Of DTOGuiaDescontoVencimento)


            Dim serv As New UtilService
            Dim QueryTemp As String = ""

            Dim ResultList As New List(Of DTOGuiaDescontoVencimento)

            ' Mes is only bound to @Mes, which the SQL uses only when MesGuia is between 1 and 12.
            ' So the mapped month for an additional month does not change the result.
            Dim Mes As Integer = MesGuia
            If MesGuia > 12 Then
                Mes = UtilVencimentosService.GetMesNormalDoMesAdicional(MesGuia)
            End If

            ' Takes every GuiasVencimento column plus TipoDesconto and Email from the joined
            ' Desconto row. The loop below reads these by column name, so renaming a column in
            ' this select breaks the DTO mapping.
            QueryTemp = "SELECT " & Tables.GuiasVencimento & ".*, " & Desconto.TipoDescontoColumn.QualifiedName & ", " & Desconto.EmailColumn.QualifiedName & " "
            QueryTemp &= "FROM " & Tables.GuiasVencimento & " INNER JOIN " & Tables.Desconto & " ON " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " = " & Tables.GuiasVencimento & "." & GuiasVencimento.Columns.Fk_Desconto & " "
            ' Both AnoCivil and the year of DataGuia must equal @Ano. A guide whose date falls in
            ' a different year from its AnoCivil is not returned.
            QueryTemp &= "WHERE (" & GuiasVencimento.Columns.AnoCivil & " = @Ano) And (" & GuiasVencimento.Columns.FonteFinanciamento & " = @FonteFinanc) And (YEAR(" & GuiasVencimento.Columns.DataGuia & ") = @Ano) "
            ' Additional months are matched only on MesAdicional, with no month-of-date filter.
            ' For example, MesGuia = 14 returns rows whose MesAdicional is 14, whatever month
            ' DataGuia has.
            If MesGuia > 12 Then
                QueryTemp &= "And (" & GuiasVencimento.Columns.MesAdicional & " = @MesGuia) "
            Else
                ' MesGuia = 0 adds no month filter, so the whole year is returned.
                If MesGuia <> 0 Then
                    QueryTemp &= "And (MONTH(" & GuiasVencimento.Columns.DataGuia & ") = @Mes) "
                End If
                ' Only the menu listing of a whole year (ListagemParaMenuGuias with MesGuia = 0)
                ' keeps guides that belong to additional months. Every other case with MesGuia of
                ' 12 or less keeps only guides whose MesAdicional is 0 or NULL. Example: MesGuia =
                ' 5 returns May guides of the normal month only.
                If ListagemParaMenuGuias AndAlso MesGuia = 0 Then
                    'Não precisamos de fazer nada
                Else
                    ' NULL is tested as well as 0, so rows whose MesAdicional was never filled
                    ' still count as normal-month guides.
                    QueryTemp &= "And ((" & GuiasVencimento.Columns.MesAdicional & " = 0) Or (" & GuiasVencimento.Columns.MesAdicional & " Is NULL)) "
                End If
            End If

            ' The list keeps the database order by guide number; the penhora pass below changes
            ' emails but not order.
            QueryTemp &= "ORDER BY " & GuiasVencimento.Columns.NumeroGuia

            ' All values except the column names go in as SQL parameters rather than text.
            Dim rd = SQL.Q(SubsonicProviderHelpers.Pessoal, QueryTemp, SQL.Parameter(Of Integer)("IDEscola", IDEscola), New SqlClient.SqlParameter() {SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("MesGuia", MesGuia), SQL.Parameter(Of Integer)("Mes", Mes), SQL.Parameter(Of Integer)("FonteFinanc", FonteFinanc)})


            ' Each column is read with DR.Try, whose second argument gives the type and default
            ' for that field. DataGuia is read directly and must not be null, since it is
            ' formatted without a check.
            For Each DR As DataRow In rd.Rows

                ' Dates are passed to the DTO as day-month-year strings with zero padding, not as
                ' Date values.
                Dim DataGuia As String = CDateMinha(DR("DataGuia")).To_ddmmyyyy_ZeroPadded
                Dim DataPagamento As String = ""
                ' An unpaid guide keeps an empty DataPagamento string; callers can test for "" to
                ' find unpaid guides.
                If Not DR("DataPagamento") Is DBNull.Value Then DataPagamento = CDateMinha(DR("DataPagamento")).To_ddmmyyyy_ZeroPadded

                ' Constructor arguments are positional. The literal "", 0 and 0.0 slots are always
                ' empty here, and the last argument gives each guide its own empty attachment
                ' list.
                ResultList.Add(New DTOGuiaDescontoVencimento(DR.Try("PK_GuiaVencimento", 0), _
                                                             DR.Try("FK_Desconto", 0), _
                                                             DR.Try("TipoDesconto", 0), _
                                                             DR.Try("Descricao", ""), _
                                                             DataGuia, _
                                                             DR.Try("NumeroGuia", 0), _
                                                             DR.Try("Valor", 0.0), _
                                                             DataPagamento, _
                                                             DR.Try("RegistoManual", False), _
                                                             DR.Try("FF111Valor", 0.0), _
                                                             DR.Try("FF123Valor", 0.0), _
                                                             DR.Try("FF242Valor", 0.0), _
                                                             DR.Try("FF153Valor", 0.0), _
                                                             "", _
                                                             "", _
                                                             0, _
                                                             DR.Try("FF111Valor_D", 0.0), _
                                                             DR.Try("FF123Valor_D", 0.0), _
                                                             DR.Try("FF242Valor_D", 0.0), _
                                                             0.0, _
                                                             DR.Try("FF111Valor_ND", 0.0), _
                                                             DR.Try("FF123Valor_ND", 0.0), _
                                                             DR.Try("FF242Valor_ND", 0.0), _
                                                             0.0, _
                                                             DR.Try("GuiaExportadaIGEFENoMes", 0), _
                                                             DR.Try("TipoRendimentoIRS", ""),
                                                             DR.Try("Email", ""),
                                                             DR.Try("FK_Pessoal_Desconto", 0),
                                                             New List(Of DTOEmailGuiaVencimentoAnexos)
                                                             ))
            Next


            'Este bloco serve para ir buscar o email da entidade que está associada aos descontos de penhoras da tabela PessoalPenhora
            For Each t In ResultList.Where(Function(x) x.Tipo_Desconto = TIPO_DESCONTO_VENCIMENTO.PENHORA AndAlso x._FKPessoalDesconto > 0)

                ' Loads the PessoalPenhora row whose Fk_PessoalDesconto matches the guide's
                ' deduction link. Only guides with a link above 0 reach this lookup.
                Dim p As New PessoalPenhora(PessoalPenhora.Columns.Fk_PessoalDesconto, t._FKPessoalDesconto)

                ' IsNew means no matching row was found, so the guide keeps the Desconto email
                ' read in the query.
                If Not p.IsNew Then
                    ' Only a non-null penhora email overrides the Desconto email.
                    If Not p.EmailEntidadePenhora Is DBNull.Value Then
                        t._EmailEntidadeGuia = p.EmailEntidadePenhora
                    End If
                End If
            Next

            ' Guides remain in NumeroGuia order from the query.
            Return ResultList
        End Function

        ''' <summary>
        ''' Returns every unpaid guide (DataPagamento NULL) in two passes. The first pass takes the
        ''' given funding source over AnoCivil from Ano-6 to Ano. The second takes any positive
        ''' funding source over Ano-3 to Ano. The result is re-sorted by guide number.
        ''' </summary>
        Public Function GetGuiasDescontosVencimentosPorPagar(ByVal IDEscola As Integer,
                                                              ByVal Ano As Integer,
                                                              ByVal FonteFinanc As Integer
                                                              ) As List(Of DTOGuiaDescontoVencimento)

            Dim serv As New UtilService
            Dim QueryTemp As String = ""

            Dim ResultList As New List(Of DTOGuiaDescontoVencimento)

            ' BETWEEN is inclusive, so the first pass covers seven civil years, Ano-6 through Ano.
            Dim AnoMenos6 As Integer = Ano - 6
            QueryTemp = "SELECT " & Tables.GuiasVencimento & ".*, " & Desconto.TipoDescontoColumn.QualifiedName & ", " & Desconto.EmailColumn.QualifiedName & " "
            QueryTemp &= "FROM " & Tables.GuiasVencimento & " INNER JOIN " & Tables.Desconto & " ON " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " = " & Tables.GuiasVencimento & "." & GuiasVencimento.Columns.Fk_Desconto & " "
            ' Unlike DaGuiasDescontosVencimentos, there is no month or DataGuia year filter; only
            ' AnoCivil, funding source and the null payment date decide.
            QueryTemp &= "WHERE (" & GuiasVencimento.Columns.AnoCivil & " BETWEEN @ano1 And @ano2) And (" & GuiasVencimento.Columns.FonteFinanciamento & " = @FonteFinanc) And (" & GuiasVencimento.Columns.DataPagamento & " Is NULL ) "
            QueryTemp &= "ORDER BY " & GuiasVencimento.Columns.NumeroGuia

            ' Only FonteFinanc, ano1 and ano2 appear in this SQL text.
            Dim rd = SQL.Q(SubsonicProviderHelpers.Pessoal, QueryTemp, SQL.Parameter(Of Integer)("FonteFinanc", FonteFinanc),
                New SqlClient.SqlParameter() {
                     SQL.Parameter(Of Integer)("ano1", AnoMenos6),
                     SQL.Parameter(Of Integer)("ano2", Ano)
                              }
                            )


            ' Every row here is unpaid by the WHERE clause, so DataPagamento is always left as "".
            For Each DR As DataRow In rd.Rows

                Dim DataGuia As String = CDateMinha(DR("DataGuia")).To_ddmmyyyy_ZeroPadded
                Dim DataPagamento As String = ""

                ' The export field is fixed at 0 and the attachment list is Nothing, unlike the
                ' per-month listing that creates an empty list. Callers must handle Nothing before
                ' adding attachments. No penhora email lookup is done here.
                ResultList.Add(New DTOGuiaDescontoVencimento(DR.Try("PK_GuiaVencimento", 0), _
                                                             DR.Try("FK_Desconto", 0), _
                                                             DR.Try("TipoDesconto", 0), _
                                                             DR.Try("Descricao", ""), _
                                                             DataGuia, _
                                                             DR.Try("NumeroGuia", 0), _
                                                             DR.Try("Valor", 0.0), _
                                                             DataPagamento, _
                                                             DR.Try("RegistoManual", False), _
                                                             DR.Try("FF111Valor", 0.0), _
                                                             DR.Try("FF123Valor", 0.0), _
                                                             DR.Try("FF242Valor", 0.0), _
                                                             DR.Try("FF153Valor", 0.0), _
                                                             "", _
                                                             "", _
                                                             0, _
                                                             DR.Try("FF111Valor_D", 0.0), _
                                                             DR.Try("FF123Valor_D", 0.0), _
                                                             DR.Try("FF242Valor_D", 0.0), _
                                                             0.0, _
                                                             DR.Try("FF111Valor_ND", 0.0), _
                                                             DR.Try("FF123Valor_ND", 0.0), _
                                                             DR.Try("FF242Valor_ND", 0.0), _
                                                             0.0, _
                                                             0, _
                                                             DR.Try("TipoRendimentoIRS", ""),
                                                             DR.Try("Email", ""),
                                                             DR.Try("FK_Pessoal_Desconto", 0),
                                                             Nothing
                                                             ))
            Next

            ' Seeded with -1 so the NOT IN list below is never empty when the first pass found
            ' nothing; an empty IN () list would not be valid SQL.
            Dim lstKeys As List(Of Integer) = {-1}.ToList
            ' The keys of the first pass, so the second query skips guides already loaded.
            If ResultList.Count > 0 Then lstKeys = (From x In ResultList Select x.PK_GuiaDescontoVencimento).ToList()
            QueryTemp = "SELECT " & Tables.GuiasVencimento & ".*, " & Desconto.TipoDescontoColumn.QualifiedName & ", " & Desconto.EmailColumn.QualifiedName & " "
            QueryTemp &= "FROM " & Tables.GuiasVencimento & " INNER JOIN " & Tables.Desconto & " ON " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " = " & Tables.GuiasVencimento & "." & GuiasVencimento.Columns.Fk_Desconto & " "
            ' The four years are written into the SQL as integer text, not parameters. They lie
            ' inside the first pass's seven-year range. Any guide matching FonteFinanc was
            ' therefore already loaded and excluded below, so this pass adds unpaid guides of the
            ' other positive funding sources. Example: Ano = A gives AnoCivil IN (A-3, A-2, A-1,
            ' A).
            QueryTemp &= "WHERE (" & GuiasVencimento.Columns.AnoCivil & " IN (" & Ano - 3 & ", " & Ano - 2 & ", " & Ano - 1 & ", " & Ano & ")) And (" & GuiasVencimento.Columns.FonteFinanciamento & " > 0) "
            ' BuildIN turns the key list into the parenthesised list for NOT IN; a long first pass
            ' makes this SQL text grow with it.
            QueryTemp &= "And (" & GuiasVencimento.Columns.Pk_GuiaVencimento & " Not IN " & BuildIN(lstKeys, "") & ") And (" & GuiasVencimento.Columns.DataPagamento & " Is NULL ) "
            QueryTemp &= "ORDER BY " & GuiasVencimento.Columns.NumeroGuia

            ' SQL.EmptyParam is passed because every value is already embedded in the text.
            rd = SQL.Q(SubsonicProviderHelpers.Pessoal, QueryTemp, SQL.EmptyParam)


            For Each DR As DataRow In rd.Rows
                Dim IDGuia = DR.Try("PK_GuiaVencimento", 0)
                ' A guard against a guide appearing twice even though NOT IN already excludes the
                ' loaded keys. Exists is a linear scan, so this costs one pass over ResultList per
                ' row.
                If ResultList.Exists(Function(x) x.PK_GuiaDescontoVencimento = IDGuia) Then
                    ' se ja a temos na lista não vale apena repoeta
                    Continue For
                End If
                Dim DataGuia As String = CDateMinha(DR("DataGuia")).To_ddmmyyyy_ZeroPadded
                Dim DataPagamento As String = ""

                ' Built the same way as in the first pass: no payment date, export field 0 and no
                ' attachment list.
                ResultList.Add(New DTOGuiaDescontoVencimento(IDGuia, _
                                                             DR.Try("FK_Desconto", 0), _
                                                             DR.Try("TipoDesconto", 0), _
                                                             DR.Try("Descricao", ""), _
                                                             DataGuia, _
                                                             DR.Try("NumeroGuia", 0), _
                                                             DR.Try("Valor", 0.0), _
                                                             DataPagamento, _
                                                             DR.Try("RegistoManual", False), _
                                                             DR.Try("FF111Valor", 0.0), _
                                                             DR.Try("FF123Valor", 0.0), _
                                                             DR.Try("FF242Valor", 0.0), _
                                                             DR.Try("FF153Valor", 0.0), _
                                                             "", _
                                                             "", _
                                                             0, _
                                                             DR.Try("FF111Valor_D", 0.0), _
                                                             DR.Try("FF123Valor_D", 0.0), _
                                                             DR.Try("FF242Valor_D", 0.0), _
                                                             0.0, _
                                                             DR.Try("FF111Valor_ND", 0.0), _
                                                             DR.Try("FF123Valor_ND", 0.0), _
                                                             DR.Try("FF242Valor_ND", 0.0), _
                                                             0.0, _
                                                             0, _
                                                             DR.Try("TipoRendimentoIRS", ""),
                                                             DR.Try("Email", ""),
                                                             DR.Try("FK_Pessoal_Desconto", 0),
                                                             Nothing
                                                             ))
            Next

            ' The two passes are each sorted by guide number but appended one after the other, so
            ' this final sort merges them into one NumeroGuia order.
            Return ResultList.OrderBy(Function(x) x.Numero_Guia).ToList
        End Function


        ''' <summary>
        ''' Collects the unpaid salary-sheet entries of one school, economic year and funding source
        ''' in three blocks. The first block covers normal months (1 to 12) with unpaid sheets and
        ''' the second covers the school's active additional months. The third adds unpaid sheet
        ''' descriptions flagged for an employer entity. Each block only appends, so the order is
        ''' normal months ascending, then additional months, then entity sheets.
        ''' </summary>
        Public Function GetFolhasVencimentosParaPagamento(ByVal IDEscola As Integer,
                                                          ByVal AnoEconomico As Integer,
                                                          ByVal FF As Integer,
                                                          ByVal TratarDiasHorarioIncompleto As Boolean,
                                                          ByVal NIFEscola As String) As List(Of DTOFolhaVencimentosDescontos)

            Dim ResultList As New List(Of DTOFolhaVencimentosDescontos)
            Dim serv As New UtilService
            ' Returns one row per unpaid FolhasVencimentosDescricao line, so a month with several
            ' unpaid lines appears more than once. The distinct step below collapses these.
            Dim tempDs = DB.Select(FolhasVencimento.Columns.Mes).From(FolhasVencimentosDescricao.Schema) _
                .InnerJoin(FolhasVencimento.Pk_FolhasVencimentosColumn, FolhasVencimentosDescricao.Fk_FolhaVencimentosColumn) _
                .Where(FolhasVencimentosDescricao.Columns.DataPagamento).IsNull _
                .And(FolhasVencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(FolhasVencimento.Columns.Ano).IsEqualTo(AnoEconomico) _
                .And(FolhasVencimento.Columns.FonteFinanciamento).IsEqualTo(FF) _
                .And(FolhasVencimento.Columns.Mes).IsLessThanOrEqualTo(12) _
                .OrderAsc(FolhasVencimento.Columns.Mes) _
                .ExecuteDataSet()
            ' Distinct collapses repeated months, so each month is calculated once.
            Dim tempList As List(Of Integer) = tempDs.Tables(0).Distinct("Mes").ToList
            ' Sorting keeps the normal-month entries in ascending month order in the result.
            tempList.Sort()

            For i = 0 To tempList.Count - 1
                Dim UmMes = tempList(i)
                ' CalculaFolhasVencimentosDescontos is called once per month and may return
                ' entries that are already paid; these are dropped below.
                For Each t In CalculaFolhasVencimentosDescontos(IDEscola, AnoEconomico, UmMes, FF, True, False, TratarDiasHorarioIncompleto, Nothing, NIFEscola)
                    ' FK_Vinculo is overwritten with the month number, so callers reading these
                    ' DTOs get the month in that field rather than a link key.
                    t.FK_Vinculo = UmMes
                    ' A paid entry has a non-empty Data_Pagamento; only entries with "" are kept.
                    If t.Data_Pagamento = "" Then
                        ResultList.Add(t)
                    End If
                Next
            Next

            ' Additional months (Mes > 12) come from the school's active months for the year, not
            ' from FolhasVencimento, and there is no funding-source filter on this table. FF is
            ' applied only through the calculation call.
            tempDs = DB.Select(VencimentosAnoMesActivo.Columns.Mes).From(VencimentosAnoMesActivo.Schema) _
                .Where(VencimentosAnoMesActivo.Columns.Mes).IsGreaterThan(12) _
                .And(VencimentosAnoMesActivo.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(VencimentosAnoMesActivo.Columns.AnoCivil).IsEqualTo(AnoEconomico) _
                .ExecuteDataSet()

            For Each r As DataRow In tempDs.Tables(0).Rows
                Dim newMes As Integer = serv.TryGetValue(r("Mes"), 0)
                ' The same calculation as for normal months, with newMes above 12 and all other
                ' arguments the same. A null Mes becomes 0 through TryGetValue.
                For Each t In CalculaFolhasVencimentosDescontos(IDEscola, AnoEconomico, newMes, FF, True, False, TratarDiasHorarioIncompleto, Nothing, NIFEscola)
                    t.FK_Vinculo = newMes
                    ' Additional-month entries must also point to a sheet description
                    ' (FK_FolhaVencimentosDescricao > 0); entries without one are dropped even
                    ' when unpaid.
                    If t.Data_Pagamento = "" AndAlso t.FK_FolhaVencimentosDescricao > 0 Then
                        ResultList.Add(t)
                    End If
                Next
            Next

            ' This query has no month limit, so unpaid entity sheets of both normal and additional
            ' months are included.
            tempDs = DB.Select(FolhasVencimentosDescricao.Columns.Pk_FolhasVencimentosDescricao,
                               FolhasVencimentosDescricao.Columns.Descricao,
                               FolhasVencimentosDescricao.Columns.EntidadePatronalADSE,
                               FolhasVencimentosDescricao.Columns.EntidadePatronalCGA,
                               FolhasVencimentosDescricao.Columns.EntidadePatronalSS,
                               FolhasVencimentosDescricao.Columns.NumeroFolha,
                               FolhasVencimentosDescricao.Columns.ValorFolha,
                               FolhasVencimento.Columns.Mes
                               ).From(FolhasVencimentosDescricao.Schema) _
                .InnerJoin(FolhasVencimento.Pk_FolhasVencimentosColumn, FolhasVencimentosDescricao.Fk_FolhaVencimentosColumn) _
                .Where(FolhasVencimentosDescricao.Columns.DataPagamento).IsNull _
                .And(FolhasVencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(FolhasVencimento.Columns.Ano).IsEqualTo(AnoEconomico) _
                .And(FolhasVencimento.Columns.FonteFinanciamento).IsEqualTo(FF) _
                .ExecuteDataSet()

            ' Each row is converted with CBool, CInt, CDbl and CStr directly. The three entity
            ' flags, the key, Mes, NumeroFolha, ValorFolha and Descricao must be non-null, or the
            ' conversion throws.
            For Each d As DataRow In tempDs.Tables(0).Rows
                ' Or evaluates all three flags; a row is added when any one of ADSE, CGA or SS is
                ' set.
                If ((CBool(d("EntidadePatronalADSE"))) Or (CBool(d("EntidadePatronalCGA"))) Or (CBool(d("EntidadePatronalSS")))) Then
                    Dim listaDescontosAuxEntidades = New List(Of DTODescontos)
                    ' ValorFolha fills both the third numeric slot and the first, with 0.0 between
                    ' them. The empty string marks the entry as unpaid, and a new empty deduction
                    ' list is attached.
                    ResultList.Add(New DTOFolhaVencimentosDescontos(CInt(d("PK_FolhasVencimentosDescricao")), CInt(d("Mes")), _
                                                                    CStr(d("Descricao")), CInt(d("NumeroFolha")), _
                                                                    CDbl(d("ValorFolha")), 0.0, _
                                                                    CDbl(d("ValorFolha")), "", _
                                                                    listaDescontosAuxEntidades
                                                                ))
                End If
            Next

            ' The list is not re-sorted, so it keeps the append order of the three blocks.
            Return ResultList
        End Function

    End Class

End Namespace
