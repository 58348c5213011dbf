' Maintenance routines for the staff payroll database: one-off corrections that run over a fixed
' year and month, plus helpers that list and create missing civil-year rows, fill in granted
' holiday days and fetch salary keys. Most routines read rows with a raw SQL query or a SubSonic
' select, decide per row what to change, then write through SQL.X. Most also record what they did
' with TabelasGeraisService.SaveRegistoLOG, filed under a user name the caller supplies. In the
' holiday correction, the rubric-existence check runs before any salary row is touched, and its
' INSERT steps look up rubric keys by code inside the SQL itself.
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
    Partial Public Class AuxiliosService

#Region "Updates"

        ''' <summary>
        ''' Corrige os abonos de Férias e Férias dos Retroativos nos vencimentos de Janeiro de 2014 para alguns casos pontuais.
        ''' </summary>
        Public Shared Sub VerificaVencJaneiro2014SFN(LogUtilizador As String)
            Dim query As String = ""
            Dim u As New GLOBAL_.UtilService
            Dim dt As DataTable = New DataTable
            ' Verifica se existem as rubricas de Férias e Férias Retroativos
            query = "SELECT Pk_TabelaRubrica FROM TabelaRubricas WHERE (CodigoInterno IN ('D620', 'D630', 'ND720', 'ND730')) GROUP BY Pk_TabelaRubrica"
            ' Only a non-empty result is needed, so the routine goes on even if just one of the
            ' four codes exists. The later INSERT…SELECT for a code with no rubric row simply
            ' inserts nothing.
            dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.EmptyParam)
            'Caso não existam as Rubricas de Férias sai
            If dt.Rows.Count() = 0 Then
                Exit Sub
            End If
            ' Picks the existing allowance lines with codes ND210, ND220, D170 or D180 in the
            ' fixed month where either holiday total is non-zero. Ferias is TotalF plus TotalRF,
            ' FeriasR is TotalRAnteriorF, and the rubric's Retroactivo flag decides which of the
            ' two amounts belongs to the line.
            query = "SELECT VencimentosAbonos.Valor, VencimentosAbonos.PK_VencimentoAbono, Pessoal.DOCENTE, Vencimentos.PK_Vencimento, Vencimentos.FK_Pessoal, "
            query = query & "VencimentosSubFeriasNatal.TotalF + VencimentosSubFeriasNatal.TotalRF AS Ferias, VencimentosSubFeriasNatal.TotalRAnteriorF AS FeriasR, TabelaRubricas.Retroactivo, VencimentosAbonos.ValorAntesReducaoSalarial "
            query = query & "FROM Vencimentos INNER JOIN VencimentosAbonos ON Vencimentos.PK_Vencimento = VencimentosAbonos.FK_Vencimento INNER JOIN TabelaRubricas ON VencimentosAbonos.FK_Abono = TabelaRubricas.Pk_TabelaRubrica INNER JOIN "
            query = query & "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal INNER JOIN VencimentosSubFeriasNatal ON Vencimentos.PK_Vencimento = VencimentosSubFeriasNatal.FK_Vencimento "
            query = query & "WHERE (Vencimentos.Ano = 2014) AND (Vencimentos.Mes = 1) AND (TabelaRubricas.CodigoInterno IN ('ND210', 'ND220', 'D170', 'D180')) AND (((TotalF + TotalRF) <> 0) OR (TotalRAnteriorF <> 0)) "
            dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.EmptyParam)
            ' Distinct staff keys seen in the loop; they are used only to build the closing log
            ' message.
            Dim l As List(Of Integer) = New List(Of Integer)
            ' ciclo aos vencimentos
            For Each dr As DataRow In dt.Rows
                Dim Ferias As Double = dr.Try(Of Double)("Ferias", 0.0)
                Dim FeriasR As Double = dr.Try(Of Double)("FeriasR", 0.0)
                Dim ValorAntesReducaoSalarial As Double = dr.Try(Of Double)("ValorAntesReducaoSalarial", 0.0)
                Dim ValorTotal As Double = dr.Try(Of Double)("Valor", 0.0)
                ' A row counts as a teacher only when the trimmed DOCENTE value is exactly "S".
                ' That choice selects the D-prefixed target codes; every other row gets the
                ' ND-prefixed ones.
                Dim Docente As Boolean = Trim(dr.Try(Of String)("Docente", "")) = "S"
                Dim PKVencimento As Integer = dr.Try("PK_Vencimento", 0)
                Dim Retroativo As Boolean = dr.Try(Of Boolean)("Retroactivo", False)
                Dim FKPessoal As Integer = dr.Try("FK_Pessoal", 0)
                If Not l.Contains(FKPessoal) Then l.Add(FKPessoal)
                ' caso tenha Férias e o registo não seja retroativo
                If Ferias <> 0 And Not Retroativo Then
                    ' Cria um registo no mês original
                    query = "INSERT INTO VencimentosAbonos (FK_Vencimento, FK_Abono, Valor, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy, ValorAntesReducaoSalarial) "
                    ' The Double is turned into text with the current culture, so a decimal comma
                    ' is swapped for a dot to form a valid SQL literal, e.g. 123,45 becomes
                    ' 123.45. The SELECT FROM TabelaRubricas inserts one line per rubric row that
                    ' carries the chosen code.
                    query = query & "SELECT " & PKVencimento & " AS FK_Vencimento, Pk_TabelaRubrica AS FK_Abono, " & Replace(Ferias, ",", ".") & " AS Valor, GETDATE() AS CreatedOn, 'INOVAR +AZ ATUALIZACAO 2013.012' AS CreatedBy, GETDATE() AS ModifiedOn, 'INOVAR +AZ ATUALIZACAO 2013.012' AS ModifiedBy, " & Replace(ValorAntesReducaoSalarial, ",", ".") & " AS ValorAntesReducaoSalarial "
                    query = query & "FROM TabelaRubricas "
                    query = query & "WHERE (CodigoInterno = @CodigoInterno) "
                    SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.Parameter("CodigoInterno", If(Docente, "D620", "ND720")))
                End If
                ' Retroactive lines get their own new line built from FeriasR. Its
                ' ValorAntesReducaoSalarial is set to 0 instead of being copied.
                If FeriasR <> 0 And Retroativo Then
                    ' Cria um registo no mês original
                    query = "INSERT INTO VencimentosAbonos (FK_Vencimento, FK_Abono, Valor, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy, ValorAntesReducaoSalarial) "
                    query = query & "SELECT " & PKVencimento & " AS FK_Vencimento, Pk_TabelaRubrica AS FK_Abono, " & Replace(FeriasR, ",", ".") & " AS Valor, GETDATE() AS CreatedOn, 'INOVAR +AZ ATUALIZACAO 2013.011' AS CreatedBy, GETDATE() AS ModifiedOn, 'INOVAR +AZ ATUALIZACAO 2013.011' AS ModifiedBy, 0 AS ValorAntesReducaoSalarial "
                    query = query & "FROM TabelaRubricas "
                    query = query & "WHERE (CodigoInterno = @CodigoInterno) "
                    SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.Parameter("CodigoInterno", If(Docente, "D630", "ND730")))
                End If
                ' Caso os valores sejam iguais apaga o registo dos abonos e acerta valores
                If Not Retroativo AndAlso System.Math.Round(Ferias, 2) = ValorTotal Then
                    query = "DELETE FROM VencimentosAbonos WHERE (PK_VencimentoAbono = @PK_VencimentoAbono)"
                    SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.Parameter("PK_VencimentoAbono", dr.Try("PK_VencimentoAbono", 0)))
                ElseIf Not Retroativo Then
                    query = "UPDATE VencimentosAbonos SET Valor = @Valor WHERE (PK_VencimentoAbono = @PK_VencimentoAbono)"
                    SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.Parameter("Valor", Replace(System.Math.Round(ValorTotal - Ferias, 2), ",", ".")), SQL.Parameter("PK_VencimentoAbono", dr.Try("PK_VencimentoAbono", 0)))
                End If
                ' Caso os valores sejam iguais apaga o registo dos abonos e acerta valores
                If Retroativo Then
                    If System.Math.Round(FeriasR, 2) = ValorTotal Then
                        query = "DELETE FROM VencimentosAbonos WHERE (PK_VencimentoAbono = @PK_VencimentoAbono)"
                        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.Parameter("PK_VencimentoAbono", dr.Try("PK_VencimentoAbono", 0)))
                    Else
                        query = "UPDATE VencimentosAbonos SET Valor = @Valor WHERE (PK_VencimentoAbono = @PK_VencimentoAbono)"
                        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.Parameter("Valor", Replace(System.Math.Round(ValorTotal - FeriasR, 2), ",", ".")), SQL.Parameter("PK_VencimentoAbono", dr.Try("PK_VencimentoAbono", 0)))
                    End If
                End If
            Next
            Dim TGS As TabelasGeraisService = New TabelasGeraisService
            ' One log entry covers the whole run and lists the staff keys collected in l,
            ' formatted by BuildIN.
            TGS.SaveRegistoLOG(2014, "VERIFICA_SFN_JANEIRO_2014", "Criou Registo Rubrica Férias : " & GLOBAL_.UtilService.BuildIN(l, "") & "", Nothing, LogUtilizador)
        End Sub


        ''' <summary>
        ''' Returns each year from 1990 to 2013 that has no VencimentosAnosCivis row, keyed by the
        ''' year, with a label joining it to the next year. Because + binds tighter than &amp;, i +
        ''' 1 is added before concatenation, so 2005 gives "2005/2006". Years outside that range are
        ''' never reported.
        ''' </summary>
        Public Function GetAnosLetivosEmFalta() As Dictionary(Of Integer, String)
            Dim lRet As New Dictionary(Of Integer, String)
            Dim dt = DB.Select(VencimentosAnosCivi.Columns.Ano).From(VencimentosAnosCivi.Schema).OrderAsc(VencimentosAnosCivi.Columns.Ano).ExecuteDataSet

            For i As Integer = 1990 To 2013
                ' Filters the loaded table in memory, so one query serves all years and the
                ' ascending order plays no part in the check.
                If dt.Tables(0).Select("Ano = " & i & "").Length = 0 Then
                    lRet.Add(i, i & "/" & i + 1)
                End If
            Next

            Return lRet
        End Function

        ''' <summary>
        ''' Inserts the year only when no row with that Ano exists, so a repeated call adds nothing
        ''' and writes no log. The new row starts with Activo and AnoLectivoActivo at 0. A key and
        ''' label from GetAnosLetivosEmFalta fit its Ano and anoLet parameters.
        ''' </summary>
        Public Sub CreateAnoLetivoEmFalta(Ano As Integer, anoLet As String, LogUtilizador As String)
            Dim u As New GLOBAL_.UtilService
            Dim query As String = ""
            Dim dt As DataSet = DB.Select(VencimentosAnosCivi.Columns.Pk_VencimentosAnosCivis).From(VencimentosAnosCivi.Schema).Where(VencimentosAnosCivi.Columns.Ano).IsEqualTo(Ano).ExecuteDataSet
            If dt.Tables(0).Rows.Count() = 0 Then
                query = "INSERT INTO VencimentosAnosCivis (Ano, Activo, AnoLectivo, AnoLectivoActivo) VALUES (@Ano, 0, @anoLet, 0) "
                SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.Parameter("Ano", Ano), SQL.Parameter("anoLet", anoLet))

                Dim TGS As TabelasGeraisService = New TabelasGeraisService
                ' The log entry is filed under the current calendar year, not under the inserted
                ' Ano.
                TGS.SaveRegistoLOG(DateTime.Now.Year, "CRIOU ANO LETIVO EM FALTA", "Criou o Ano Letivo : " & anoLet & "", Nothing, LogUtilizador)
            End If
        End Sub

        Public Sub UpdateIBAN()
            ' Fills IBAN before SWIFT, through ActualizacoesFuncoes.
            ActualizacoesFuncoes.ColocaIBAN()
            ActualizacoesFuncoes.ColocaSWIFT()
        End Sub

        ''' <summary>
        ''' Fills FeriasConcedidas on service-time records that still hold 0 and whose AnoDescricao
        ''' matches either the civil year or the derived school-year label. Each total comes from
        ''' TempoServicoService.GetTotalFeriasConcedidas, and each record is saved and logged one at
        ''' a time.
        ''' </summary>
        Public Sub UpdateFeriasConcedidas(AnoCivil As Integer, AnoLetivoTexto As String, UtilizadorLOG As String)
            Dim TSS As New TempoServicoService
            Dim TGS As New TabelasGeraisService
            Dim lAnos As New List(Of String)

            lAnos.Add(AnoCivil)
            ' Builds the short school-year form from the first four characters of AnoLetivoTexto.
            ' E.g. "2014/2015" gives 2014; adding 1 gives 2015, whose last two digits make
            ' "2014/15". The text must start with four digits, or CInt throws.
            lAnos.Add(Mid(AnoLetivoTexto, 1, 4) & "/" & Mid((CInt(Mid(AnoLetivoTexto, 1, 4)) + 1), 3, 2))

            Dim dsTempoServico = DB.Select( _
                  PessoalTempoServico.Pk_PessoalTempoServicoColumn.QualifiedName, _
                  PessoalTempoServico.Fk_PessoalColumn.QualifiedName, _
                  PessoalTempoServico.FeriasConcedidasColumn.QualifiedName, PessoalTempoServico.Columns.Ano, PessoalTempoServico.Columns.AnoDescricao, _
                  PessoalTempoServico.Columns.Antiguidade, InovarDal.DALPESSOAL.Pessoal.Columns.Docente, PessoalTempoServico.DataFimColumn.QualifiedName) _
                  .From(PessoalTempoServico.Schema) _
                  .InnerJoin(InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, PessoalTempoServico.Fk_PessoalColumn) _
                  .Where(PessoalTempoServico.Columns.FeriasConcedidas).IsEqualTo(0) _
                  .And(PessoalTempoServico.Columns.AnoDescricao).In(lAnos).ExecuteDataSet
            For Each dr As DataRow In dsTempoServico.Tables(0).Rows

                ' Repeats the query's FeriasConcedidas = 0 filter per row; a missing value also
                ' reads as 0.
                If dr.Try("FeriasConcedidas", 0) = 0 Then
                    ' A row without DataFim is passed the fixed default DateTime given in this
                    ' call, and teacher status again means a trimmed DOCENTE of "S".
                    Dim totalFerias As Integer = TSS.GetTotalFeriasConcedidas(dr.Try("PK_PessoalTempoServico", 0), _
                                                                                dr.Try("FK_Pessoal", 0), _
                                                                                Trim(dr.Try(Of String)("Docente", "")) = "S", _
                                                                                dr.Try("Ano", 0), _
                                                                                dr.Try("AnoDescricao"), _
                                                                                dr.Try("Antiguidade", 0),
                                                                                dr.Try(Of DateTime)("DataFim", New DateTime(1900, 1, 1)))

                    ' A zero total leaves the record untouched, so it stays eligible on a later
                    ' run.
                    If totalFerias <> 0 Then
                        Dim tmpTS As New PessoalTempoServico(dr.Try("PK_PessoalTempoServico", 0))
                        ' The record is reloaded by key and saved only when the loaded object is
                        ' not new, so no fresh record is ever created here.
                        If Not tmpTS.IsNew Then
                            tmpTS.FeriasConcedidas = totalFerias
                            tmpTS.Save(UtilizadorLOG)
                            TGS.SaveRegistoLOG(AnoCivil, "AUXILIO FÉRIAS CONCEDIDAS", "Colocou " & totalFerias _
                                               & " no PK:" & dr.Try("PK_PessoalTempoServico", 0) _
                                               & " do funcionario FK:" & dr.Try("FK_Pessoal", 0) & "" _
                                               , Nothing, UtilizadorLOG)
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Multiplies the key and period columns of every salary row in the fixed month by −1, so
        ''' lookups by positive Ano, Mes or staff key no longer match them. A second run finds none
        ''' of the flipped rows, because Ano is then negative, so it does not flip them back.
        ''' </summary>
        Private Sub Check_VencimentosJunho2014()
            Dim query As String = ""
            Dim u As New GLOBAL_.UtilService
            query = "UPDATE Vencimentos SET FK_Escola = -1 * FK_Escola, FK_Pessoal = -1 * FK_Pessoal, Ano = -1 * Ano, Mes = -1 * Mes, FK_Vinculo = -1 * FK_Vinculo, FonteFinanciamento = -1 * FonteFinanciamento WHERE (Ano = 2014) AND (Mes = 6)"
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.EmptyParam)
        End Sub


        ''' <summary>
        ''' Aligns AnoCivil on teachers' cargo records with the first four characters of AnoLectivo.
        ''' E.g. AnoCivil 2014 with AnoLectivo "2013/2014" is set to 2013. Non-teachers and rows
        ''' that already agree are left out by the query.
        ''' </summary>
        Public Sub UpdateAnosCivisCargosDocentes(LogUtilizador As String)
            Dim TGS As New TabelasGeraisService
            Dim u As New GLOBAL_.UtilService
            Dim query As String = ""
            query = "SELECT PessoalCargos.AnoCivil, PessoalCargos.AnoLectivo, PessoalCargos.PK_PessoalCargo, PessoalCargos.FK_Pessoal, PessoalCargos.FK_Cargo, LEFT(PessoalCargos.AnoLectivo, 4) AS AnoCorreto "
            query = query & "FROM PessoalCargos INNER JOIN "
            query = query & "Pessoal ON PessoalCargos.FK_Pessoal = Pessoal.PK_Pessoal "
            query = query & "WHERE (Pessoal.DOCENTE = 'S') AND (PessoalCargos.AnoCivil <> LEFT(PessoalCargos.AnoLectivo, 4)) "
            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.EmptyParam)
            For Each dr As DataRow In dt.Rows
                Dim PK_PessoalCargo As Integer = dr.Try("PK_PessoalCargo", 0)
                Dim FK_Pessoal As Integer = dr.Try("FK_Pessoal", 0)
                Dim aCivil As Integer = dr.Try("AnoCivil", 0)
                Dim aLectivo As String = dr.Try(Of String)("AnoLectivo", "")
                Dim FK_Cargo As Integer = dr.Try("FK_Cargo", 0)
                Dim AnoCorreto As Integer = dr.Try("AnoCorreto", 0)

                ' A prefix that yields 0 is skipped, so the routine never writes a zero year.
                If AnoCorreto = 0 Then
                    Continue For
                End If
                Dim msg As String = "PK:" & PK_PessoalCargo & "; PKPessoal:" & FK_Pessoal & "; AnoCivil:" & aCivil & "; AnoLetivo:" & aLectivo & "; PKCargo:" & FK_Cargo & ""
                ' The log entry holds the old values and is written before the update, so it
                ' exists even if the UPDATE then fails.
                TGS.SaveRegistoLOG(DateTime.Now.Year, "CORRIGE_ANOS_CIVIS_CARGOS_DOCENTES", msg, Nothing, LogUtilizador)
                query = "UPDATE PessoalCargos SET AnoCivil = @AnoCorreto WHERE PK_PessoalCargo = @PK "
                SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, query, SQL.Parameter("AnoCorreto", AnoCorreto), SQL.Parameter("PK", PK_PessoalCargo))
            Next
        End Sub

        ''' <summary>
        ''' Returns the distinct salary keys of one staff member for one year, limited to the months
        ''' in LMeses; no match gives an empty list.
        ''' </summary>
        Public Function GetVencimentosFuncionario(FKPessoal As Integer, Ano As Integer, LMeses As List(Of Integer)) As List(Of Integer)
            Dim lRet As New List(Of Integer)

            Dim ds As DataSet = DB.Select(Vencimento.Columns.Pk_Vencimento) _
                                .From(Vencimento.Schema) _
                                .Where(Vencimento.Columns.Fk_Pessoal).IsEqualTo(FKPessoal) _
                                .And(Vencimento.Columns.Ano).IsEqualTo(Ano) _
                                .And(Vencimento.Columns.Mes).In(LMeses) _
                                .ExecuteDataSet
            If ds.Tables(0).Rows.Count > 0 Then
                ' Distinct collapses repeated keys before the cast to a list of Integer.
                lRet = CType(MilaLia.Core.Extensions.Data.DataTables.Distinct(ds.Tables(0), "PK_Vencimento"), IEnumerable(Of Integer)).ToList()
            End If
            Return lRet

        End Function

        ''' <summary>
        ''' Collects retroactive-calculation results for every salary row of the year with month 9
        ''' or 29, one call per row.
        ''' </summary>
        Public Function GetVencimentosParaRetroativosSetembro2014() As List(Of DTOPessoalAuxiliosVencimentoSet2014)
            Dim lRet As New List(Of DTOPessoalAuxiliosVencimentoSet2014)

            Dim ds As DataSet = DB.Select(Vencimento.Columns.Pk_Vencimento, Vencimento.Columns.Mes, Vencimento.Columns.Fk_Pessoal, InovarDal.DALPESSOAL.Pessoal.Columns.Numproc, Vencimento.NomeColumn.QualifiedName) _
                                .From(Vencimento.Schema) _
                                .InnerJoin(InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn) _
                                .Where(Vencimento.Columns.Ano).IsEqualTo(2014) _
                                .And(Vencimento.Columns.Mes).In(9, 29) _
                                .ExecuteDataSet
            For Each dr As DataRow In ds.Tables(0).Rows
                ' The first argument is fixed at 1. Each row's staff key, process number, salary
                ' key and month are passed along with the year.
                Dim tmp = GetVencimentoSetembro2014_Retroativos(1, dr.Try("FK_Pessoal", 0), _
                                                                dr.Try("NumProc", 0), dr.Try("Pk_Vencimento", 0), 2014, dr.Try("Mes", 0))
                ' Rows for which GetVencimentoSetembro2014_Retroativos returns Nothing are
                ' dropped, so the list can be shorter than the query result.
                If tmp IsNot Nothing Then lRet.Add(tmp)
            Next
            Return lRet
        End Function

#End Region

    End Class
End Namespace
