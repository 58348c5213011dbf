Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.UtilService
Imports TalroZo.DALDTOsPESSOAL
Imports SubSonic

Namespace Pessoal
Partial Public Class ImpressoesService

#Region "Mapa P085"
    ''' <summary>
    ''' Returns one single-row DataTable per person, ordered by name. A person with no
    ''' PessoalTempoServico row for AnoCivil or the school year is left out, because that join is
    ''' inner. AnoletivoTexto must start with a four-digit year and hold the end year at characters
    ''' 6 to 9, for example "2023/2024".
    ''' </summary>
    Public Function PrintMapa085(ByVal AnoCivil As Integer, ByVal AnoletivoTexto As String, ByVal ListaPKsPessoal As List(Of Integer), MostraTemposFeriasDocentes As Boolean, PreencherFeriasPedidas As Boolean, ByVal EscolaMultimoeda As Boolean) As List(Of DataTable)
        Dim SqlService As New SegurancaSocialService
        Dim UtilService As New UtilService
        ' PessoalService supplies every conversion of tempos, hours and half days into days used
        ' in the loop below, and this one instance is shared by all persons.
        Dim PessoalService As New FaltasService
        Dim ListaReport As New List(Of DataTable)

        ' listaAnosServ holds the two AnoDescricao values read for the current period. For
        ' AnoCivil 2024 and "2023/2024" it holds "2024" and "2023/24", so the service-time rows of
        ' the civil year and of the school year are combined.
        Dim listaAnosServ As New List(Of String)
        Dim listaAnosServDescontos As New List(Of String)

        ' The Integer AnoCivil goes into the String list as its digits, so 2024 becomes "2024",
        ' and it only matches AnoDescricao values stored in that form.
        listaAnosServ.Add(AnoCivil)
        ' "2023/2024" gives "2023/24". The end year is computed as start + 1 and cut to its last
        ' two digits.
        listaAnosServ.Add(Mid(AnoletivoTexto, 1, 4) + "/" + Mid(CInt(Mid(AnoletivoTexto, 1, 4)) + 1, 3, 2))
        ' listaAnosServDescontos is read only by the dsOutros query, which feeds the code 45
        ' fallback taken when no individual code 45 absence fell inside the window.
        listaAnosServDescontos.Add(AnoCivil - 1)
        ' For "2023/2024" and AnoCivil 2024 this gives "2023" and "2022/23". Subtraction binds
        ' tighter than &, so the year is decremented before concatenation.
        listaAnosServDescontos.Add(CInt(Mid(AnoletivoTexto, 1, 4)) - 1 & "/" & Mid(Mid(AnoletivoTexto, 1, 4), 3, 2))

        ' For AnoCivil 2024 this gives 2022 and 2023. Only the two code 2 absence queries use
        ' these years, so a code 2 absence dated in AnoCivil itself is never read.
        Dim listaAnosRegencias As New List(Of Integer)
        listaAnosRegencias.Add(AnoCivil - 2)
        listaAnosRegencias.Add(AnoCivil - 1)

        'Ano civil para faltas de nao docentes
        Dim listaAnosRegenciasND As New List(Of Integer)
        ' For AnoCivil 2024 this gives 2023 and 2024. This covers both the teacher window (the
        ' school year, e.g. September 2023 to August 2024) and the non-teacher window (civil year
        ' 2024) used for code 44.
        listaAnosRegenciasND.Add(AnoCivil - 1)
        listaAnosRegenciasND.Add(AnoCivil)

        'Intervalo para alinea misto
        Dim mistoDataInicio As Date = CDateMinha("01-09-" & Mid(AnoletivoTexto, 1, 4))
        ' The end year is read from characters 6 to 9 rather than computed, so "2023/2024" gives
        ' 31-08-2024. A text without a year at those positions would not give a valid date here.
        Dim mistoDataFim As Date = CDateMinha("31-08-" & Mid(AnoletivoTexto, 6, 4))

        'Intervalo para alinea misto - ano letivo anterior
        Dim mistoAnoSeguinteDataInicio As Date = CDateMinha("01-09-" & CInt(Mid(AnoletivoTexto, 1, 4)) - 1)
        Dim mistoAnoSeguinteDataFim As Date = CDateMinha("31-08-" & Mid(AnoletivoTexto, 1, 4))

        'Intervalo para ano civil
        Dim civilDataInicio As Date = CDateMinha("01-01-" & AnoCivil)
        ' For AnoCivil 2024 the window is 01-01-2024 to 31-12-2024. It is used only for
        ' non-teachers' code 44 absences.
        Dim civilDataFim As Date = CDateMinha("31-12-" & AnoCivil)

        'Intervalo para ano civil - ano anterior
        Dim civilDataInicio_AnoCivilAnterior As Date = CDateMinha("01-01-" & AnoCivil - 1)
        ' For AnoCivil 2024 this is all of 2023. It is used for non-teachers' code 45 and code 2
        ' absences.
        Dim civilDataFim_AnoCivilAnterior As Date = CDateMinha("31-12-" & AnoCivil - 1)


        ' Leave columns are summed and the schedule hours take the maximum over the person's rows
        ' for AnoCivil and the school year.
        Dim dataSetTSeg As DataSet = DB.Select(
            New Aggregate(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, "PK_Pessoal", AggregateFunction.GroupBy),
            New Aggregate(GalmelioDal.DALPESSOAL.Pessoal.NomeColumn, "Nome", AggregateFunction.GroupBy),
            New Aggregate(GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn, "Processo", AggregateFunction.GroupBy),
            New Aggregate(GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn, "Docente", AggregateFunction.GroupBy),
            New Aggregate(CategoriaProfissional.CategoriaColumn, "CategoriaProfissional", AggregateFunction.GroupBy),
            New Aggregate(PessoalTempoServico.FeriasConcedidasColumn, "FeriasConcedidas", AggregateFunction.Sum),
            New Aggregate(PessoalTempoServico.FeriasAcumuladasColumn, "FeriasAcumuladas", AggregateFunction.Sum),
            New Aggregate(PessoalTempoServico.HorarioFonteFinanc111Column, "H111", AggregateFunction.Max),
            New Aggregate(PessoalTempoServico.HorarioFonteFinanc123Column, "H123", AggregateFunction.Max),
            New Aggregate(PessoalTempoServico.HorarioFonteFinanc242Column, "H242", AggregateFunction.Max),
            New Aggregate(PessoalTempoServico.HorarioCompletoColumn, "HCompleto", AggregateFunction.Max),
            New Aggregate(PessoalTempoServico.FeriasFaltasColumn, "FeriasFaltas", AggregateFunction.Sum),
            New Aggregate(PessoalTempoServico.FeriasGozadasColumn, "FeriasGozadas", AggregateFunction.Sum)
        ).From(PessoalTempoServico.Schema).
        InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, PessoalTempoServico.Fk_PessoalColumn).
        LeftOuterJoin(CategoriaProfissional.Pk_CategoriaProfissionalColumn, GalmelioDal.DALPESSOAL.Pessoal.Id_CategoriaColumn).
        Where(GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal).In(ListaPKsPessoal).
        And(PessoalTempoServico.Columns.AnoDescricao).In(listaAnosServ).OrderAsc(GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet

        ' The table starts with no columns and is filled only when EscolaMultimoeda is set. The
        ' per-person lookup on it runs under the same condition, so the empty table is never
        ' queried.
        Dim RecordsDas_FerFal_DescFerias As DataTable = New DataTable
        If EscolaMultimoeda Then
            ' Only whether a person has at least one row here matters; the
            ' FaltasInjustifDescFerias value itself is grouped but never read. The year filter is
            ' the same listaAnosServ as the main query.
            RecordsDas_FerFal_DescFerias = DB.Select(
                New Aggregate(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, "PK_Pessoal", AggregateFunction.GroupBy),
                New Aggregate(PessoalTempoServico.FaltasInjustifDescFeriasColumn, "FaltasInjustifDescFerias", AggregateFunction.GroupBy)
            ).From(PessoalTempoServico.Schema).
             InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, PessoalTempoServico.Fk_PessoalColumn).
             LeftOuterJoin(CategoriaProfissional.Pk_CategoriaProfissionalColumn, GalmelioDal.DALPESSOAL.Pessoal.Id_CategoriaColumn).
             Where(GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal).In(ListaPKsPessoal).
             And(PessoalTempoServico.Columns.AnoDescricao).In(listaAnosServ).
             And(PessoalTempoServico.Columns.FaltasInjustifDescFerias).IsNotEqualTo(0).ExecuteDataSet.Tables(0)
        End If

        ' Code 45 absences cover three civil years. The date windows in the loop decide which rows
        ' count.
        Dim dsDocenteFaltas As DataSet = DB.Select(
            FaltasFuncionario.Columns.Id_Funcionario, FaltasFuncionario.Columns.Data_Falta, FaltasFuncionario.Columns.Tempo, FaltasFuncionario.Columns.MeioDia, FaltasFuncionario.Columns.Horas
        ).From(FaltasFuncionario.Schema).
         Where(FaltasFuncionario.Columns.Id_Funcionario).In(ListaPKsPessoal).
         And(FaltasFuncionario.Columns.AnoCivil).In(New Integer() {AnoCivil - 2, AnoCivil - 1, AnoCivil}.ToList).
         And(FaltasFuncionario.Columns.Id_Falta).IsEqualTo(45).ExecuteDataSet

        ' Despite the variable name, these code 44 rows are read for teachers and non-teachers
        ' alike. The loop decides which rows count by the school-year window for teachers and the
        ' civil-year window for others.
        Dim dsNaoDocenteFaltas As DataSet = DB.Select(
            FaltasFuncionario.Columns.Id_Funcionario, FaltasFuncionario.Columns.Data_Falta, FaltasFuncionario.Columns.Tempo, FaltasFuncionario.Columns.MeioDia, FaltasFuncionario.Columns.Horas
        ).From(FaltasFuncionario.Schema).
         Where(FaltasFuncionario.Columns.Id_Funcionario).In(ListaPKsPessoal).
         And(FaltasFuncionario.Columns.AnoCivil).In(listaAnosRegenciasND).
         And(FaltasFuncionario.Columns.Id_Falta).IsEqualTo(44).ExecuteDataSet


        ' Code 2 absences for the two civil years before AnoCivil. They are read per person only
        ' when no code 2 service-time row exists, and only when this set is chosen over the ND
        ' one.
        Dim dsDocentesRegentesDocente As DataSet = DB.Select(
            FaltasFuncionario.Columns.Id_Funcionario, FaltasFuncionario.Columns.Data_Falta, FaltasFuncionario.Columns.Tempo, FaltasFuncionario.Columns.MeioDia, FaltasFuncionario.Columns.Horas
        ).From(FaltasFuncionario.Schema).
         Where(FaltasFuncionario.Columns.Id_Funcionario).In(ListaPKsPessoal).
         And(FaltasFuncionario.Columns.AnoCivil).In(listaAnosRegencias).
         And(FaltasFuncionario.Columns.Id_Falta).IsEqualTo(2).ExecuteDataSet

        ' These rows are read in place of the previous set only for a person flagged by the
        ' multicurrency FaltasInjustifDescFerias check.
        Dim dsDocentesRegentesND As DataSet = DB.Select(
            FaltasFuncionario.Columns.Id_Funcionario, FaltasFuncionario.Columns.Data_Falta, FaltasFuncionario.Columns.Tempo,
            FaltasFuncionario.Columns.MeioDia, FaltasFuncionario.Columns.Horas
        ).From(FaltasFuncionario.Schema).
            Where(FaltasFuncionario.Columns.Id_Funcionario).In(ListaPKsPessoal).
            And(FaltasFuncionario.Columns.AnoCivil).In(listaAnosRegencias).
            And(FaltasFuncionario.Columns.Id_Falta).In(New Integer() {2}.ToList).ExecuteDataSet

        ' This holds every absence code for the current years. It is filtered later to codes 44
        ' and 2.
        Dim faltasFeriasAnoCivil As DataSet = DB.Select(PessoalTempoServico.Columns.Fk_Pessoal,
                                                        PessoalTempoServicoFalta.Columns.Fk_Falta,
                                                        PessoalTempoServicoFalta.Columns.Dias,
                                                        PessoalTempoServicoFalta.Columns.Tempos
        ).From(PessoalTempoServico.Schema).
            InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, PessoalTempoServico.Fk_PessoalColumn).
            InnerJoin(PessoalTempoServicoFalta.Fk_PessoalTempoServicoColumn, PessoalTempoServico.Pk_PessoalTempoServicoColumn).
            Where(GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal).In(ListaPKsPessoal).
            And(PessoalTempoServico.Columns.AnoDescricao).In(listaAnosServ).
            ExecuteDataSet

        ' Code 45 service-time rows of the previous civil year and the previous school year, e.g.
        ' "2023" and "2022/23" for AnoCivil 2024 and "2023/2024". Their Dias and Tempos are added
        ' only when no individual code 45 absence counted.
        Dim dsOutros As DataSet = DB.Select(PessoalTempoServico.Columns.Fk_Pessoal,
                                                                PessoalTempoServicoFalta.Columns.Fk_Falta,
                                                                PessoalTempoServicoFalta.Columns.Dias,
                                                                PessoalTempoServicoFalta.Columns.Tempos
        ).From(PessoalTempoServico.Schema).
        InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, PessoalTempoServico.Fk_PessoalColumn).
        InnerJoin(PessoalTempoServicoFalta.Fk_PessoalTempoServicoColumn, PessoalTempoServico.Pk_PessoalTempoServicoColumn).
        Where(GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal).In(ListaPKsPessoal).
        And(PessoalTempoServico.Columns.AnoDescricao).In(listaAnosServDescontos).
        And(PessoalTempoServicoFalta.Columns.Fk_Falta).IsEqualTo(45).ExecuteDataSet

        ' jaAddedKeys keeps the report at one table per PK_Pessoal even if the grouped query
        ' returns the same key on more than one row, for example with differing grouped columns.
        Dim jaAddedKeys As New List(Of Integer)
        ' The empty default means the later call never receives Nothing; it is only reached when
        ' PreencherFeriasPedidas is set, in which case the loaded list replaces it.
        Dim ListaPreencherFeriasPedidas As List(Of DTOFeriado) = New List(Of DTOFeriado)
        If PreencherFeriasPedidas Then
            ' The holiday list is loaded once for the year and shared by every person. It stays
            ' empty when not requested.
            ListaPreencherFeriasPedidas = (New TabelasGeraisService).GetListaFeriados(AnoCivil)
        End If

        ' Rows arrive ordered by name, and each is turned into one table in that order, so
        ' ListaReport is ordered by name as well.
        For Each currentRow As DataRow In dataSetTSeg.Tables(0).Rows
            Dim pk_Pessoal = currentRow.Try("PK_Pessoal", 0)

            'Lookup para saber se existe esta pk no datatable principal
            If jaAddedKeys.Contains(pk_Pessoal) Then Continue For

            ' The flag is true only for a multicurrency school where this person has a non-zero
            ' FaltasInjustifDescFerias row. It decides whether the code 2 category is filled from
            ' AnoCivil 2018 on, and which code 2 absence set is read.
            Dim dataTableEscola_RecordsDas_FerFal_DescFerias = False
            If EscolaMultimoeda Then
                dataTableEscola_RecordsDas_FerFal_DescFerias = RecordsDas_FerFal_DescFerias.Select("PK_Pessoal = " & pk_Pessoal & "").Length > 0
            End If

            ' A fresh table per person with sixteen columns. The Rows.Add call further down passes
            ' its values by position, so adding, removing or reordering a column here needs the
            ' same change there.
            Dim dst As DataTable = New DataTable
            dst.Columns.Add("Nome", GetType(String))
            dst.Columns.Add("Processo", GetType(String))
            dst.Columns.Add("Docente", GetType(Boolean))
            dst.Columns.Add("Categoria", GetType(String))
            dst.Columns.Add("FeriasAcumuladas", GetType(Integer))
            dst.Columns.Add("FeriasConcedidas", GetType(Integer))
            dst.Columns.Add("DescAnoSeguinte", GetType(Integer))
            dst.Columns.Add("DescAnoSeguinteTempos", GetType(Double))
            dst.Columns.Add("FeriasDescProprio", GetType(Integer))
            dst.Columns.Add("FeriasDescProprioTempos", GetType(Double))
            dst.Columns.Add("FaltasInjustificadas", GetType(Integer))
            dst.Columns.Add("FaltasInjustificadasTempos", GetType(Double))
            dst.Columns.Add("FeriasGozar", GetType(Integer))
            dst.Columns.Add("FeriasJaGozadas", GetType(Integer))
            dst.Columns.Add("FeriasGozarTempos", GetType(Double))
            dst.Columns.Add("PKPessoal", GetType(Integer))
            dst.AcceptChanges()

            'Controls
            Dim es_docente = False
            ' Three families of counters follow. HorasVerba3 collects code 45,
            ' HorasDescontosFerias code 44 and HorasFeriasAnoAnterior code 2, each as whole days
            ' (DiasRecord), tempos or hours (Record) and half days (MeiosDia).
            ' HorasVerba3_TempoRecord instead holds the schedule sum.
            Dim HorasVerba3_TempoRecord As Double = 0
            Dim HorasVerba3_DiasRecord As Integer = 0
            Dim HorasVerba3_Record As Double = 0

            Dim HorasDescontosFerias_DiasRecord As Integer = 0
            Dim HorasDescontosFerias_Record As Double = 0

            Dim HorasFeriasAnoAnterior_DiasRecord As Integer = 0
            Dim HorasFeriasAnoAnterior_Record As Double = 0

            ' FeriasGozar_Dias becomes granted plus accumulated days minus every deduction, after
            ' tempos, hours and half days have been converted to days by the branches below.
            Dim FeriasGozar_Dias As Integer = 0

            Dim HorasVerba3_MeiosDia As Integer = 0
            Dim HorasDescontosFerias_MeiosDia As Integer = 0
            Dim HorasFeriasAnoAnterior_MeiosDia As Integer = 0

            ' FeriasGozar_Tempos stays zero unless tempos are shown: for teachers from 2015 to
            ' 2024 with MostraTemposFeriasDocentes, or for non-teachers with the same flag.
            Dim FeriasGozar_Tempos As Double = 0

            Dim mapa_current_PessoalNome = currentRow.Try(Of String)("Nome", "")
            ' Processo is read with a numeric fallback but stored in a String column, so a missing
            ' value shows as "0".
            Dim mapa_current_Processo = currentRow.Try("Processo", 0)
            ' Only a trimmed "S" marks a teacher. Null or any other value is treated as
            ' non-teacher.
            If currentRow("Docente") IsNot DBNull.Value Then
                If Trim(currentRow.Try(Of String)("Docente", "")) = "S" Then
                    es_docente = True
                End If
            End If

            ' The category comes through a left join, so a person without one still appears, with
            ' an empty category.
            Dim mapa_current_Categoria = currentRow.Try(Of String)("CategoriaProfissional", "")

            ' These three totals are sums over the person's service-time rows for both the civil
            ' year and the school year, e.g. 11 days in "2024" plus 11 in "2023/24" give 22.
            Dim mapa_current_FeriasConcedidas = currentRow.Try(Of Integer)("FeriasConcedidas", 0)
            Dim mapa_current_FeriasGozadas = currentRow.Try(Of Integer)("FeriasGozadas", 0)
            Dim mapa_current_FeriasFaltas = currentRow.Try(Of Integer)("FeriasFaltas", 0)

            Dim mapa_current_FeriasAcumuladas = currentRow.Try(Of Integer)("FeriasAcumuladas", 0)
            ' The schedule values are maxima over the same rows. Their sum, compared with
            ' HCompleto, yields the completeness flag passed to every teacher tempo conversion.
            Dim dsTS_H111 = currentRow.Try(Of Double)("H111", 0)
            Dim dsTS_H123 = currentRow.Try(Of Double)("H123", 0)
            Dim dsTS_H242 = currentRow.Try(Of Double)("H242", 0)
            Dim dsTS_HCompleto = currentRow.Try(Of Double)("HCompleto", 0)

            'Total das verbas
            HorasVerba3_TempoRecord = dsTS_H111 + dsTS_H123 + dsTS_H242

            'Horario completo equals a soma do mapa dos vários horários
            Dim HorasVerba3_checkIfWasCompleteBeforeIntegralization = (dsTS_HCompleto = HorasVerba3_TempoRecord)

            ' This flag becomes true only for a code 45 absence that passed the date window. It
            ' switches off the service-time fallback below, so out-of-window rows do not suppress
            ' that fallback.
            Dim HorasVerbaRemoved_checkIfUserAnticipatedDescontosFerias As Boolean = False
            If dsDocenteFaltas.Tables(0).Select("ID_Funcionario = " & pk_Pessoal & "").Length <> 0 Then
                Dim dsSQLDataCheckIfUserAnticipatedDescontosFerias As DataRow() = dsDocenteFaltas.Tables(0).Select("ID_Funcionario = " & pk_Pessoal & "")
                For Each faltaRow As DataRow In dsSQLDataCheckIfUserAnticipatedDescontosFerias
                    ' A null Data_Falta becomes 1 January 1900, which falls before any window
                    ' built from a later year, so such a row is skipped. The Date property drops
                    ' any time of day so the comparison is by calendar day.
                    Dim tempRowData_Data_Falta As Date = faltaRow.Try(Of Date)("Data_Falta", New Date(1900, 1, 1)).Date
                    If es_docente Then
                        'Is docente
                        If tempRowData_Data_Falta < mistoAnoSeguinteDataInicio Or tempRowData_Data_Falta > mistoAnoSeguinteDataFim Then Continue For
                        ' A teacher's absence with Tempo above zero adds tempos. A zero or null
                        ' Tempo counts as one whole day. Teacher rows never add half days.
                        If Not faltaRow("Tempo") Is DBNull.Value Then
                            ' For example, an absence with Tempo 3 adds 3 tempos to
                            ' HorasVerba3_Record, while one with Tempo 0 adds one whole day to
                            ' HorasVerba3_DiasRecord.
                            If CInt(faltaRow("Tempo")) > 0 Then
                                HorasVerba3_Record += faltaRow.Try(Of Integer)("Tempo", 0)
                            Else
                                HorasVerba3_DiasRecord += 1
                            End If
                        Else
                            HorasVerba3_DiasRecord += 1
                        End If
                        HorasVerbaRemoved_checkIfUserAnticipatedDescontosFerias = True
                    Else
                        'Not Docente
                        If tempRowData_Data_Falta < civilDataInicio_AnoCivilAnterior Or tempRowData_Data_Falta > civilDataFim_AnoCivilAnterior Then Continue For
                        ' Horas above zero is taken as hours. Otherwise a true MeioDia counts as a
                        ' half day, and anything else, including nulls, counts as one whole day.
                        If Not faltaRow("Horas") Is DBNull.Value Then
                            ' CInt rounds half to even, so an Horas value of 0.5 or less fails
                            ' this test, and the row is then classified by MeioDia as a half day
                            ' or a whole day.
                            If CInt(faltaRow("Horas")) > 0 Then
                                HorasVerba3_Record += faltaRow.Try(Of Integer)("Horas", 0)
                            Else
                                If Not faltaRow("MeioDia") Is DBNull.Value Then
                                    If CBool(faltaRow("MeioDia")) Then
                                        HorasVerba3_MeiosDia += 1
                                    Else
                                        HorasVerba3_DiasRecord += 1
                                    End If
                                Else
                                    HorasVerba3_DiasRecord += 1
                                End If
                            End If
                        Else
                            ' This MeioDia test repeats the one in the zero-hours branch, so a
                            ' null Horas and an Horas of zero are classified alike.
                            If Not faltaRow("MeioDia") Is DBNull.Value Then
                                If CBool(faltaRow("MeioDia")) Then
                                    HorasVerba3_MeiosDia += 1
                                Else
                                    HorasVerba3_DiasRecord += 1
                                End If
                            Else
                                HorasVerba3_DiasRecord += 1
                            End If
                        End If
                        HorasVerbaRemoved_checkIfUserAnticipatedDescontosFerias = True
                    End If
                Next
            End If

            ' This fallback runs only when no individual code 45 absence fell inside its date
            ' window. The individual absences and the service-time code 45 totals of the previous
            ' years are used either-or, never added together.
            If HorasVerbaRemoved_checkIfUserAnticipatedDescontosFerias = False Then
                ' Each matching row adds its Tempos to HorasVerba3_Record and its Dias to
                ' HorasVerba3_DiasRecord. Two rows with Dias 2 and Dias 1 therefore give 3 days,
                ' no matter how the individual absences were dated.
                Dim dtFeriasAnoCivil = dsOutros.Tables(0).Select("FK_Pessoal = " & pk_Pessoal & " AND FK_Falta = 45")
                For Each ferias In dtFeriasAnoCivil
                    HorasVerba3_Record += ferias.Try(Of Integer)("Tempos", 0)
                    HorasVerba3_DiasRecord += ferias.Try(Of Integer)("Dias", 0)
                Next
            End If

            ' Code 44 service-time rows for the current years, when present, replace the
            ' individual code 44 absences entirely.
            If faltasFeriasAnoCivil.Tables(0).Select("FK_Pessoal = " & pk_Pessoal & " AND FK_Falta = 44").Length > 0 Then
                ' Each row adds its Tempos to the tempos total and its Dias to the day total. Rows
                ' with Dias 2 and Tempos 3 give 2 days and 3 tempos, and no half days are possible
                ' from this source.
                Dim MyDataset_Determine_Anticipated_PastDayFalta_Select_DescontosAnoSeguinte As DataRow() = faltasFeriasAnoCivil.Tables(0).Select("FK_Pessoal = " & pk_Pessoal & " AND FK_Falta = 44")
                For Each ferias In MyDataset_Determine_Anticipated_PastDayFalta_Select_DescontosAnoSeguinte
                    Dim FeriasDesconto As Double = ferias.Try(Of Double)("Tempos", 0)
                    Dim FeriasDescontoDias As Integer = ferias.Try(Of Integer)("Dias", 0)
                    HorasDescontosFerias_Record += FeriasDesconto
                    HorasDescontosFerias_DiasRecord += FeriasDescontoDias
                Next
            Else
                ' A teacher's row counts when dated within the current school year, e.g.
                ' 01-09-2023 to 31-08-2024. A non-teacher's row counts when dated in AnoCivil. The
                ' Tempo, Horas and MeioDia rules match the code 45 block.
                Dim MyDataset_Determine_Anticipated_PastDayFalta_Select_DescontosAnoSeguinte_ND As DataRow() = dsNaoDocenteFaltas.Tables(0).Select("ID_Funcionario = " & pk_Pessoal & "")
                For Each faltaRow As DataRow In MyDataset_Determine_Anticipated_PastDayFalta_Select_DescontosAnoSeguinte_ND
                    Dim tempRowData_Data_Falta As Date = faltaRow.Try(Of Date)("Data_Falta", New Date(1900, 1, 1)).Date
                    If es_docente Then
                        'Is docente
                        If tempRowData_Data_Falta < mistoDataInicio Or tempRowData_Data_Falta > mistoDataFim Then Continue For
                        If Not faltaRow("Tempo") Is DBNull.Value Then
                            If CInt(faltaRow("Tempo")) > 0 Then
                                HorasDescontosFerias_Record += faltaRow.Try(Of Double)("Tempo", 0)
                            Else
                                HorasDescontosFerias_DiasRecord += 1
                            End If
                        Else
                            HorasDescontosFerias_DiasRecord += 1
                        End If
                    Else
                        'Not docente
                        If tempRowData_Data_Falta < civilDataInicio Or tempRowData_Data_Falta > civilDataFim Then Continue For
                        If Not faltaRow("Horas") Is DBNull.Value Then
                            If CInt(faltaRow("Horas")) > 0 Then
                                HorasDescontosFerias_Record += faltaRow.Try(Of Double)("Horas", 0)
                            Else
                                If Not faltaRow("MeioDia") Is DBNull.Value Then
                                    If CBool(faltaRow("MeioDia")) Then
                                        HorasDescontosFerias_MeiosDia += 1
                                    Else
                                        HorasDescontosFerias_DiasRecord += 1
                                    End If
                                Else
                                    HorasDescontosFerias_DiasRecord += 1
                                End If
                            End If
                        Else
                            If Not faltaRow("MeioDia") Is DBNull.Value Then
                                If CBool(faltaRow("MeioDia")) Then
                                    HorasDescontosFerias_MeiosDia += 1
                                Else
                                    HorasDescontosFerias_DiasRecord += 1
                                End If
                            Else
                                HorasDescontosFerias_DiasRecord += 1
                            End If
                        End If
                    End If
                Next
            End If

            ' The code 2 category is only filled before 2018, or for a multicurrency school where
            ' this person has a non-zero FaltasInjustifDescFerias record. Otherwise its columns
            ' stay at zero.
            If AnoCivil < 2018 OrElse (dataTableEscola_RecordsDas_FerFal_DescFerias) Then
                ' filtroFaltas is placed inside a DataTable.Select IN expression, so it must stay
                ' a parenthesised list of numeric codes, such as "(2)".
                Dim filtroFaltas As String = "(2)"
                ' As with code 44, code 2 service-time rows of the current years, when present,
                ' replace the individual code 2 absences, and the two sources are never added
                ' together.
                If faltasFeriasAnoCivil.Tables(0).Select("FK_Pessoal = " & pk_Pessoal & " AND FK_Falta IN " & filtroFaltas & "").Length > 0 Then
                    Dim MyDataset_Determine_Early_Granted_Falta As DataRow() = faltasFeriasAnoCivil.Tables(0).Select("FK_Pessoal = " & pk_Pessoal & " AND FK_Falta IN " & filtroFaltas & "")
                    For Each ferias In MyDataset_Determine_Early_Granted_Falta
                        Dim FeriasDesconto As Integer = ferias.Try(Of Integer)("Tempos", 0)
                        Dim FeriasDescontDias As Integer = ferias.Try(Of Integer)("Dias", 0)

                        HorasFeriasAnoAnterior_Record += FeriasDesconto
                        HorasFeriasAnoAnterior_DiasRecord += FeriasDescontDias
                    Next
                Else
                    Dim dsUpdate As DataRow()
                    ' For a multicurrency school with such a record the rows come from
                    ' dsDocentesRegentesND, otherwise from dsDocentesRegentesDocente. Both select
                    ' code 2 for the same two previous civil years.
                    If dataTableEscola_RecordsDas_FerFal_DescFerias Then
                        dsUpdate = dsDocentesRegentesND.Tables(0).Select("ID_Funcionario = " & pk_Pessoal & "")
                    Else
                        dsUpdate = dsDocentesRegentesDocente.Tables(0).Select("ID_Funcionario = " & pk_Pessoal & "")
                    End If

                    For Each faltaRow As DataRow In dsUpdate
                        ' The windows here match code 45: the previous school year for teachers
                        ' and the previous civil year for others, both lying inside the two civil
                        ' years that the code 2 queries load.
                        Dim tempRowData_Data_Falta As Date = faltaRow.Try(Of Date)("Data_Falta", New Date(1900, 1, 1)).Date
                        If es_docente Then
                            'Is docente
                            If tempRowData_Data_Falta < mistoAnoSeguinteDataInicio Or tempRowData_Data_Falta > mistoAnoSeguinteDataFim Then Continue For
                            If Not faltaRow("Tempo") Is DBNull.Value Then
                                If CInt(faltaRow("Tempo")) > 0 Then
                                    HorasFeriasAnoAnterior_Record += faltaRow.Try(Of Integer)("Tempo", 0)
                                Else
                                    HorasFeriasAnoAnterior_DiasRecord += 1
                                End If
                            Else
                                HorasFeriasAnoAnterior_DiasRecord += 1
                            End If
                        Else
                            'Not docente
                            If tempRowData_Data_Falta < civilDataInicio_AnoCivilAnterior Or tempRowData_Data_Falta > civilDataFim_AnoCivilAnterior Then Continue For
                            If Not faltaRow("Horas") Is DBNull.Value Then
                                If CInt(faltaRow("Horas")) > 0 Then
                                    HorasFeriasAnoAnterior_Record += faltaRow.Try(Of Integer)("Horas", 0)
                                Else
                                    If Not faltaRow("MeioDia") Is DBNull.Value Then
                                        If CBool(faltaRow("MeioDia")) Then
                                            HorasFeriasAnoAnterior_MeiosDia += 1
                                        Else
                                            HorasFeriasAnoAnterior_DiasRecord += 1
                                        End If
                                    Else
                                        HorasFeriasAnoAnterior_DiasRecord += 1
                                    End If
                                End If
                            Else
                                If Not faltaRow("MeioDia") Is DBNull.Value Then
                                    If CBool(faltaRow("MeioDia")) Then
                                        HorasFeriasAnoAnterior_MeiosDia += 1
                                    Else
                                        HorasFeriasAnoAnterior_DiasRecord += 1
                                    End If
                                Else
                                    HorasFeriasAnoAnterior_DiasRecord += 1
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            ' When no code 45, 44 or 2 absence was found in any source, the summed FeriasFaltas of
            ' the service-time rows is used as the own-year deduction in days. This is the only
            ' place that total is read.
            If HorasVerba3_DiasRecord + HorasVerba3_Record + HorasVerba3_MeiosDia + HorasDescontosFerias_DiasRecord + HorasDescontosFerias_MeiosDia + HorasDescontosFerias_Record + HorasFeriasAnoAnterior_DiasRecord + HorasFeriasAnoAnterior_Record + HorasFeriasAnoAnterior_MeiosDia = 0 Then
                ' For example, with every counter at zero and FeriasFaltas 3, FeriasDescProprio
                ' shows 3 and FeriasGozar is reduced by 3. A zero total leaves everything
                ' unchanged.
                If mapa_current_FeriasFaltas <> 0 Then HorasDescontosFerias_DiasRecord = mapa_current_FeriasFaltas
            End If

            'Dias de férias por gozar
            FeriasGozar_Dias = mapa_current_FeriasConcedidas + mapa_current_FeriasAcumuladas - (HorasVerba3_DiasRecord + HorasDescontosFerias_DiasRecord + HorasFeriasAnoAnterior_DiasRecord)

            ' At this point FeriasGozar_Dias counts whole days only. For example, 22 granted plus
            ' 3 accumulated minus 2, 1 and 0 whole days gives 22; the branches below then subtract
            ' converted tempos or hours and the days already taken.
            If es_docente Then
                ' While true, the per-category tempo display conversion runs; only the 2025 branch
                ' sets it false.
                Dim DeChange_Ferias_Desc_For_TrueValue_ForEdu As Boolean = True
                Dim HorasFeriasAnoAnterior_toDias As Tuple(Of Integer, Integer)
                ' From 2025 a single conversion by year, person and complete schedule replaces the
                ' tempo-based ones. The flag turns off the per-category tempo display conversion
                ' below.
                If AnoCivil >= 2025 Then
                    ' This conversion receives no tempo totals, only the year, the person and the
                    ' complete schedule cut to an Integer, so FeriasGozar_Tempos stays zero from
                    ' 2025.
                    FeriasGozar_Dias -= PessoalService.GetConversionTemposToDias_Docente_Ferias_V2(AnoCivil, pk_Pessoal, CInt(dsTS_HCompleto))
                    DeChange_Ferias_Desc_For_TrueValue_ForEdu = False
                ElseIf AnoCivil >= 2015 AndAlso MostraTemposFeriasDocentes Then
                    Dim HorasTempo_Docente As Tuple(Of Integer, Integer) = PessoalService.GetConversion_Tempos_Dias_Docente(HorasVerba3_checkIfWasCompleteBeforeIntegralization, HorasVerba3_TempoRecord, HorasVerba3_Record + HorasDescontosFerias_Record + HorasFeriasAnoAnterior_Record)
                    FeriasGozar_Dias -= HorasTempo_Docente.Item1
                    FeriasGozar_Tempos = HorasTempo_Docente.Item2
                Else
                    ' Before 2015, or from 2015 to 2024 without tempo display, the combined tempos
                    ' are converted to days only, so no tempo remainder is shown.
                    Dim HorasVerba3_Dias_dasDescontoFerias_From_TempoSeg_TempoFerias_PesssoalTempoServico As Integer = PessoalService.GetConversionTemposToDias_Docente_Ferias(HorasVerba3_checkIfWasCompleteBeforeIntegralization, HorasVerba3_TempoRecord, HorasVerba3_Record + HorasDescontosFerias_Record + HorasFeriasAnoAnterior_Record, AnoCivil, pk_Pessoal, CInt(dsTS_HCompleto))
                    FeriasGozar_Dias -= HorasVerba3_Dias_dasDescontoFerias_From_TempoSeg_TempoFerias_PesssoalTempoServico
                End If

                'Gozadas
                FeriasGozar_Dias -= mapa_current_FeriasGozadas

                ' These conversions only fill the per-category display columns. FeriasGozar_Dias
                ' was already reduced above, so adding days here does not deduct them twice. Item2
                ' replaces the raw tempos with the remainder left after whole days. From 2025 this
                ' step is skipped, but the previous-year conversion below still runs.
                If DeChange_Ferias_Desc_For_TrueValue_ForEdu = True Then
                    ' Each category's tempos are converted separately with the same schedule sum
                    ' and completeness flag used for the deduction, so the display columns can be
                    ' read as days plus leftover tempos.
                    Dim HorasTempoRecordFerias_toDias As Tuple(Of Integer, Integer) = PessoalService.GetConversion_Tempos_Dias_Docente_V2(HorasVerba3_checkIfWasCompleteBeforeIntegralization, HorasVerba3_TempoRecord, HorasVerba3_Record)
                    Dim HorasTempoDescontosFerias_toDias As Tuple(Of Integer, Integer) = PessoalService.GetConversion_Tempos_Dias_Docente_V2(HorasVerba3_checkIfWasCompleteBeforeIntegralization, HorasVerba3_TempoRecord, HorasDescontosFerias_Record)

                    HorasVerba3_DiasRecord += HorasTempoRecordFerias_toDias.Item1
                    HorasDescontosFerias_DiasRecord += HorasTempoDescontosFerias_toDias.Item1
                    HorasVerba3_Record = HorasTempoRecordFerias_toDias.Item2
                    HorasDescontosFerias_Record = HorasTempoDescontosFerias_toDias.Item2
                End If

                ' Previous-year tempos are converted for display in every teacher case, including
                ' from 2025.
                HorasFeriasAnoAnterior_toDias = PessoalService.GetConversion_Tempos_Dias_Docente_V2(HorasVerba3_checkIfWasCompleteBeforeIntegralization, HorasVerba3_TempoRecord, HorasFeriasAnoAnterior_Record)
                ' If the conversion returns 1 and 2, the FaltasInjustificadas column gains one day
                ' and FaltasInjustificadasTempos shows 2.
                HorasFeriasAnoAnterior_DiasRecord += HorasFeriasAnoAnterior_toDias.Item1
                HorasFeriasAnoAnterior_Record = HorasFeriasAnoAnterior_toDias.Item2

            Else
                ' Days already taken are subtracted first for non-teachers. The order of these
                ' subtractions does not change the result.
                FeriasGozar_Dias -= mapa_current_FeriasGozadas

                ' This variable is assigned only after the half-day conversion below, from the
                ' hour totals, which by then may include half-day leftovers.
                Dim HorasVerba3_Dias_Horas_NaoDocente As Integer
                ' The same flag that selects tempo display for teachers also decides here whether
                ' half-day leftovers are carried into the hour totals.
                If MostraTemposFeriasDocentes Then
                    ' For each category, Item1 days are deducted and added to its day column, and
                    ' Item2 is added to its hour total. The leftover of the half days is therefore
                    ' converted again by the combined hour conversion below.
                    Dim HorasVerba3_MeiosDias_NaoDocente As Tuple(Of Integer, Double) = PessoalService.GetConversionMeiosDias_ToDias_NaoDocente(HorasVerba3_MeiosDia, AnoCivil)
                    Dim HorasDescontosFerias_MeiosDias_NaoDocente As Tuple(Of Integer, Double) = PessoalService.GetConversionMeiosDias_ToDias_NaoDocente(HorasDescontosFerias_MeiosDia, AnoCivil)
                    Dim HorasFeriasAnoAnterior_MeiosDias_NaoDocente As Tuple(Of Integer, Double) = PessoalService.GetConversionMeiosDias_ToDias_NaoDocente(HorasFeriasAnoAnterior_MeiosDia, AnoCivil)
                    FeriasGozar_Dias -= (HorasVerba3_MeiosDias_NaoDocente.Item1 + HorasDescontosFerias_MeiosDias_NaoDocente.Item1 + HorasFeriasAnoAnterior_MeiosDias_NaoDocente.Item1)
                    HorasVerba3_DiasRecord += HorasVerba3_MeiosDias_NaoDocente.Item1
                    HorasDescontosFerias_DiasRecord += HorasDescontosFerias_MeiosDias_NaoDocente.Item1
                    HorasFeriasAnoAnterior_DiasRecord += HorasFeriasAnoAnterior_MeiosDias_NaoDocente.Item1
                    HorasVerba3_Record += HorasVerba3_MeiosDias_NaoDocente.Item2
                    HorasDescontosFerias_Record += HorasDescontosFerias_MeiosDias_NaoDocente.Item2
                    HorasFeriasAnoAnterior_Record += HorasFeriasAnoAnterior_MeiosDias_NaoDocente.Item2
                Else
                    ' Without tempos shown, the half days are converted once in total for the
                    ' deduction and separately per category for the display columns.
                    Dim HorasHVerbaMeiosDia_toDays_Remove As Integer = PessoalService.GetConversionMeiosDiasToDias_NaoDocente(HorasVerba3_MeiosDia + HorasDescontosFerias_MeiosDia + HorasFeriasAnoAnterior_MeiosDia)
                    FeriasGozar_Dias -= HorasHVerbaMeiosDia_toDays_Remove
                    HorasVerba3_DiasRecord += PessoalService.GetConversionMeiosDiasToDias_NaoDocente(HorasVerba3_MeiosDia)
                    HorasDescontosFerias_DiasRecord += PessoalService.GetConversionMeiosDiasToDias_NaoDocente(HorasDescontosFerias_MeiosDia)
                    HorasFeriasAnoAnterior_DiasRecord += PessoalService.GetConversionMeiosDiasToDias_NaoDocente(HorasFeriasAnoAnterior_MeiosDia)
                End If

                ' The hours of all three categories are converted together and deducted once. The
                ' per-category figures below are for display only.
                HorasVerba3_Dias_Horas_NaoDocente = PessoalService.GetConversionHorasToDias_NaoDocente(HorasVerba3_Record + HorasDescontosFerias_Record + HorasFeriasAnoAnterior_Record, AnoCivil)
                FeriasGozar_Dias -= HorasVerba3_Dias_Horas_NaoDocente
                ' With tempos shown, only the leftover hours go into FeriasGozar_Tempos. The
                ' per-category day counts are not increased, and the hour columns keep the full
                ' hour totals.
                If MostraTemposFeriasDocentes Then
                    Dim HorasVerba3_Horas_NaoDocente_verba3 As Tuple(Of Integer, Double) = PessoalService.GetConversionHorasToDias_NaoDocente_V2(HorasVerba3_Record, AnoCivil)
                    Dim HorasVerba3_Horas_NaoDocente_anterior As Tuple(Of Integer, Double) = PessoalService.GetConversionHorasToDias_NaoDocente_V2(HorasDescontosFerias_Record, AnoCivil)
                    Dim HorasVerba3_Horas_NaoDocente_currentYearFerias As Tuple(Of Integer, Double) = PessoalService.GetConversionHorasToDias_NaoDocente_V2(HorasFeriasAnoAnterior_Record, AnoCivil)

                    ' FeriasGozar_Tempos is still zero for non-teachers, so this sets it to the
                    ' leftover hours of the combined total.
                    FeriasGozar_Tempos += PessoalService.GetConversionHorasToDias_NaoDocente_V2(HorasVerba3_Record + HorasDescontosFerias_Record + HorasFeriasAnoAnterior_Record, AnoCivil).Item2
                Else
                    ' These day increments are for display only; the hour columns still show the
                    ' full hour totals next to them.
                    HorasVerba3_DiasRecord += PessoalService.GetConversionHorasToDias_NaoDocente(HorasVerba3_Record, AnoCivil)
                    HorasDescontosFerias_DiasRecord += PessoalService.GetConversionHorasToDias_NaoDocente(HorasDescontosFerias_Record, AnoCivil)
                    HorasFeriasAnoAnterior_DiasRecord += PessoalService.GetConversionHorasToDias_NaoDocente(HorasFeriasAnoAnterior_Record, AnoCivil)
                End If

            End If

            ' The values must follow the column order added above. The code 45 figures go to
            ' DescAnoSeguinte, code 44 to FeriasDescProprio, and code 2 to FaltasInjustificadas.
            dst.Rows.Add(mapa_current_PessoalNome, mapa_current_Processo, es_docente,
                         mapa_current_Categoria,
                         mapa_current_FeriasAcumuladas, mapa_current_FeriasConcedidas,
                         HorasVerba3_DiasRecord, HorasVerba3_Record,
                         HorasDescontosFerias_DiasRecord, HorasDescontosFerias_Record,
                         HorasFeriasAnoAnterior_DiasRecord, HorasFeriasAnoAnterior_Record,
                         FeriasGozar_Dias, mapa_current_FeriasGozadas, FeriasGozar_Tempos, pk_Pessoal)
            'Preenche as férias marcadas
            If (PreencherFeriasPedidas) Then

                ' A new ImpressoesServiceNew2 is created for each person, and the holiday list
                ' loaded before the loop is passed to it unchanged.
                Dim serviceNew As ImpressoesServiceNew2 = New ImpressoesServiceNew2
                ' Requested holidays are written into dst after its row exists.
                serviceNew.GetFeriasMarcadas_P085(dst, pk_Pessoal, AnoCivil, ListaPreencherFeriasPedidas)

            End If

            ' The table is added even if every deduction is zero, so each person from the main
            ' query appears exactly once.
            ListaReport.Add(dst)
            ' The key is recorded only after the table is added, so repeated rows for the same
            ' person are skipped.
            jaAddedKeys.Add(pk_Pessoal)
        Next

        ' When ListaPKsPessoal is empty or no person has service-time rows for the two years, the
        ' returned list is empty.
        Return ListaReport
    End Function

#End Region

End Class
End Namespace
