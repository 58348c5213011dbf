' Reads and saves how each absence type affects pay, and converts teacher time slots into days.
' Absence-type rules are read per school by joining FaltasDescontaVencimento with Falta.
' GravaFaltaDescontaVencimento writes one rule back, and can also update the absence type's
' DiasUteis flag. Manual marking sets Fk_Vencimento on individual absence records. Each write path
' collects old-to-new text and saves a single TabelasGeraisService log entry per call. Other
' methods list absence types that are in use for a period, and turn a count of time slots into
' days, using rules picked by year.
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
    Partial Public Class FaltasService

        ''' <summary>
        ''' Returns the seniority discount settings for one absence type, or Nothing. It returns
        ''' Nothing when no FaltasDescontaTempoServico row exists for IDFalta. It also returns
        ''' Nothing when either Antig30Mais or AntigTotal is null, even if the other columns hold
        ''' values. So callers must treat Nothing as "no rule" and not as an error.
        ''' </summary>
        Public Function VerificaTipoDescontoFalta(IDFalta As Integer) As DTOFaltaDescontoTempoServ

            Dim FaltaDesconto As DTOFaltaDescontoTempoServ = Nothing

            Dim f As New FaltasDescontaTempoServico(FaltasDescontaTempoServico.Columns.Fk_Falta, IDFalta)

            If Not f.IsNew Then

                ' Uses And rather than AndAlso, so both HasValue checks always run; the DTO is
                ' built only when both are true.
                If f.Antig30MaisHasValue And f.AntigTotalHasValue Then
                    FaltaDesconto = New DTOFaltaDescontoTempoServ(f.Pk_FaltaDescontaTempoServico, IDFalta,
                                                       f.Antig30Mais, f.AntigTotal,
                                                       f.Prog30Mais, f.ProgTotal,
                                                       f.Conc30Mais, f.ConcTotal, f.AposentTotal)
                End If

            End If

            Return FaltaDesconto

        End Function
        ''' <summary>
        ''' Builds the pay-discount rules for one school, one DTO per FaltasDescontaVencimento row
        ''' joined to its Falta. Absence types whose CodME is in the exclusion list are left out.
        ''' Rows are sorted by the absence description, so callers get a display-ready order.
        ''' </summary>
        Public Function DaListaFaltasDescontaVencimento(IDEscola As Integer) As List(Of DTOFaltasDescontaVencimento)

            Dim lisreturn As New List(Of DTOFaltasDescontaVencimento)

            ' The list is passed to NotIn, so adding a CodME here removes that absence type from
            ' the returned list without touching the query.
            Dim lfaltasexcluir As New List(Of Integer)({67}) 'tratar das FÉRIAS a parte em ajuste de férias ajuste_ferias

            'Novo select que não repete os registos

            Dim dsf As DataSet

            ' The inner join drops rule rows whose Fk_Falta has no matching Falta. DiasUteis is
            ' selected by its qualified name because it belongs to the Falta table.
            dsf = DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Pk_FaltaDescontaVencimento,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_SubRef,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_Vencimento,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_Doenca,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_Parentalidade,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_ParentalidadeTipoTaxa,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_Injustificada,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_Cga,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_Adse,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_SubRef,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_Vencimento,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_Doenca,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_Parentalidade,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_ParentalidadeTipoTaxa,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_Injustificada,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_Ss,
                           DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_Adse,
                           DALPESSOAL.Falta.Columns.Letra,
                           DALPESSOAL.Falta.Columns.Descr,
                           DALPESSOAL.Falta.DiasUteisColumn.QualifiedName).
                        From(DALPESSOAL.Falta.Schema).
                        InnerJoin(DALPESSOAL.FaltasDescontaVencimento.Fk_FaltaColumn, DALPESSOAL.Falta.Pk_FaltaColumn).
                        Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                        .And(DALPESSOAL.Falta.Columns.CodME).NotIn(lfaltasexcluir) _
                        .OrderAsc(DALPESSOAL.Falta.Columns.Descr).
                        ExecuteDataSet


            ' Each DTO flag starts at False, or 0 for the rate-type integers. A database NULL
            ' therefore reads as "does not discount" rather than raising a conversion error.
            For Each row As DataRow In dsf.Tables(0).Rows

                Dim RC_SubRef As Boolean = False
                Dim RC_Vencimento As Boolean = False
                Dim RC_Doenca As Boolean = False
                Dim RC_Parentalidade As Boolean = False
                Dim RC_ParentalidadeTipoTaxa As Integer = 0
                Dim RC_Injustificada As Boolean = False

                Dim RSS_SubRef As Boolean = False
                Dim RSS_Vencimento As Boolean = False
                Dim RSS_Doenca As Boolean = False
                Dim RSS_Parentalidade As Boolean = False
                Dim RSS_ParentalidadeTipoTaxa As Integer = 0
                Dim RSS_Injustificada As Boolean = False

                Dim RC_CGA As Boolean = False
                Dim RC_ADSE As Boolean = False
                Dim RSS_SS As Boolean = False
                Dim RSS_ADSE As Boolean = False

                ' DataRow column lookup ignores case when names are unique, so "RC_SubRef" finds
                ' the Rc_SubRef column selected above.
                If Not row("RC_SubRef") Is DBNull.Value Then

                    RC_SubRef = row("RC_SubRef")

                End If

                If Not row("RC_Vencimento") Is DBNull.Value Then

                    RC_Vencimento = row("RC_Vencimento")

                End If

                If Not row("RC_Doenca") Is DBNull.Value Then

                    RC_Doenca = row("RC_Doenca")

                End If

                If Not row("RC_Parentalidade") Is DBNull.Value Then

                    RC_Parentalidade = row("RC_Parentalidade")

                End If

                ' The rate type stays 0 when NULL. Code reading the DTO cannot tell NULL apart
                ' from a stored 0.
                If Not row("RC_ParentalidadeTipoTaxa") Is DBNull.Value Then

                    RC_ParentalidadeTipoTaxa = row("RC_ParentalidadeTipoTaxa")

                End If

                If Not row("RC_Injustificada") Is DBNull.Value Then

                    RC_Injustificada = row("RC_Injustificada")

                End If

                If Not row("RC_CGA") Is DBNull.Value Then

                    RC_CGA = row("RC_CGA")

                End If

                If Not row("RC_ADSE") Is DBNull.Value Then

                    RC_ADSE = row("RC_ADSE")

                End If


                If Not row("RSS_SubRef") Is DBNull.Value Then

                    RSS_SubRef = row("RSS_SubRef")

                End If

                If Not row("RSS_Vencimento") Is DBNull.Value Then

                    RSS_Vencimento = row("RSS_Vencimento")

                End If

                If Not row("RSS_Doenca") Is DBNull.Value Then

                    RSS_Doenca = row("RSS_Doenca")

                End If

                If Not row("RSS_Parentalidade") Is DBNull.Value Then

                    RSS_Parentalidade = row("RSS_Parentalidade")

                End If

                If Not row("RSS_ParentalidadeTipoTaxa") Is DBNull.Value Then

                    RSS_ParentalidadeTipoTaxa = row("RSS_ParentalidadeTipoTaxa")

                End If

                If Not row("RSS_Injustificada") Is DBNull.Value Then

                    RSS_Injustificada = row("RSS_Injustificada")

                End If


                If Not row("RSS_SS") Is DBNull.Value Then

                    RSS_SS = row("RSS_SS")

                End If

                If Not row("RSS_ADSE") Is DBNull.Value Then

                    RSS_ADSE = row("RSS_ADSE")

                End If

                ' The key, Letra and Descr columns are passed without NULL checks, unlike the
                ' flags. DiasUteis goes through DataRows.Try and falls back to False.
                lisreturn.Add(New DTOFaltasDescontaVencimento(row("PK_FaltaDescontaVencimento"), row("FK_Falta"),
                                                              row("Letra"),
                                                              row("Descr"),
                                                              RC_SubRef, RC_Vencimento, RC_Doenca, RC_Parentalidade, RC_ParentalidadeTipoTaxa, RC_Injustificada, RC_CGA, RC_ADSE,
                                                              RSS_SubRef, RSS_Vencimento, RSS_Doenca, RSS_Parentalidade, RSS_ParentalidadeTipoTaxa, RSS_Injustificada, RSS_SS, RSS_ADSE,
                                                              DataRows.Try(row, "DiasUteis", False)))


            Next

            Return lisreturn

        End Function
        ''' <summary>
        ''' Copies every RC and RSS flag from the DTO onto the stored rule found by
        ''' L.PK_FaltaDescontaVenc, then saves it. Each field is compared before it is overwritten,
        ''' so the log text keeps the old value. Moving an assignment above its comparison would
        ''' make that change invisible in the log. The rule is saved even when nothing changed. A
        ''' log entry is written only if at least one field, or DiasUteis, differed.
        ''' </summary>
        Public Sub GravaFaltaDescontaVencimento(L As DTOFaltasDescontaVencimento, LogUtilizadorIP As String, GravaFaltadiasUteis As Boolean)

            Dim f As New FaltasDescontaVencimento(L.PK_FaltaDescontaVenc)

            'logtracking
            Dim lChanges = New List(Of String)

            'LOG
            If Not f.Rc_SubRef = L.RC_SubRefeicao Then
                ' The entry reads "field: old para new". For example, a flag going from False to
                ' True gives "Rc_SubRef: False para True".
                lChanges.Add("Rc_SubRef: " & f.Rc_SubRef & " para " & L.RC_SubRefeicao & "")
            End If

            f.Rc_SubRef = L.RC_SubRefeicao

            'LOG
            If Not f.Rc_Vencimento = L.RC_Vencimento Then
                lChanges.Add("Rc_Vencimento: " & f.Rc_Vencimento & " para " & L.RC_Vencimento & "")
            End If
            f.Rc_Vencimento = L.RC_Vencimento

            'LOG
            If Not f.Rc_Doenca = L.RC_Doenca Then
                lChanges.Add("Rc_Doenca: " & f.Rc_Doenca & " para " & L.RC_Doenca & "")
            End If
            f.Rc_Doenca = L.RC_Doenca

            'LOG
            If Not f.Rc_Parentalidade = L.RC_Parentalidade Then
                lChanges.Add("Rc_Parentalidade: " & f.Rc_Parentalidade & " para " & L.RC_Parentalidade & "")
            End If
            f.Rc_Parentalidade = L.RC_Parentalidade

            'LOG
            If Not f.Rc_ParentalidadeTipoTaxa = L.RC_ParentalidadeTipoTaxa Then
                lChanges.Add("Rc_ParentalidadeTipoTaxa: " & f.Rc_ParentalidadeTipoTaxa & " para " & L.RC_ParentalidadeTipoTaxa & "")
            End If
            f.Rc_ParentalidadeTipoTaxa = L.RC_ParentalidadeTipoTaxa

            'LOG
            If Not f.Rc_Injustificada = L.RC_Injustificada Then
                lChanges.Add("Rc_Injustificada: " & f.Rc_Injustificada & " para " & L.RC_Injustificada & "")
            End If
            f.Rc_Injustificada = L.RC_Injustificada

            'LOG
            If Not f.Rc_Cga = L.RC_CGA Then
                lChanges.Add("Rc_Cga: " & f.Rc_Cga & " para " & L.RC_CGA & "")
            End If
            f.Rc_Cga = L.RC_CGA

            'LOG
            If Not f.Rc_Adse = L.RC_ADSE Then
                lChanges.Add("Rc_Adse: " & f.Rc_Adse & " para " & L.RC_ADSE & "")
            End If
            f.Rc_Adse = L.RC_ADSE

            'LOG
            If Not f.Rss_SubRef = L.RSS_SubRefeicao Then
                lChanges.Add("Rss_SubRef: " & f.Rss_SubRef & " para " & L.RSS_SubRefeicao & "")
            End If
            f.Rss_SubRef = L.RSS_SubRefeicao

            'LOG
            If Not f.Rss_Vencimento = L.RSS_Vencimento Then
                lChanges.Add("Rss_Vencimento: " & f.Rss_Vencimento & " para " & L.RSS_Vencimento & "")
            End If
            f.Rss_Vencimento = L.RSS_Vencimento

            'LOG
            If Not f.Rss_Doenca = L.RSS_Doenca Then
                lChanges.Add("Rss_Doenca: " & f.Rss_Doenca & " para " & L.RSS_Doenca & "")
            End If
            f.Rss_Doenca = L.RSS_Doenca

            'LOG
            If Not f.Rss_Parentalidade = L.RSS_Parentalidade Then
                lChanges.Add("Rss_Parentalidade: " & f.Rss_Parentalidade & " para " & L.RSS_Parentalidade & "")
            End If
            f.Rss_Parentalidade = L.RSS_Parentalidade

            'LOG
            If Not f.Rss_ParentalidadeTipoTaxa = L.RSS_ParentalidadeTipoTaxa Then
                lChanges.Add("Rss_ParentalidadeTipoTaxa: " & f.Rss_ParentalidadeTipoTaxa & " para " & L.RSS_ParentalidadeTipoTaxa & "")
            End If
            f.Rss_ParentalidadeTipoTaxa = L.RSS_ParentalidadeTipoTaxa

            'LOG
            If Not f.Rss_Injustificada = L.RSS_Injustificada Then
                lChanges.Add("Rss_Injustificada: " & f.Rss_Injustificada & " para " & L.RSS_Injustificada & "")
            End If
            f.Rss_Injustificada = L.RSS_Injustificada

            'LOG
            If Not f.Rss_Ss = L.RSS_SS Then
                lChanges.Add("Rss_Ss: " & f.Rss_Ss & " para " & L.RSS_SS & "")
            End If
            f.Rss_Ss = L.RSS_SS

            'LOG
            If Not f.Rss_Adse = L.RSS_ADSE Then
                lChanges.Add("Rss_Adse: " & f.Rss_Adse & " para " & L.RSS_ADSE & "")
            End If
            f.Rss_Adse = L.RSS_ADSE

            ' Must run before the Falta lookup below only in the sense that f.Fk_Falta is read
            ' from this same loaded record. The rule row is persisted independently of the
            ' DiasUteis update.
            f.Save(LogUtilizadorIP)

            'logtracking
            If GravaFaltadiasUteis Then

                ' DiasUteis lives on the absence type itself, so changing it here affects every
                ' school's rule that points to the same Falta.
                Dim fa As New Falta(f.Fk_Falta)

                'LOG

                If Not fa.IsNew Then

                    ' The Falta is saved only when the value actually differs, so an unchanged
                    ' DiasUteis causes no extra write and no log line.
                    If Not fa.DiasUteis = L._FaltaDiasUteis Then
                        lChanges.Add("Dias Utéis: " & fa.DiasUteis & " para " & L._FaltaDiasUteis & "")
                        fa.DiasUteis = L._FaltaDiasUteis
                        fa.Save(LogUtilizadorIP)
                    End If

                End If


            End If

            'LOG

            If lChanges.Count > 0 Then
                Dim ct As New TabelasGeraisService
                ' All collected changes are joined with "##" into one message, prefixed with the
                ' rule key and its absence type.
                Dim st As String = "Alterou PK:" & f.Pk_FaltaDescontaVencimento & "; FK_Falta:" & f.Fk_Falta & "; " & String.Join("##", lChanges)

                ct.SaveRegistoLOG(Date.Now.Year, "ALTEROU FALTAS DESCONTAM VENCIMENTOS", st, Nothing, LogUtilizadorIP)
            End If
            'logtracking

        End Sub
        ''' <summary>
        ''' LIDs maps a FaltasFuncionario id (key) to the Fk_Vencimento to assign (value). Ids with
        ''' no matching record are skipped silently. Every other record is overwritten, even if it
        ''' already held that value. One combined log entry, filed under AnoEconomico, is written
        ''' only when at least one record was processed.
        ''' </summary>
        Public Sub AssinalaFaltasComoDescontadasVencimentoManualmente(LIDs As Dictionary(Of Integer, Integer), LogUtilizadorIP As String, AnoEconomico As Integer)

            'logtracking
            Dim Changes = ""

            For Each IDFaltaFunc As Integer In LIDs.Keys

                Dim f As New FaltasFuncionario(IDFaltaFunc)

                If f.IsNew Then

                    Continue For

                End If

                'logtracking
                Dim strAtual = ""
                If f.Fk_VencimentoHasValue Then
                    ' A null Fk_Vencimento is logged as an empty "Atual:" value.
                    strAtual = f.Fk_Vencimento
                End If

                ' One CRLF-terminated line per record, with the employee, record, date, absence
                ' type, and old and new values.
                Changes &= "PKPessoal:" & f.Id_Funcionario & "; PKFaltaFunc:" & IDFaltaFunc & "; Dia:" & f.Data_Falta.To_ddmmyyyy_ZeroPadded & "; FKFalta:" & f.Id_Falta & "; Atual:" & strAtual & "; Novo:" & LIDs.Item(IDFaltaFunc) & vbCrLf

                f.Fk_Vencimento = LIDs.Item(IDFaltaFunc)

                ' The prefix tags saves made by this manual path. Left caps the combined string at
                ' 50 characters, so a long LogUtilizadorIP is cut off rather than rejected.
                f.Save(Left("A.F.D.V.M.-" & LogUtilizadorIP, 50))

            Next


            'logtracking

            If Not Trim(Changes) = "" Then
                Dim ct As New TabelasGeraisService
                ct.SaveRegistoLOG(AnoEconomico, "ASSINALOU FALTA COMO DESCONTADA VENCIMENTO MANUAL", Changes, Nothing, LogUtilizadorIP)
            End If
            'logtracking

        End Sub
        ''' <summary>
        ''' Lists the distinct absence types recorded for staff in a given year, optionally limited
        ''' to one month and one school, split by teacher or non-teacher. Staff with a non-zero
        ''' Deleted flag are excluded. GROUP BY over all selected Falta columns collapses the many
        ''' FaltasFuncionario rows into one row per absence type. Results are ordered by CodME.
        ''' </summary>
        Public Function GetListaFaltasDoMes(Ano As Integer, Mes As Integer, Docente As Boolean, FKEscolaExerce As Integer) As List(Of DTOFaltas)

            Dim lDTO As New List(Of DTOFaltas)
            Dim utils As New GLOBAL_.UtilService

            Dim str As String = ""

            str = "SELECT " & DALPESSOAL.Falta.Columns.Pk_Falta & ",  " & DALPESSOAL.Falta.Columns.Letra & ",  " & DALPESSOAL.Falta.Columns.Descr & ", " & DALPESSOAL.Falta.Columns.CodME & " "
            str &= "FROM " & DALPESSOAL.Tables.Falta & " INNER JOIN "
            str &= DALPESSOAL.Tables.FaltasFuncionario & " ON " & DALPESSOAL.Tables.Falta & "." & DALPESSOAL.Falta.Columns.Pk_Falta & " = " & DALPESSOAL.Tables.FaltasFuncionario & "." & DALPESSOAL.FaltasFuncionario.Columns.Id_Falta & " "
            str &= "INNER JOIN " & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.FaltasFuncionario & "." & DALPESSOAL.FaltasFuncionario.Columns.Id_Funcionario & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
            ' Only the year is required. isnull(...,0) counts staff with a NULL Deleted as not
            ' deleted.
            str &= "WHERE (YEAR(Data_Falta) = @Ano) AND (isnull(" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & ",0) = 0) "

            ' Mes = 0 means the whole year, so the month filter is left out. The @Mes parameter is
            ' still sent but not referenced.
            If Not Mes = 0 Then
                str &= "AND (MONTH(Data_Falta) = @Mes) "
            End If

            ' FKEscolaExerce = 0 means all schools, handled the same way as Mes.
            If Not FKEscolaExerce = 0 Then
                str &= "AND (" & DALPESSOAL.Pessoal.EscolaColumn.QualifiedName & " = @FKEscolaExerce) "
            End If
            ' Docente is stored as 'S' or 'N'. Staff with any other value match neither branch and
            ' never appear.
            If Docente Then
                str &= "AND (" & DALPESSOAL.Pessoal.Columns.Docente & " = 'S') "
            Else
                str &= "AND (" & DALPESSOAL.Pessoal.Columns.Docente & " = 'N') "
            End If


            str &= "GROUP BY  " & DALPESSOAL.Falta.Columns.Pk_Falta & ",  " & DALPESSOAL.Falta.Columns.Letra & ",  " & DALPESSOAL.Falta.Columns.Descr & ",  " & DALPESSOAL.Falta.Columns.CodME & " "
            str &= "ORDER BY  " & DALPESSOAL.Falta.Columns.CodME

            Dim dt As DataTable

            ' Values go in as SQL parameters; only column and table names from the DAL are
            ' concatenated into the text.
            dt = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, str, MilaLia.Core.SQL.Parameter("Ano", Ano), MilaLia.Core.SQL.Parameter("Mes", Mes), MilaLia.Core.SQL.Parameter("FKEscolaExerce", FKEscolaExerce))

            For Each row As DataRow In dt.Rows

                lDTO.Add(New DTOFaltas(row("PK_Falta"),
                                       row("Letra"),
                                       row("Descr"),
                                       row("CodME"),
                                       Nothing))

            Next

            Return lDTO

        End Function
        ''' <summary>
        ''' Same distinct-absence-type query as GetListaFaltasDoMes, but over a date range and for
        ''' all staff and schools. The list is sorted by description instead of CodME.
        ''' </summary>
        Public Function GetListaFaltasEntreDatas(DataInicio As Date, DataFim As Date) As List(Of DTOFaltas)

            Dim lDTO As New List(Of DTOFaltas)
            Dim utils As New GLOBAL_.UtilService

            Dim str As String = ""

            str = "SELECT " & DALPESSOAL.Falta.Columns.Pk_Falta & ",  " & DALPESSOAL.Falta.Columns.Letra & ",  " & DALPESSOAL.Falta.Columns.Descr & ", " & DALPESSOAL.Falta.Columns.CodME & " "
            str &= "FROM " & DALPESSOAL.Tables.Falta & " INNER JOIN "
            str &= DALPESSOAL.Tables.FaltasFuncionario & " ON " & DALPESSOAL.Tables.Falta & "." & DALPESSOAL.Falta.Columns.Pk_Falta & " = " & DALPESSOAL.Tables.FaltasFuncionario & "." & DALPESSOAL.FaltasFuncionario.Columns.Id_Falta & " "
            str &= "INNER JOIN " & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.FaltasFuncionario & "." & DALPESSOAL.FaltasFuncionario.Columns.Id_Funcionario & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
            str &= "WHERE (" & utils.SQLIsBetweenParam(DALPESSOAL.FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") " _
                & " AND (isnull(" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & ",0) = 0) "
            str &= "GROUP BY  " & DALPESSOAL.Falta.Columns.Pk_Falta & ",  " & DALPESSOAL.Falta.Columns.Letra & ",  " & DALPESSOAL.Falta.Columns.Descr & ",  " & DALPESSOAL.Falta.Columns.CodME & " "
            str &= "ORDER BY  " & DALPESSOAL.Falta.Columns.Descr

            Dim dt As DataTable

            ' .Date drops the time parts so the range compares whole days. How the bounds are
            ' treated depends on SQLIsBetweenParam.
            dt = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, str, MilaLia.Core.SQL.Parameter("DataInicio", DataInicio.Date), MilaLia.Core.SQL.Parameter("DataFim", DataFim.Date))

            For Each row As DataRow In dt.Rows

                ' DataRows.Try supplies 0 or empty strings for missing or NULL values, unlike the
                ' direct row access in GetListaFaltasDoMes.
                lDTO.Add(New DTOFaltas(DataRows.Try(row, "PK_Falta", 0),
                                       DataRows.Try(row, "Letra", ""),
                                       DataRows.Try(row, "Descr", ""),
                                       DataRows.Try(row, "CodME", 0),
                                       Nothing))

            Next

            Return lDTO

        End Function

        ''' <summary>
        ''' Returns a new list with the same fixed Falta ids on each call, so callers can modify it
        ''' without affecting later calls.
        ''' </summary>
        Public Function GetListaFaltasFerias() As List(Of Integer)

            Dim lisFaltasFerias As New List(Of Integer)

            lisFaltasFerias.Add(51) '"FENSRE" Férias Não Gozadas em Período Normal de Serviço Docente
            lisFaltasFerias.Add(52) '"FEDRPN" Férias Gozadas em Período Normal de Serviço Docente
            lisFaltasFerias.Add(55) '"FFSRE" Férias Não Gozadas em Período Normal de Serviço Docente Fora do Seu Regime de Faltas
            lisFaltasFerias.Add(56) '"FEPNF" Férias Gozadas em Período Normal de Serviço Docentes Fora do Seu Regime de Faltas
            lisFaltasFerias.Add(94) 'Férias Novo

            Return lisFaltasFerias

        End Function
        ''' <summary>
        ''' Converts a count of time slots into whole days plus the slots still missing to complete
        ''' the last day. A full schedule uses 5 slots per day. Otherwise slots per day are
        ''' HorarioFunc / 5 rounded up. Example: HorarioFunc 18 gives 3.6, which rounds up to 4.
        ''' TotalTempos 10 then gives days = Ceiling(10 / 4) = 3 and remainder 10 mod 4 = 2, so the
        ''' missing slots are 4 - 2 = 2, returning (3, 2). An exact multiple returns 0 missing
        ''' slots.
        ''' </summary>
        Public Function GetConversion_Tempos_Dias_Docente(HorarioCompleto As Boolean, HorarioFunc As Double, TotalTempos As Double) As Tuple(Of Integer, Integer)

            'converter tempos em dias exemplo 38:30 to dias (38,5/7hor/dia=5,5 );(38,5/5hor/dia=7,1 )

            Dim NumHorasDia As Integer = 0
            If HorarioCompleto Then
                NumHorasDia = 5
            Else
                ' Math.Ceiling returns a Double; assigning it to an Integer relies on implicit
                ' conversion.
                NumHorasDia = Math.Ceiling(HorarioFunc / 5)
            End If

            ' A HorarioFunc of 0 gives 0 slots per day. Returning (0, 0) here avoids dividing by
            ' zero below.
            If NumHorasDia = 0 Then
                Return Tuple.Create(Of Integer, Integer)(0, 0)
            End If

            ' Math.Round uses banker's rounding by default, so 2.5 becomes 2 and 3.5 becomes 4.
            Dim NumTempos As Integer = Math.Round(TotalTempos)

            Dim remainder As Integer = 0
            Dim QTempos As Integer = Math.DivRem(NumTempos, NumHorasDia, remainder)

            ' Uses the unrounded TotalTempos. The day count can therefore differ from the rounded
            ' slot count used for the remainder; for example, 8.4 slots at 4 per day gives 3 days
            ' but a remainder of 0.
            Dim NumDiasMes As Integer = Math.Ceiling(TotalTempos / NumHorasDia)
            Dim numTemposMes = 0

            If remainder > 0 Then
                numTemposMes = (NumHorasDia - remainder)
            End If

            Return Tuple.Create(Of Integer, Integer)(NumDiasMes, numTemposMes)

        End Function
        ''' <summary>
        ''' Same slots-per-day rule as above, but returns the plain quotient and remainder of the
        ''' rounded slot count. Example: a full schedule with TotalTempos 12 gives 12 / 5 = 2 days
        ''' and 2 slots left over, so (2, 2). Partial days are not rounded up here.
        ''' </summary>
        Public Function GetConversion_Tempos_Dias_Docente_V2(HorarioCompleto As Boolean, HorarioFunc As Double, TotalTempos As Double) As Tuple(Of Integer, Integer)

            'converter tempos em dias exemplo 38:30 to dias (38,5/7hor/dia=5,5 );(38,5/5hor/dia=7,1 )

            Dim NumHorasDia As Integer = 0
            If HorarioCompleto Then
                NumHorasDia = 5
            Else
                NumHorasDia = Math.Ceiling(HorarioFunc / 5)
            End If

            If NumHorasDia = 0 Then
                Return Tuple.Create(Of Integer, Integer)(0, 0)
            End If

            Dim Remainder As Integer = 0
            Dim NumTempos As Integer = Math.Round(TotalTempos)
            Dim QTempos As Integer = Math.DivRem(NumTempos, NumHorasDia, Remainder)

            Return Tuple.Create(Of Integer, Integer)(QTempos, Remainder)

        End Function
        ''' <summary>
        ''' Converts vacation time slots into days, with the rule chosen by year. From the newest
        ''' cutoff onward, and with a real FKPessoal, the work goes to the V2 method using
        ''' NumHorasHorarioCompleto. HorarioCompleto, HorarioFunc and TotalTempos are then ignored.
        ''' Otherwise the older in-method rules apply, and any remaining slot always counts as a
        ''' whole extra day.
        ''' </summary>
        Public Function GetConversionTemposToDias_Docente_Ferias(HorarioCompleto As Boolean, HorarioFunc As Double, TotalTempos As Double, Ano As Integer, FKPessoal As Integer, NumHorasHorarioCompleto As Integer) As Integer

            '2025: mandaram as variaveis para trás, para corrigir bug nas ferias ao longo de dois meses ou mais
            If Ano >= 2025 AndAlso FKPessoal > 0 Then

                ' FKPessoal must be above 0 to take this path; 0 falls back to the older rules
                ' even for recent years.
                Return GetConversionTemposToDias_Docente_Ferias_V2(Ano, FKPessoal, NumHorasHorarioCompleto)

            Else

                Dim NumHorasDia As Integer = 0
                If HorarioCompleto Then
                    NumHorasDia = 5
                Else
                    ' Before the earliest cutoff, slots per day use Math.Round (banker's rounding)
                    ' rather than Ceiling. HorarioFunc 12 gives 2.4, which is 2 slots per day
                    ' before the cutoff and 3 after it.
                    If Ano < 2019 Then
                        NumHorasDia = Math.Round(HorarioFunc / 5)
                    Else
                        NumHorasDia = Math.Ceiling(HorarioFunc / 5)
                    End If
                End If

                'NUMERO DE HORAS POR DIA

                If Not NumHorasDia = 0 Then
                    ' Before the middle cutoff, the unrounded TotalTempos is divided and rounded
                    ' up. Later years first convert it with CInt, which also rounds half to even.
                    ' With 10.4 slots at 5 per day, the older rule gives Ceiling(2.08) = 3 days,
                    ' while the newer one gives 10 / 5 = 2 remainder 0, so 2 days.
                    If Ano < 2022 Then
                        Return Math.Ceiling(TotalTempos / NumHorasDia)
                    Else
                        Dim Remainder As Integer
                        Dim NumDias As Integer = Math.DivRem(CInt(TotalTempos), NumHorasDia, Remainder)
                        ' Any leftover slot adds a full day. For example, 11 slots at 5 per day
                        ' gives 2 remainder 1, so 3 days.
                        If Remainder > 0 Then
                            NumDias = NumDias + 1
                        End If
                        Return NumDias
                    End If
                Else
                    ' Zero slots per day means HorarioFunc was 0 on a partial schedule. The method
                    ' returns 0 days instead of dividing by zero.
                    Return 0
                End If

            End If

        End Function

    End Class

End Namespace
