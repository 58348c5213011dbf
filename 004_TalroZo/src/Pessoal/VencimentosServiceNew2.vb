Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Imports MilaLia.Auxilio

Namespace Pessoal

''' <summary>
''' Holds no fields, so one instance can be reused freely; each method creates its own helper
''' services and runs its own queries against the BdItem.Gescom database through SQL.Q.
''' </summary>
Public Class VencimentosServiceNew2


#Region "Retroativos Alteração Pós Remuneratória"

    ''' <summary>
    ''' Returns the distinct years, in ascending order, for which this school and person already
    ''' have salary rows strictly before AnoVenc; an empty list means nothing earlier was processed.
    ''' </summary>
    Public Function GetAnosVencimentosProcessados(IDEscola As Integer, FKPessoal As Integer, AnoVenc As Integer) As List(Of Integer)
        Dim Lista As New List(Of Integer)
        ' DISTINCT removes the repeats caused by several months per year, and the strict "<" keeps
        ' AnoVenc itself out of the result.
        Dim sSQL As String = "SELECT DISTINCT " & Vencimento.AnoColumn.QualifiedName & " "
        sSQL &= "FROM " & Tables.Vencimento & " "
        sSQL &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) AND (" & Vencimento.AnoColumn.QualifiedName & " < @AnoVenc) "
        sSQL &= "ORDER BY " & Vencimento.AnoColumn.QualifiedName & " "

        ' Every filter value goes in as a typed parameter, so only column and table names are
        ' concatenated into the statement text.
        Dim dt As DataTable = SQL.Q(BdItem.Gescom, sSQL, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Integer)("AnoVenc", AnoVenc))
        ' ColumnAsList reads the result column named "Ano", which is what the selected qualified
        ' Ano column comes back as; for rows in 2022, 2023 and 2024 with AnoVenc 2025 the result
        ' is {2022, 2023, 2024}. It replaces the empty list created at the declaration.
        Lista = dt.ColumnAsList(Of Integer)("Ano")

        Return Lista
    End Function

    ''' <summary>
    ''' Returns, for one school, person and year, each processed ordinary month mapped to its
    ''' display name, in month order, for example {3: name of March, 4: name of April}.
    ''' </summary>
    Public Function GetMesesVencimentosProcessadosDoAno(IDEscola As Integer, FKPessoal As Integer, Ano As Integer) As Dictionary(Of Integer, String)
        Dim Lista As New Dictionary(Of Integer, String)
        Dim sSQL As String = "SELECT DISTINCT " & Vencimento.MesColumn.QualifiedName & " "
        sSQL &= "FROM " & Tables.Vencimento & " "
        sSQL &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) "
        ' The "Mes <= 12" filter drops month numbers above 12, which elsewhere in this class stand
        ' for additional months tied to an ordinary one (see the merge step of
        ' GetValoresRetroAlteracaoPosRemun_RubricaPrincipal and the month list in
        ' GetIDAbono_AltPosRemun).
        sSQL &= "AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " <= 12) "
        sSQL &= "ORDER BY " & Vencimento.MesColumn.QualifiedName & " "

        Dim dt As DataTable = SQL.Q(BdItem.Gescom, sSQL, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Integer)("Ano", Ano))

        ' Dictionary.Add throws on a repeated key; the DISTINCT in the query is what keeps each
        ' month number unique here.
        For Each dr As DataRow In dt.Rows
            ' A missing or unreadable value falls back to 0, which would then be added as key 0.
            Dim Mes As Integer = Data.DataRows.Try(dr, "Mes", 0)
            Dim NomeMes As String = (New UtilVencimentosService).DaNomeMesVencimento(Mes, False, False)
            Lista.Add(Mes, NomeMes)
        Next

        Return Lista
    End Function

    ''' <summary>
    ''' Builds one DTO per processed month holding the salary received, the salary due at the new
    ''' index and their difference. With FKVencimentoBase 0 the values are computed from the
    ''' processed salaries; otherwise they are reloaded from the AA table when RubricaPrincipalAA is
    ''' set, or from the post-remuneration table filtered by AnosAnteriores. In all three cases
    ''' additional months are then folded into their ordinary month before the list is returned.
    ''' </summary>
    Public Function GetValoresRetroAlteracaoPosRemun_RubricaPrincipal(FKVencimentoBase As Integer, IDEscola As Integer, FKPessoal As Integer, AnoInicio As Integer, MesInicio As Integer, MesFim As Integer, AnoVencimento As Integer, IndiceAtual As Integer, VencimentoBase As Double, AnosAnteriores As Boolean, MesVencAtual As Integer, RubricaPrincipalAA As Boolean, DescontaSS As Boolean, ValorFixoJaAplicado As Double, Docente As Boolean) As List(Of DTOVencBaseRetroativoAltPosRemun)
        Dim Lista As New List(Of DTOVencBaseRetroativoAltPosRemun)

        ' A zero key means no saved record exists yet, so the months are recalculated from the
        ' salary, absence, CGA and social-security tables.
        If FKVencimentoBase = 0 Then
            'Obter os lançamentos dos vencimentos já efetuados
            Dim ListaMeses As New List(Of String)
            ' Builds "year & month" keys for the first year, plus the same month prefixed with "2"
            ' and "3"; for AnoInicio 2024 and months 3 to 4 this yields "20243", "202423",
            ' "202433", "20244", "202424", "202434". The prefixed forms match additional-month
            ' numbers such as 23 stored in the Mes column.
            For Mes As Integer = MesInicio To MesFim
                ListaMeses.Add(AnoInicio & Mes)
                ListaMeses.Add(AnoInicio & "2" & Mes)
                ListaMeses.Add(AnoInicio & "3" & Mes)
            Next
            ' Every year strictly between AnoInicio and AnoVencimento contributes all twelve
            ' months with both prefixes; when AnoVencimento is AnoInicio or AnoInicio + 1 this
            ' loop does not run.
            For Ano As Integer = (AnoInicio + 1) To (AnoVencimento - 1)
                For Mes As Integer = 1 To 12
                    ListaMeses.Add(Ano & Mes)
                    ListaMeses.Add(Ano & "2" & Mes)
                    ListaMeses.Add(Ano & "3" & Mes)
                Next
            Next
            ' For earlier-year runs, the current year's months before MesVencAtual are added too;
            ' Contains avoids repeated keys when AnoInicio equals AnoVencimento and the first loop
            ' already produced them. With MesVencAtual 1 nothing is added.
            If AnosAnteriores Then
                For Mes As Integer = 1 To MesVencAtual - 1
                    Dim SAnoMesVenc As String = AnoVencimento & Mes
                    If Not ListaMeses.Contains(SAnoMesVenc) Then ListaMeses.Add(SAnoMesVenc)
                    SAnoMesVenc = AnoVencimento & "2" & Mes
                    If Not ListaMeses.Contains(SAnoMesVenc) Then ListaMeses.Add(SAnoMesVenc)
                    SAnoMesVenc = AnoVencimento & "3" & Mes
                    If Not ListaMeses.Contains(SAnoMesVenc) Then ListaMeses.Add(SAnoMesVenc)
                Next
            End If

            ' Groups by year, month, index and base salary, so a month paid at two different
            ' indices yields two rows, while several salary rows with the same index and base
            ' collapse into one carrying the smallest primary key as FKVencimento and the largest
            ' full and weekly schedules as HC and HS.
            Dim sSQL As String = "SELECT " & Vencimento.AnoColumn.QualifiedName & ", " & Vencimento.MesColumn.QualifiedName & ", " & Vencimento.IndiceColumn.QualifiedName & ", "
            sSQL &= Vencimento.VencimentoBaseColumn.QualifiedName & ", MIN(" & Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS FKVencimento, "
            sSQL &= " MAX(" & Vencimento.HorarioCompletoColumn.QualifiedName & ") AS HC, MAX(" & Vencimento.HorarioSemanalColumn.QualifiedName & ") AS HS "
            sSQL &= "FROM " & Tables.Vencimento & " "
            sSQL &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) "
            sSQL &= "GROUP BY " & Vencimento.AnoColumn.QualifiedName & ", " & Vencimento.MesColumn.QualifiedName & ", " & Vencimento.IndiceColumn.QualifiedName & ", " & Vencimento.VencimentoBaseColumn.QualifiedName & " "
            ' The HAVING clause rebuilds the same "year + month" text from the grouped columns and
            ' keeps only the keys listed above, which is how the month window and the
            ' additional-month prefixes take effect.
            sSQL &= "HAVING (CAST(" & Vencimento.AnoColumn.QualifiedName & " AS varchar(10)) + CAST(" & Vencimento.MesColumn.QualifiedName & " AS varchar(10))) IN " & Global_.UtilService.BuildIN(ListaMeses) & " "
            sSQL &= "ORDER BY " & Vencimento.AnoColumn.QualifiedName & ", " & Vencimento.MesColumn.QualifiedName & " "

            ' Rows come back ordered by year and month, so the resulting list follows the calendar
            ' before the merge step reorders nothing but removes entries.
            Dim dt As DataTable = SQL.Q(BdItem.Gescom, sSQL, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of Integer)("FKPessoal", FKPessoal))
            ' These keys drive the three detail lookups below; when the list is empty, dt has no
            ' rows either, so the per-row loop that calls Select on the detail tables never runs
            ' against their empty, column-less DataTables.
            Dim Lista_FKVenc As List(Of Integer) = dt.ColumnAsList(Of Integer)("FKVencimento")

            Dim dt_Faltas As New DataTable()
            ' Loads, per salary, the absence line of type 3 that has non-zero days or time units;
            ' only the first such line per salary is read later.
            If Lista_FKVenc.Count > 0 Then
                sSQL = "SELECT " & VencimentosBase.Fk_VencimentoColumn.QualifiedName & ", " & VencimentosBaseTipoFalta.DiasColumn.QualifiedName & ", " & VencimentosBaseTipoFalta.TemposColumn.QualifiedName & ", " & VencimentosBaseTipoFalta.ValorColumn.QualifiedName & ", " & VencimentosBaseTipoFalta.ValorAlteracoesColumn.QualifiedName & " "
                sSQL &= "FROM " & Tables.VencimentosBase & " inner join " & Tables.VencimentosBaseTipoFalta & "  on " & VencimentosBase.Pk_VencimentoBaseColumn.QualifiedName & " = " & VencimentosBaseTipoFalta.Fk_VencimentoBaseColumn.QualifiedName & " "
                sSQL &= "where (" & VencimentosBase.Fk_VencimentoColumn.QualifiedName & " in " & Global_.UtilService.BuildIN(Lista_FKVenc, "") & ") and (" & VencimentosBaseTipoFalta.TipoColumn.QualifiedName & " = @Tipo) and ( (" & VencimentosBaseTipoFalta.DiasColumn.QualifiedName & " <> 0) or (" & VencimentosBaseTipoFalta.TemposColumn.QualifiedName & " <> 0)) "
                ' The type value is passed as a parameter, while the salary keys are embedded
                ' through BuildIN.
                dt_Faltas = SQL.Q(BdItem.Gescom, sSQL, SQL.Parameter(Of Integer)("Tipo", 3))
            End If

            Dim dt_CGA As New DataTable()
            ' Loads CGA discount lines for the selected salaries, with the year and month of their
            ' effect date split out as AnoCGA and MesCGA and the remuneration renamed to
            ' Vencimento.
            If Lista_FKVenc.Count > 0 Then
                sSQL = "SELECT " & VencimentosDescontosCGA.Fk_VencimentoColumn.QualifiedName & ", " & VencimentosDescontosCGA.NumeroDiasColumn.QualifiedName & ", " & VencimentosDescontosCGA.RemuneracaoColumn.QualifiedName & " AS Vencimento, "
                sSQL &= "YEAR(" & VencimentosDescontosCGA.DataEfeitoColumn.QualifiedName & ") AS AnoCGA, MONTH(" & VencimentosDescontosCGA.DataEfeitoColumn.QualifiedName & ") AS MesCGA, " & VencimentosDescontosCGA.CodigoMovimentoColumn.QualifiedName & " "
                sSQL &= "FROM " & Tables.VencimentosDescontosCGA & " INNER JOIN "
                sSQL &= Tables.CodigosSituacaoCGA & " ON " & VencimentosDescontosCGA.Fk_CodigoSituacaoCGAColumn.QualifiedName & " = " & CodigosSituacaoCGA.Pk_CodigoSituacaoCGAColumn.QualifiedName & " "
                ' Only situation code '01' and movement codes 0, 6, 7 and 9 are kept; code 9 is
                ' later subtracted and the rest added.
                sSQL &= "WHERE (" & CodigosSituacaoCGA.CodigoColumn.QualifiedName & " = '01') AND (" & VencimentosDescontosCGA.Fk_VencimentoColumn.QualifiedName & " IN " & Global_.UtilService.BuildIN(Lista_FKVenc, "") & ") "
                sSQL &= "AND (" & VencimentosDescontosCGA.CodigoMovimentoColumn.QualifiedName & " IN (0, 6, 7, 9)) "
                dt_CGA = SQL.Q(BdItem.Gescom, sSQL, SQL.EmptyParam)
            End If

            Dim dt_SS As New DataTable()
            Dim dt_SSAbono As New DataTable()
            ' Loads the social-security lines used when a month has no usable CGA result; both
            ' tables expose the value as Vencimento so the loop reads them the same way.
            If Lista_FKVenc.Count > 0 Then
                sSQL = "SELECT " & VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & ",  " & VencimentosDescontosSegSocial.NumeroDiasColumn.QualifiedName & ",  " & VencimentosDescontosSegSocial.SinalDiasColumn.QualifiedName & ",  "
                sSQL &= " " & VencimentosDescontosSegSocial.AnoMesReferenciaColumn.QualifiedName & ", " & VencimentosDescontosSegSocial.ValorAbonoColumn.QualifiedName & " AS Vencimento "
                sSQL &= "FROM  " & Tables.VencimentosDescontosSegSocial & " "
                ' Type 'P' lines with non-zero days carry the days and value per reference month,
                ' each with a sign in SinalDias.
                sSQL &= "WHERE ( " & VencimentosDescontosSegSocial.TipoRemuneracaoColumn.QualifiedName & " = 'P') AND ( " & VencimentosDescontosSegSocial.NumeroDiasColumn.QualifiedName & " <> 0) AND ( " & VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " IN " & Global_.UtilService.BuildIN(Lista_FKVenc, "") & ")"
                dt_SS = SQL.Q(BdItem.Gescom, sSQL, SQL.EmptyParam)

                sSQL = "SELECT " & VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & ",  " & VencimentosDescontosSegSocial.AnoMesReferenciaColumn.QualifiedName & ",  " & VencimentosDescontosSegSocial.ValorAbonoColumn.QualifiedName & " AS Vencimento "
                sSQL &= "FROM  " & Tables.VencimentosDescontosSegSocial & " "
                ' Type '6' lines carry amounts that are added to the month whose reference equals
                ' the processed month, whichever salary they belong to.
                sSQL &= "WHERE ( " & VencimentosDescontosSegSocial.TipoRemuneracaoColumn.QualifiedName & " = '6') AND ( " & VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " IN " & Global_.UtilService.BuildIN(Lista_FKVenc, "") & ")"
                dt_SSAbono = SQL.Q(BdItem.Gescom, sSQL, SQL.EmptyParam)
            End If

            ' One pass per grouped month row; each row ends as one DTO unless it belongs to the
            ' current year during an earlier-years run.
            For Each dr As DataRow In dt.Rows
                Dim Ano As Integer = Data.DataRows.Try(dr, "Ano", 0)
                Dim Mes As Integer = Data.DataRows.Try(dr, "Mes", 0)
                Dim Indice As Integer = Data.DataRows.Try(dr, "Indice", 0)
                Dim NomemMes As String = (New UtilVencimentosService).DaNomeMesVencimento(Mes, False, False)
                Dim VencBase As Double = Data.DataRows.Try(Of Double)(dr, "VencimentoBase", 0)
                ' A full month counts as 30 days; when neither CGA nor social-security lines exist
                ' for the month, NDias stays 30, DifVencimento and DifRemuneratorio stay 0 and
                ' VencBase keeps the base stored on the salary row.
                Dim NDias As Double = 30
                Dim NDFaltas As Double = 0
                Dim NDHA As Double = 0
                Dim CheckHA111 As Boolean = False
                Dim CheckHAS As Boolean = False
                Dim HC As Double = Data.DataRows.Try(Of Double)(dr, "HC", 0)
                Dim HS As Double = Data.DataRows.Try(Of Double)(dr, "HS", 0)

                'Calcular o novo vencimento
                Dim NovoVencBase As Double = 0
                ' The new base always uses IndiceAtual, the person's current index, priced at the
                ' row's year, not the index the month was paid at; an index or year missing from
                ' the tables falls back to VencimentoBase.
                If Docente Then
                    NovoVencBase = GetVencBaseDoIndiceDoAno_Docente(Ano, IndiceAtual, VencimentoBase)
                Else
                    NovoVencBase = GetVencBaseDoIndiceDoAno_NaoDocente(Ano, IndiceAtual, VencimentoBase)
                End If


                ' Part-time schedules scale the new base by HS/HC; for 1657.53 with HS 28 and HC
                ' 35 the result is 1657.53 × 28 / 35 = 1326.024, rounded to 1326.02.
                If HC > HS Then
                    NovoVencBase = Global_.UtilService.Arredonda(NovoVencBase * HS / HC, 2)
                End If


                'Calcular a dif. vencimentos
                Dim DifVenc As Double = Global_.UtilService.Arredonda(NovoVencBase - VencBase, 2)

                Dim DifRemuneratorio As Double = 0
                Dim DifVencimento As Double = 0
                Dim VencimentoMesFaltasHA111 As Double = 0
                ' This is the MIN primary key from the grouped query, the same key the detail
                ' tables were filtered by.
                Dim FKVencimento As Integer = Data.DataRows.Try(dr, "FKVencimento", 0)

                ' DataTable.Select filters by the FK_Vencimento column name, so that column name
                ' must come back unchanged from the query; only the first matching absence row is
                ' read.
                Dim drs_Faltas As DataRow() = dt_Faltas.Select("FK_Vencimento = " & FKVencimento & "")
                If Not drs_Faltas Is Nothing Then
                    If drs_Faltas.Count > 0 Then
                        NDFaltas = Data.DataRows.Try(Of Double)(drs_Faltas(0), "Dias", 0)
                        NDHA = Data.DataRows.Try(Of Double)(drs_Faltas(0), "Tempos", 0)
                        ' The absence amount used later is the line's value plus its change value;
                        ' it is subtracted from the received salary in the rounded cases below.
                        VencimentoMesFaltasHA111 = Data.DataRows.Try(Of Double)(drs_Faltas(0), "Valor", 0) + Data.DataRows.Try(Of Double)(drs_Faltas(0), "ValorAlteracoes", 0)
                    End If
                End If

                ' Any CGA line for this salary switches the month to CGA mode: days and received
                ' salary are rebuilt from scratch and CheckHAS marks the month as CGA for the
                ' SS/CGA flag.
                Dim drs_CGA As DataRow() = dt_CGA.Select("FK_Vencimento = " & FKVencimento & "")
                If Not drs_CGA Is Nothing Then
                    If drs_CGA.Count > 0 Then
                        'Neste mês existe registo CGA
                        NDias = 0
                        VencBase = 0
                        CheckHAS = True

                        'Obter os dias efectivamente trabalhados e o vencimento
                        Dim drs As DataRow() = dt_CGA.Select("AnoCGA = " & Ano & " AND MesCGA = " & Mes & "")
                        For Each drArray As DataRow In drs
                            ' Movement code 9 removes days while the other kept codes add them;
                            ' the remuneration of every matched line is summed regardless of code.
                            If Data.DataRows.Try(drArray, "CodigoMovimento", 0) = 9 Then
                                NDias -= Data.DataRows.Try(Of Double)(drArray, "NumeroDias", 0)
                            Else
                                NDias += Data.DataRows.Try(Of Double)(drArray, "NumeroDias", 0)
                            End If
                            VencBase += Data.DataRows.Try(Of Double)(drArray, "Vencimento", 0)
                        Next

                        Dim CheckCGArredondado As Boolean = False
                        ' The rounded treatment applies only when the month has absence days and
                        ' falls in September 2023 or later: 2023 months 9 and above, or any year
                        ' after 2023; earlier months keep it off.
                        If NDFaltas > 0 Then
                            Select Case Ano
                                Case Is < 2023
                                Case 2023
                                    If Mes >= 9 Then CheckCGArredondado = True
                                Case Is > 2023
                                    CheckCGArredondado = True
                            End Select
                        End If

                        ' When the CGA figure is already proportional, the absence amount is taken
                        ' off the received salary so both sides of the comparison exclude the
                        ' absence days.
                        If VencimentoMesFaltasHA111 <> 0 Then
                            If CheckCGArredondado Then VencBase = Global_.UtilService.Arredonda(VencBase - VencimentoMesFaltasHA111, 2)
                        End If

                        'Calcular a dif vencimento
                        If CheckCGArredondado Then
                            'O cgs vem já arredondado (proporcional), por isso o valor que foi descontado de CGS tem de ser atualizado
                            DifVencimento = Global_.UtilService.Arredonda((NDias - NDFaltas) * NovoVencBase / 30, 2)
                        Else
                            ' Without the rounded treatment all counted days are paid at the new
                            ' base: 30 days at 1657.53 give 30 × 1657.53 / 30 = 1657.53; in the
                            ' rounded case above, 2 absence days give 28 × 1657.53 / 30 =
                            ' 1547.028, rounded to 1547.03.
                            DifVencimento = Global_.UtilService.Arredonda(NDias * NovoVencBase / 30, 2)
                        End If

                        ' The retroactive amount is due minus received; with 1547.03 due and
                        ' 1450.00 received it is 97.03. A negative result is kept as it is.
                        DifRemuneratorio = Global_.UtilService.Arredonda((DifVencimento - VencBase), 2)
                    End If
                End If

                ' Social-security lines are consulted only when the CGA path produced no
                ' difference, which includes months with no CGA line at all.
                If DifRemuneratorio = 0 Then
                    'Verificar se existem desconto por reposição
                    drs_CGA = dt_SS.Select("FK_Vencimento = " & FKVencimento & "")
                    If Not drs_CGA Is Nothing Then
                        If drs_CGA.Count > 0 Then
                            ' Days and received salary restart from zero and CheckHA111 marks the
                            ' month as social-security for the SS/CGA flag.
                            NDias = 0
                            VencBase = 0
                            CheckHA111 = True

                            'Obter os dias efectivamente trabalhados e o vencimento
                            Dim SAnoMesReferDias As String = ""
                            ' Builds the previous month as YYYYMM: January 2024 gives "202312",
                            ' May 2024 gives "202404".
                            If Mes = 1 Then
                                SAnoMesReferDias = (Ano - 1) & "12"
                            Else
                                SAnoMesReferDias = Ano & If(Mes - 1 < 10, "0", "") & (Mes - 1)
                            End If
                            ' Re-selects the same rows that triggered this branch, those of the
                            ' current salary only.
                            Dim drs As DataRow() = dt_SS.Select("FK_Vencimento = " & FKVencimento & "")
                            For Each drArray As DataRow In drs
                                Dim SinalDias As String = Data.DataRows.Try(Of String)(drArray, "SinalDias", "")
                                ' Negative lines count only when they refer to the previous month;
                                ' they remove both the days and the value.
                                If SinalDias = "-" Then
                                    Dim AnoMesReferenciaSS As String = Data.DataRows.Try(Of String)(drArray, "AnoMesReferencia", "")
                                    If SAnoMesReferDias = AnoMesReferenciaSS Then
                                        NDias -= Data.DataRows.Try(Of Double)(drArray, "NumeroDias", 0)
                                        VencBase -= Data.DataRows.Try(Of Double)(drArray, "Vencimento", 0)
                                    End If
                                Else
                                    'Está a anular
                                    Dim AnoMesReferenciaSS As String = Data.DataRows.Try(Of String)(drArray, "AnoMesReferencia", "")
                                    ' Other lines must carry a numeric reference at least six
                                    ' characters long; Left and Right split "202405" into 2024 and
                                    ' 5, and CInt raises an exception on empty or non-numeric
                                    ' text.
                                    Dim A As Integer = CInt(Left(AnoMesReferenciaSS, 4))
                                    Dim M As Integer = CInt(Right(AnoMesReferenciaSS, 2))
                                    ' Only lines of the same year whose month is this month or
                                    ' later are added; for May 2024 a reference of "202405" counts
                                    ' and "202404" is skipped.
                                    If A <> Ano Then Continue For
                                    If M < Mes Then Continue For

                                    NDias += Data.DataRows.Try(Of Double)(drArray, "NumeroDias", 0)
                                    VencBase += Data.DataRows.Try(Of Double)(drArray, "Vencimento", 0)
                                End If
                            Next

                            ' Abono lines are summed by reference month alone, across every
                            ' fetched salary; for May 2024 the key is "202405".
                            Dim SAnoMesRefer As String = Ano & If(Mes < 10, "0", "") & Mes
                            Dim Vanc_SS As Double = 0
                            drs = dt_SSAbono.Select("AnoMesReferencia = '" & SAnoMesRefer & "'")
                            For Each drArray As DataRow In drs
                                Vanc_SS += Data.DataRows.Try(Of Double)(drArray, "Vencimento", 0)
                            Next
                            If Vanc_SS <> 0 Then VencBase += Vanc_SS

                            'Calcular a dif vencimento
                            Dim CGAArredondado As Boolean = If(NDFaltas > 0 AndAlso NDias <= (30 - NDFaltas), True, False)
                            If VencimentoMesFaltasHA111 <> 0 Then
                                ' The absence amount is removed from the received salary only when
                                ' the days were not already net, the reverse of the CGA branch.
                                If Not CGAArredondado Then VencBase = Global_.UtilService.Arredonda(VencBase - VencimentoMesFaltasHA111, 2)
                            End If
                            ' Zero or negative counted days leave DifVencimento and
                            ' DifRemuneratorio at 0; otherwise net days are used unless already
                            ' net, e.g. 29 days with 2 absences give 27 × base / 30.
                            If NDias > 0 Then
                                If CGAArredondado Then
                                    DifVencimento = Global_.UtilService.Arredonda(NDias * NovoVencBase / 30, 2)
                                Else
                                    DifVencimento = Global_.UtilService.Arredonda((NDias - NDFaltas) * NovoVencBase / 30, 2)
                                End If
                                DifRemuneratorio = Global_.UtilService.Arredonda(DifVencimento - VencBase, 2)
                            End If
                        End If
                    End If
                End If

                ' Rows of the current year were fetched only as part of the earlier-years window
                ' and are not turned into entries during an earlier-years run.
                If AnosAnteriores AndAlso Ano = AnoVencimento Then Continue For 'não vale a pena registar novamente a diferença do mesmo ano

                Dim Check_SS_DH111 As Boolean = False
                ' Flags months whose recorded regime differs from the current one: social-security
                ' lines while DescontaSS is off, or CGA lines while it is on.
                If CheckHA111 And Not DescontaSS Then
                    Check_SS_DH111 = True
                End If
                If CheckHAS And DescontaSS Then
                    Check_SS_DH111 = True
                End If

                ' For a February 2025 current-year run, an amount already paid as a fixed value is
                ' taken off each month's difference; with 97.03 due and 40.00 already applied the
                ' entry carries 57.03.
                If AnoVencimento = 2025 AndAlso MesVencAtual = 2 AndAlso Not AnosAnteriores AndAlso ValorFixoJaAplicado <> 0 Then
                    DifRemuneratorio = Global_.UtilService.Arredonda(DifRemuneratorio - ValorFixoJaAplicado, 2)
                End If

                ' Judging by the columns read in the load branches, the positions hold key, year,
                ' month, name, index, salary received, new salary due, days, retroactive value,
                ' three flags, manual-record and manual-change flags, AnosAnteriores, absence
                ' days, absence time units, the SS/CGA change flag and the part-time flag; key 0
                ' marks an unsaved entry.
                Lista.Add(New DTOVencBaseRetroativoAltPosRemun(0, Ano, Mes, NomemMes, Indice, VencBase, DifVencimento, NDias, DifRemuneratorio, False, False, False, False, False, AnosAnteriores, NDFaltas, NDHA, Check_SS_DH111, HC <> HS))
            Next
        ElseIf RubricaPrincipalAA Then
            'Ir buscar os dados gravados na tabela VencimentosBaseRetroativosAA
            Dim ssql As String = "SELECT * "
            ' Soft-deleted rows, those with DeletedOn set by the save method, are excluded.
            ssql &= "FROM " & Tables.VencimentosBaseRetroactivosAA & " "
            ssql &= "WHERE (" & VencimentosBaseRetroactivosAA.Fk_VencimentoBaseColumn.QualifiedName & " = @FKVencimentoBase) AND (" & VencimentosBaseRetroactivosAA.DeletedOnColumn.QualifiedName & " IS NULL)"
            ' Only the key is parameterised; the rows are read with SELECT * and addressed through
            ' the Columns names below.
            Dim dt As DataTable = SQL.Q(BdItem.Gescom, ssql, SQL.Parameter(Of Integer)("FKVencimentoBase", FKVencimentoBase))
            For Each dr As DataRow In dt.Rows
                ' Stored month numbers above 12 remain additional months and are merged into their
                ' ordinary month at the end, as with computed rows.
                Dim Mes As Integer = Data.DataRows.Try(dr, VencimentosBaseRetroactivosAA.Columns.MesDoRetroativo, 0)
                Dim NomeMes As String = (New UtilVencimentosService).DaNomeMesVencimento(Mes, False, False)
                ' The AnosAnteriores position is fixed to True for AA rows, since that table has
                ' no such column, and the third flag is always False when loading.
                Lista.Add(New DTOVencBaseRetroativoAltPosRemun(Data.DataRows.Try(Of Integer)(dr, VencimentosBaseRetroactivosAA.Columns.Pk_VencimentoBaseRetroativoAA, 0),
                                                   Data.DataRows.Try(Of Integer)(dr, VencimentosBaseRetroactivosAA.Columns.AnoDoRetroativo, 0),
                                                   Mes, NomeMes, Data.DataRows.Try(Of Integer)(dr, VencimentosBaseRetroactivosAA.Columns.IndiceMesRetroativo, 0),
                                                   Data.DataRows.Try(Of Double)(dr, VencimentosBaseRetroactivosAA.Columns.VencRecebidoMesRetroativo, 0),
                                                   Data.DataRows.Try(Of Double)(dr, VencimentosBaseRetroactivosAA.Columns.VencimentoBaseAtual, 0),
                                                   Data.DataRows.Try(Of Double)(dr, VencimentosBaseRetroactivosAA.Columns.NumeroDiasVenc, 0),
                                                   Data.DataRows.Try(Of Double)(dr, VencimentosBaseRetroactivosAA.Columns.ValorRetroativo, 0),
                                                   Data.DataRows.Try(Of Boolean)(dr, VencimentosBaseRetroactivosAA.Columns.SubFerias, False), Data.DataRows.Try(Of Boolean)(dr, VencimentosBaseRetroactivosAA.Columns.SubNatal, False),
                                                   False, Data.DataRows.Try(Of Boolean)(dr, VencimentosBaseRetroactivosAA.Columns.RegistoManual, False),
                                                   Data.DataRows.Try(Of Boolean)(dr, VencimentosBaseRetroactivosAA.Columns.AlteracaoManual, False), True,
                                                   Data.DataRows.Try(Of Double)(dr, VencimentosBaseRetroactivosAA.Columns.NumDiasGreve, 0), Data.DataRows.Try(Of Double)(dr, VencimentosBaseRetroactivosAA.Columns.NumTemposHorasGreve, 0),
                                                   Data.DataRows.Try(Of Boolean)(dr, VencimentosBaseRetroactivosAA.Columns.MudouSSCGA, False),
                                                   Data.DataRows.Try(Of Boolean)(dr, VencimentosBaseRetroactivosAA.Columns.HorarioIncompleto, False)))
            Next
        Else
            'Ir buscar os dados gravados na tabela VencimentosBaseRetroAltPosRemun
            Dim ssql As String = "SELECT * "
            ssql &= "FROM " & Tables.VencimentosBaseRetroAltPosRemun & " "
            ' Current-year and earlier-year entries for the same base are stored side by side and
            ' told apart by the AnosAnteriores column.
            ssql &= "WHERE (" & VencimentosBaseRetroAltPosRemun.Fk_VencimentoBaseColumn.QualifiedName & " = @FKVencimentoBase) AND (" & VencimentosBaseRetroAltPosRemun.DeletedOnColumn.QualifiedName & " IS NULL) AND (" & VencimentosBaseRetroAltPosRemun.AnosAnterioresColumn.QualifiedName & " = @AnosAnteriores)"
            ' The Boolean is sent as 1 or 0 to match how the column is compared.
            Dim dt As DataTable = SQL.Q(BdItem.Gescom, ssql, SQL.Parameter(Of Integer)("FKVencimentoBase", FKVencimentoBase), SQL.Parameter(Of Integer)("AnosAnteriores", If(AnosAnteriores, 1, 0)))
            For Each dr As DataRow In dt.Rows
                Dim Mes As Integer = Data.DataRows.Try(dr, VencimentosBaseRetroAltPosRemun.Columns.MesDoRetroativo, 0)
                Dim NomeMes As String = (New UtilVencimentosService).DaNomeMesVencimento(Mes, False, False)
                ' Same positional mapping as the AA branch, except that AnosAnteriores comes from
                ' the row.
                Lista.Add(New DTOVencBaseRetroativoAltPosRemun(Data.DataRows.Try(Of Integer)(dr, VencimentosBaseRetroAltPosRemun.Columns.Pk_VencimentoBaseRetroAlPosRemun, 0),
                                                   Data.DataRows.Try(Of Integer)(dr, VencimentosBaseRetroAltPosRemun.Columns.AnoDoRetroativo, 0),
                                                   Mes, NomeMes, Data.DataRows.Try(Of Integer)(dr, VencimentosBaseRetroAltPosRemun.Columns.IndiceMesRetroativo, 0),
                                                   Data.DataRows.Try(Of Double)(dr, VencimentosBaseRetroAltPosRemun.Columns.VencRecebidoMesRetroativo, 0),
                                                   Data.DataRows.Try(Of Double)(dr, VencimentosBaseRetroAltPosRemun.Columns.VencimentoBaseAtual, 0),
                                                   Data.DataRows.Try(Of Double)(dr, VencimentosBaseRetroAltPosRemun.Columns.NumeroDiasVenc, 0),
                                                   Data.DataRows.Try(Of Double)(dr, VencimentosBaseRetroAltPosRemun.Columns.ValorRetroativo, 0),
                                                   Data.DataRows.Try(Of Boolean)(dr, VencimentosBaseRetroAltPosRemun.Columns.SubFerias, False), Data.DataRows.Try(Of Boolean)(dr, VencimentosBaseRetroAltPosRemun.Columns.SubNatal, False),
                                                   False, Data.DataRows.Try(Of Boolean)(dr, VencimentosBaseRetroAltPosRemun.Columns.RegistoManual, False),
                                                   Data.DataRows.Try(Of Boolean)(dr, VencimentosBaseRetroAltPosRemun.Columns.AlteracaoManual, False), Data.DataRows.Try(Of Boolean)(dr, VencimentosBaseRetroAltPosRemun.Columns.AnosAnteriores, False),
                                                   Data.DataRows.Try(Of Double)(dr, VencimentosBaseRetroAltPosRemun.Columns.NumDiasGreve, 0), Data.DataRows.Try(Of Double)(dr, VencimentosBaseRetroAltPosRemun.Columns.NumTemposHorasGreve, 0),
                                                   Data.DataRows.Try(Of Boolean)(dr, VencimentosBaseRetroAltPosRemun.Columns.MudouSSCGA, False),
                                                   Data.DataRows.Try(Of Boolean)(dr, VencimentosBaseRetroAltPosRemun.Columns.HorarioIncompleto, False)))
            Next
        End If

        'Os meses adicionais são somados ao respetivo mês normal e retirados da lista
        Dim LDtoRemover As New List(Of DTOVencBaseRetroativoAltPosRemun)
        ' Iterating a Where view is allowed here because the list is only changed in structure
        ' after the loop; removing inside it would make List raise an InvalidOperationException.
        For Each dto As DTOVencBaseRetroativoAltPosRemun In Lista.Where(Function(x) x._MesRetroativo > 12)
            Dim AnoNormal As Integer = dto._AnoRetroativo
            ' The helper maps an additional month number to its ordinary month; the pairing is by
            ' year as well, so an additional month never joins a month of another year.
            Dim MesNormal As Integer = (New UtilVencimentosService).GetMesNormalPeloMesAdicional(dto._MesRetroativo)
            ' When several entries share the ordinary month, as with two indices in one month,
            ' only the first receives the additional amount.
            Dim dto_Normal As DTOVencBaseRetroativoAltPosRemun = Lista.FirstOrDefault(Function(x) x._AnoRetroativo = AnoNormal AndAlso x._MesRetroativo = MesNormal)
            If Not dto_Normal Is Nothing Then
                ' Only the received salary is added in; for 1500.00 plus an additional 200.00 the
                ' ordinary entry shows 1700.00, while the additional entry's other values are
                ' dropped with it.
                dto_Normal._VencRecebidoMesRetroativo = Global_.UtilService.Arredonda(dto_Normal._VencRecebidoMesRetroativo + dto._VencRecebidoMesRetroativo, 2)
                ' An additional month with no ordinary counterpart is not queued and stays in the
                ' list as a separate entry.
                LDtoRemover.Add(dto)
            End If
        Next
        If LDtoRemover.Count > 0 Then Lista.RemoveAll(Function(x) LDtoRemover.Contains(x))


        ' Order follows the query order of the chosen branch, minus the merged additional months.
        Return Lista
    End Function

    ''' <summary>
    ''' Adds each entry's retroactive value to the retro-table row of the same month, recomputes
    ''' that month's total and IRS, then replaces the rubric's retroactive and IRS-difference totals
    ''' with sums over the matched months only.
    ''' </summary>
    Public Sub ApplyRetroativoAltPosRemu_MesesDoAno(DTVencRP As DTOVencRubricaPrincipal, Ldto As List(Of DTOVencBaseRetroativoAltPosRemun), PKPessoal As Integer, AnoVenc As Integer, TipoTaxaIRSRetroativo As Integer, VencimentoHorario As Double, TributavelCalculoIRSRetroativos As Double, MesVenc As Integer)
        ' Nothing changes, totals included, unless both the retro table and the entry list have
        ' items.
        If DTVencRP.Tabela_Retroactivos Is Nothing Then Exit Sub
        If DTVencRP.Tabela_Retroactivos.Count = 0 Then Exit Sub
        If Ldto Is Nothing Then Exit Sub
        If Ldto.Count = 0 Then Exit Sub

        Dim UtilVenc As New UtilVencimentosService
        Dim TotalAltPosRemAplicadas As Double = 0
        Dim TotalIRSAchar As Double = 0

        For Each dto In Ldto
            Dim MesRetroativo As Integer = dto._MesRetroativo
            ' Rows are matched by month number alone; an entry whose month has no row is ignored
            ' and adds nothing to the totals.
            Dim dtoR As DTOVencBaseRetroactivo = DTVencRP.Tabela_Retroactivos.FirstOrDefault(Function(x) x.Mes_Retroactivo = MesRetroativo)
            If Not dtoR Is Nothing Then
                ' The stored value is replaced, not added, so applying the same list twice gives
                ' the same result.
                dtoR._ValorAltPosicRemuneratoria = dto._ValorRetroativo
                Dim Previsto As Double = 0
                Dim IRSAdescontar As Double = 0
                ' The month total sums the planned total, month, day and schedule-change values
                ' and the new position value; 100 + 0 + 0 + 0 + 50 gives 150 before the fixed
                ' value.
                Previsto = Global_.UtilService.Arredonda(dtoR.Previsto_Total + dtoR.Valor_Meses + dtoR.Valor_Dias + dtoR.Total_AlteracaoHorario + dtoR._ValorAltPosicRemuneratoria, 2)
                ' The fixed value is added or subtracted by its sign flag: with 150 and a fixed 20
                ' of negative sign the month total becomes 130.
                If dtoR.Sinal_Positivo Then
                    Previsto += dtoR.Valor_Fixo
                Else
                    Previsto -= dtoR.Valor_Fixo
                End If

                ' The rate already on the row is kept unless the newer IRS rule below supplies
                ' one.
                Dim TaxaIRSAplicRetroativo As Double = dtoR._TaxaIRSAplicadaRetroativo
                Dim IRSDiferenca As Double = 0

                ' Months under the newer IRS rule get the amount to withhold, the rate and a flag
                ' from the IRS table service, based on the month's salary plus the month total.
                If UtilVencimentosService.checkIRSAposJunho2023(AnoVenc, dtoR.Mes_Retroactivo) Then
                    Dim ReturnValue As Tuple(Of Double, Double, Boolean) = (New TabelasIRSService).GetValorIRSParaRetroativoVencimento(PKPessoal, AnoVenc, dtoR.Vencimento_Mes + Previsto, MesVenc, dtoR.Mes_Retroactivo, TipoTaxaIRSRetroativo, TributavelCalculoIRSRetroativos, Previsto)
                    'Não calcular a TaxaIRS do retroativo de ajuste de IRS de meses anteriores (neste caso é obrigatório aplicar a taxa de retroativo)
                    IRSAdescontar = ReturnValue.Item2
                    TaxaIRSAplicRetroativo = ReturnValue.Item1
                    ' When the flag is set, nothing is withheld in this month and the whole
                    ' returned amount becomes the difference.
                    If ReturnValue.Item3 Then
                        'este é o IRS a descontar quando são meses anteriores e na altura do pagamento desse retroativo já auferia vencimento mas não tinha IRS a descontar porque a taxa e negativa.
                        IRSAdescontar = 0
                        IRSDiferenca = ReturnValue.Item2
                    Else
                        ' Otherwise the difference is what should be withheld minus what was
                        ' withheld; 80 due against 65 withheld gives 15.
                        IRSDiferenca = IRSAdescontar - dtoR.IRS_Descontado
                    End If
                Else
                    ' Under the older rule the person's rate is looked up on salary plus total,
                    ' and the IRS-difference stays 0.
                    Dim TaxaIRS As Double = UtilVenc.DaTaxaIRSFuncionario(PKPessoal, False, AnoVenc, Global_.UtilService.Arredonda(dtoR.Vencimento_Mes + Previsto, 2))
                    ' This amount is rounded to whole units, not cents.
                    IRSAdescontar = Global_.UtilService.Arredonda((dtoR.Vencimento_Mes + Previsto) * TaxaIRS, 0)
                End If

                'Actualizar a DT
                dtoR.Total_RetroactivoMes = Global_.UtilService.Arredonda(Previsto, 2)
                ' A zero month total clears both IRS figures; with no monthly salary, a negative
                ' total also clears them so no withholding follows from a refund.
                If Previsto <> 0 Then
                    If dtoR.Vencimento_Mes <> 0 Then
                        dtoR.IRS_ADescontar = IRSAdescontar
                        dtoR.IRS_Diferenca = Global_.UtilService.Arredonda(IRSDiferenca, 0)
                    Else
                        If Previsto >= 0 Then
                            dtoR.IRS_ADescontar = IRSAdescontar
                            dtoR.IRS_Diferenca = Global_.UtilService.Arredonda(IRSDiferenca, 0)
                        Else
                            dtoR.IRS_ADescontar = 0
                            dtoR.IRS_Diferenca = 0
                        End If
                    End If
                Else
                    dtoR.IRS_ADescontar = 0
                    dtoR.IRS_Diferenca = 0
                End If
                ' The rate is written back in every matched case, which under the older rule is
                ' the value the row already had.
                dtoR._TaxaIRSAplicadaRetroativo = TaxaIRSAplicRetroativo
                dtoR.Total_RetroactivoMes = Global_.UtilService.Arredonda(Previsto, 2)

                ' The running totals add the unrounded month totals and the rounded IRS
                ' differences; each is rounded once at the end.
                TotalAltPosRemAplicadas += Previsto
                TotalIRSAchar += dtoR.IRS_Diferenca

            End If
        Next

        ' These assignments overwrite any earlier rubric totals, so rows without a matching entry
        ' no longer count toward them.
        DTVencRP.Total_Retroactivos = Global_.UtilService.Arredonda(TotalAltPosRemAplicadas, 2)
        DTVencRP.Total_DiferencaIRS = Global_.UtilService.Arredonda(TotalIRSAchar, 2)
    End Sub


    ''' <summary>
    ''' Returns the teaching-staff base salary for a year and index from fixed tables covering 2021
    ''' to 2026; any other year, or an index not listed for that year, returns VencBaseDefault
    ''' unchanged.
    ''' </summary>
    Public Function GetVencBaseDoIndiceDoAno_Docente(Ano As Integer, Indice As Integer, VencBaseDefault As Double) As Double
        Select Case Ano
            Case 2021
                Select Case Indice
                    Case 167
                        Return 1523.19
                    Case 188
                        Return 1714.73
                    Case 205
                        Return 1869.78
                    Case 218
                        Return 1988.35
                    Case 235
                        Return 2143.41
                    Case 245
                        Return 2234.61
                    Case 272
                        Return 2480.88
                    Case 299
                        Return 2727.15
                    Case 340
                        Return 3101.1
                    Case 370
                        Return 3374.72
                    Case Else
                        Return VencBaseDefault
                End Select
            ' From 2022 the list also contains index 223, which 2022 prices at 2052.26.
            Case 2022
                Select Case Indice
                    Case 167
                        Return 1536.9
                    Case 188
                        Return 1730.16
                    Case 205
                        Return 1886.61
                    Case 218
                        Return 2006.25
                    Case 223
                        Return 2052.26
                    Case 235
                        Return 2162.7
                    Case 245
                        Return 2254.72
                    Case 272
                        Return 2503.21
                    Case 299
                        Return 2751.69
                    Case 340
                        Return 3129.01
                    Case 370
                        Return 3405.09
                    Case Else
                        Return VencBaseDefault
                End Select
            ' For 2023 the same indices as 2022 apply; index 223 returns 2125.41.
            Case 2023
                Select Case Indice
                    Case 167
                        Return 1604.9
                    Case 188
                        Return 1800.09
                    Case 205
                        Return 1958.11
                    Case 218
                        Return 2078.94
                    Case 223
                        Return 2125.41
                    Case 235
                        Return 2236.96
                    Case 245
                        Return 2329.9
                    Case 272
                        Return 2580.87
                    Case 299
                        Return 2834.79
                    Case 340
                        Return 3223.51
                    Case 370
                        Return 3507.92
                    Case Else
                        Return VencBaseDefault
                End Select
            ' The 2024 list has no index 223, so that index returns VencBaseDefault for 2024.
            Case 2024
                Select Case Indice
                    Case 167
                        Return 1657.53
                    Case 188
                        Return 1854.09
                    Case 205
                        Return 2016.85
                    Case 218
                        Return 2141.31
                    Case 235
                        Return 2304.07
                    Case 245
                        Return 2399.8
                    Case 272
                        Return 2658.3
                    Case 299
                        Return 2919.83
                    Case 340
                        Return 3320.22
                    Case 370
                        Return 3613.16
                    Case Else
                        Return VencBaseDefault
                End Select
            ' From 2025 indices 89, 112, 126 and 151 are also listed; for example index 167 gives
            ' 1714.11 in 2025 against 1657.53 in 2024.
            Case 2025
                Select Case Indice
                    Case 89
                        Return 986.1
                    Case 112
                        Return 1202.88
                    Case 126
                        Return 1333.01
                    Case 151
                        Return 1565.39
                    Case 167
                        Return 1714.11
                    Case 188
                        Return 1910.67
                    Case 205
                        Return 2073.43
                    Case 218
                        Return 2197.89
                    Case 235
                        Return 2360.65
                    Case 245
                        Return 2456.38
                    Case 272
                        Return 2715.45
                    Case 299
                        Return 2982.61
                    Case 340
                        Return 3391.6
                    Case 370
                        Return 3690.84
                    Case Else
                        Return VencBaseDefault
                End Select
            ' The 2026 list holds the same indices as 2025; index 167 returns 1770.69.
            Case 2026
                Select Case Indice
                    Case 89
                        Return 1045.68
                    Case 112
                        Return 1259.46
                    Case 126
                        Return 1389.59
                    Case 151
                        Return 1621.97
                    Case 167
                        Return 1770.69
                    Case 188
                        Return 1967.25
                    Case 205
                        Return 2130.01
                    Case 218
                        Return 2254.47
                    Case 235
                        Return 2417.23
                    Case 245
                        Return 2512.96
                    Case 272
                        Return 2773.83
                    Case 299
                        Return 3046.74
                    Case 340
                        Return 3464.52
                    Case 370
                        Return 3770.19
                    Case Else
                        Return VencBaseDefault
                End Select

            ' Years before 2021 or after 2026 always return the default.
            Case Else
                Return VencBaseDefault
        End Select
    End Function
    ''' <summary>
    ''' Returns the non-teaching base salary for a year and index from fixed tables for 2024 to
    ''' 2026, each listing every index from 5 to 115; other years or indices return VencBaseDefault.
    ''' </summary>
    Public Function GetVencBaseDoIndiceDoAno_NaoDocente(Ano As Integer, Indice As Integer, VencBaseDefault As Double) As Double
        Select Case Ano
            ' For 2024, index 10 returns 1070.19 and index 115 returns 6819.79.
            Case 2024
                Select Case Indice
                    Case 5
                        Return 821.83
                    Case 6
                        Return 869.84
                    Case 7
                        Return 922.47
                    Case 8
                        Return 961.4
                    Case 9
                        Return 1017.56
                    Case 10
                        Return 1070.19
                    Case 11
                        Return 1122.84
                    Case 12
                        Return 1175.46
                    Case 13
                        Return 1228.09
                    Case 14
                        Return 1280.72
                    Case 15
                        Return 1333.35
                    Case 16
                        Return 1385.99
                    Case 17
                        Return 1438.62
                    Case 18
                        Return 1491.25
                    Case 19
                        Return 1543.88
                    Case 20
                        Return 1596.52
                    Case 21
                        Return 1649.15
                    Case 22
                        Return 1701.78
                    Case 23
                        Return 1754.41
                    Case 24
                        Return 1807.04
                    Case 25
                        Return 1861.25
                    Case 26
                        Return 1915.46
                    Case 27
                        Return 1969.68
                    Case 28
                        Return 2023.89
                    Case 29
                        Return 2078.11
                    Case 30
                        Return 2132.32
                    Case 31
                        Return 2186.53
                    Case 32
                        Return 2240.74
                    Case 33
                        Return 2294.95
                    Case 34
                        Return 2349.15
                    Case 35
                        Return 2403.37
                    Case 36
                        Return 2457.57
                    Case 37
                        Return 2511.81
                    Case 38
                        Return 2566.01
                    Case 39
                        Return 2620.23
                    Case 40
                        Return 2674.43
                    Case 41
                        Return 2728.65
                    Case 42
                        Return 2783.21
                    Case 43
                        Return 2838.52
                    Case 44
                        Return 2893.81
                    Case 45
                        Return 2949.11
                    Case 46
                        Return 3004.4
                    Case 47
                        Return 3059.69
                    Case 48
                        Return 3114.98
                    Case 49
                        Return 3170.28
                    Case 50
                        Return 3225.58
                    Case 51
                        Return 3280.88
                    Case 52
                        Return 3336.16
                    Case 53
                        Return 3391.46
                    Case 54
                        Return 3446.76
                    Case 55
                        Return 3502.05
                    Case 56
                        Return 3557.35
                    Case 57
                        Return 3612.64
                    Case 58
                        Return 3667.94
                    Case 59
                        Return 3723.24
                    Case 60
                        Return 3778.53
                    Case 61
                        Return 3833.82
                    Case 62
                        Return 3889.1
                    Case 63
                        Return 3944.44
                    Case 64
                        Return 3999.72
                    Case 65
                        Return 4055.02
                    Case 66
                        Return 4110.3
                    Case 67
                        Return 4165.6
                    Case 68
                        Return 4220.9
                    Case 69
                        Return 4276.21
                    Case 70
                        Return 4331.49
                    Case 71
                        Return 4386.79
                    Case 72
                        Return 4442.08
                    Case 73
                        Return 4497.38
                    Case 74
                        Return 4552.67
                    Case 75
                        Return 4607.95
                    Case 76
                        Return 4663.26
                    Case 77
                        Return 4718.55
                    Case 78
                        Return 4773.86
                    Case 79
                        Return 4829.14
                    Case 80
                        Return 4884.45
                    Case 81
                        Return 4939.74
                    Case 82
                        Return 4995.04
                    Case 83
                        Return 5050.34
                    Case 84
                        Return 5105.63
                    Case 85
                        Return 5160.92
                    Case 86
                        Return 5216.22
                    Case 87
                        Return 5271.51
                    Case 88
                        Return 5326.81
                    Case 89
                        Return 5382.11
                    Case 90
                        Return 5437.41
                    Case 91
                        Return 5492.69
                    Case 92
                        Return 5547.99
                    Case 93
                        Return 5603.28
                    Case 94
                        Return 5658.58
                    Case 95
                        Return 5713.88
                    Case 96
                        Return 5769.18
                    Case 97
                        Return 5824.46
                    Case 98
                        Return 5879.78
                    Case 99
                        Return 5935.07
                    Case 100
                        Return 5990.36
                    Case 101
                        Return 6045.65
                    Case 102
                        Return 6100.94
                    Case 103
                        Return 6156.25
                    Case 104
                        Return 6211.54
                    Case 105
                        Return 6266.84
                    Case 106
                        Return 6322.12
                    Case 107
                        Return 6377.42
                    Case 108
                        Return 6432.73
                    Case 109
                        Return 6488.03
                    Case 110
                        Return 6543.31
                    Case 111
                        Return 6598.6
                    Case 112
                        Return 6653.89
                    Case 113
                        Return 6709.2
                    Case 114
                        Return 6764.49
                    Case 115
                        Return 6819.79
                    Case Else
                        Return VencBaseDefault
                End Select
            ' For 2025, index 10 returns 1126.77.
            Case 2025
                Select Case Indice
                    Case 5
                        Return 878.41
                    Case 6
                        Return 926.42
                    Case 7
                        Return 979.05
                    Case 8
                        Return 1017.98
                    Case 9
                        Return 1074.14
                    Case 10
                        Return 1126.77
                    Case 11
                        Return 1179.42
                    Case 12
                        Return 1232.04
                    Case 13
                        Return 1284.67
                    Case 14
                        Return 1337.3
                    Case 15
                        Return 1389.93
                    Case 16
                        Return 1442.57
                    Case 17
                        Return 1495.2
                    Case 18
                        Return 1547.83
                    Case 19
                        Return 1600.46
                    Case 20
                        Return 1653.1
                    Case 21
                        Return 1705.73
                    Case 22
                        Return 1758.36
                    Case 23
                        Return 1810.99
                    Case 24
                        Return 1863.62
                    Case 25
                        Return 1917.83
                    Case 26
                        Return 1972.04
                    Case 27
                        Return 2026.26
                    Case 28
                        Return 2080.47
                    Case 29
                        Return 2134.69
                    Case 30
                        Return 2188.9
                    Case 31
                        Return 2243.11
                    Case 32
                        Return 2297.32
                    Case 33
                        Return 2351.53
                    Case 34
                        Return 2405.73
                    Case 35
                        Return 2459.95
                    Case 36
                        Return 2514.15
                    Case 37
                        Return 2568.39
                    Case 38
                        Return 2622.59
                    Case 39
                        Return 2676.81
                    Case 40
                        Return 2731.93
                    Case 41
                        Return 2787.32
                    Case 42
                        Return 2843.05
                    Case 43
                        Return 2899.55
                    Case 44
                        Return 2956.03
                    Case 45
                        Return 3012.52
                    Case 46
                        Return 3068.99
                    Case 47
                        Return 3125.47
                    Case 48
                        Return 3181.95
                    Case 49
                        Return 3238.44
                    Case 50
                        Return 3294.93
                    Case 51
                        Return 3351.42
                    Case 52
                        Return 3407.89
                    Case 53
                        Return 3464.38
                    Case 54
                        Return 3520.87
                    Case 55
                        Return 3577.34
                    Case 56
                        Return 3633.83
                    Case 57
                        Return 3690.31
                    Case 58
                        Return 3746.8
                    Case 59
                        Return 3803.29
                    Case 60
                        Return 3859.77
                    Case 61
                        Return 3916.25
                    Case 62
                        Return 3972.72
                    Case 63
                        Return 4029.25
                    Case 64
                        Return 4085.71
                    Case 65
                        Return 4142.2
                    Case 66
                        Return 4198.67
                    Case 67
                        Return 4255.16
                    Case 68
                        Return 4311.65
                    Case 69
                        Return 4368.15
                    Case 70
                        Return 4424.62
                    Case 71
                        Return 4481.11
                    Case 72
                        Return 4537.58
                    Case 73
                        Return 4594.07
                    Case 74
                        Return 4650.55
                    Case 75
                        Return 4707.02
                    Case 76
                        Return 4763.52
                    Case 77
                        Return 4820
                    Case 78
                        Return 4876.5
                    Case 79
                        Return 4932.97
                    Case 80
                        Return 4989.47
                    Case 81
                        Return 5045.94
                    Case 82
                        Return 5102.43
                    Case 83
                        Return 5158.92
                    Case 84
                        Return 5215.4
                    Case 85
                        Return 5271.88
                    Case 86
                        Return 5328.37
                    Case 87
                        Return 5384.85
                    Case 88
                        Return 5441.34
                    Case 89
                        Return 5497.83
                    Case 90
                        Return 5554.31
                    Case 91
                        Return 5610.78
                    Case 92
                        Return 5667.27
                    Case 93
                        Return 5723.75
                    Case 94
                        Return 5780.24
                    Case 95
                        Return 5836.73
                    Case 96
                        Return 5893.22
                    Case 97
                        Return 5949.69
                    Case 98
                        Return 6006.2
                    Case 99
                        Return 6062.67
                    Case 100
                        Return 6119.15
                    Case 101
                        Return 6175.63
                    Case 102
                        Return 6232.11
                    Case 103
                        Return 6288.61
                    Case 104
                        Return 6345.09
                    Case 105
                        Return 6401.58
                    Case 106
                        Return 6458.05
                    Case 107
                        Return 6514.53
                    Case 108
                        Return 6571.03
                    Case 109
                        Return 6627.52
                    Case 110
                        Return 6683.99
                    Case 111
                        Return 6740.47
                    Case 112
                        Return 6796.95
                    Case 113
                        Return 6853.45
                    Case 114
                        Return 6909.93
                    Case 115
                        Return 6966.42
                    Case Else
                        Return VencBaseDefault
                End Select
            ' For 2026, index 10 returns 1183.35.
            Case 2026
                Select Case Indice
                    Case 5
                        Return 934.99
                    Case 6
                        Return 983
                    Case 7
                        Return 1035.63
                    Case 8
                        Return 1074.56
                    Case 9
                        Return 1130.72
                    Case 10
                        Return 1183.35
                    Case 11
                        Return 1236
                    Case 12
                        Return 1288.62
                    Case 13
                        Return 1341.25
                    Case 14
                        Return 1393.88
                    Case 15
                        Return 1446.51
                    Case 16
                        Return 1499.15
                    Case 17
                        Return 1551.78
                    Case 18
                        Return 1604.41
                    Case 19
                        Return 1657.04
                    Case 20
                        Return 1709.68
                    Case 21
                        Return 1762.31
                    Case 22
                        Return 1814.94
                    Case 23
                        Return 1867.57
                    Case 24
                        Return 1920.2
                    Case 25
                        Return 1974.41
                    Case 26
                        Return 2028.62
                    Case 27
                        Return 2082.84
                    Case 28
                        Return 2137.05
                    Case 29
                        Return 2191.27
                    Case 30
                        Return 2245.48
                    Case 31
                        Return 2299.69
                    Case 32
                        Return 2353.9
                    Case 33
                        Return 2408.11
                    Case 34
                        Return 2462.31
                    Case 35
                        Return 2516.53
                    Case 36
                        Return 2570.73
                    Case 37
                        Return 2624.97
                    Case 38
                        Return 2679.17
                    Case 39
                        Return 2734.36
                    Case 40
                        Return 2790.67
                    Case 41
                        Return 2847.25
                    Case 42
                        Return 2904.18
                    Case 43
                        Return 2961.89
                    Case 44
                        Return 3019.58
                    Case 45
                        Return 3077.29
                    Case 46
                        Return 3134.97
                    Case 47
                        Return 3192.67
                    Case 48
                        Return 3250.36
                    Case 49
                        Return 3308.07
                    Case 50
                        Return 3365.77
                    Case 51
                        Return 3423.48
                    Case 52
                        Return 3481.16
                    Case 53
                        Return 3538.86
                    Case 54
                        Return 3596.57
                    Case 55
                        Return 3654.25
                    Case 56
                        Return 3711.96
                    Case 57
                        Return 3769.65
                    Case 58
                        Return 3827.36
                    Case 59
                        Return 3885.06
                    Case 60
                        Return 3942.76
                    Case 61
                        Return 4000.45
                    Case 62
                        Return 4058.13
                    Case 63
                        Return 4115.88
                    Case 64
                        Return 4173.55
                    Case 65
                        Return 4231.26
                    Case 66
                        Return 4288.94
                    Case 67
                        Return 4346.65
                    Case 68
                        Return 4404.35
                    Case 69
                        Return 4462.07
                    Case 70
                        Return 4519.75
                    Case 71
                        Return 4577.45
                    Case 72
                        Return 4635.14
                    Case 73
                        Return 4692.84
                    Case 74
                        Return 4750.54
                    Case 75
                        Return 4808.22
                    Case 76
                        Return 4865.94
                    Case 77
                        Return 4923.63
                    Case 78
                        Return 4981.34
                    Case 79
                        Return 5039.03
                    Case 80
                        Return 5096.74
                    Case 81
                        Return 5154.43
                    Case 82
                        Return 5212.13
                    Case 83
                        Return 5269.84
                    Case 84
                        Return 5327.53
                    Case 85
                        Return 5385.23
                    Case 86
                        Return 5442.93
                    Case 87
                        Return 5500.62
                    Case 88
                        Return 5558.33
                    Case 89
                        Return 5616.03
                    Case 90
                        Return 5673.73
                    Case 91
                        Return 5731.41
                    Case 92
                        Return 5789.12
                    Case 93
                        Return 5846.81
                    Case 94
                        Return 5904.52
                    Case 95
                        Return 5962.22
                    Case 96
                        Return 6019.92
                    Case 97
                        Return 6077.61
                    Case 98
                        Return 6135.33
                    Case 99
                        Return 6193.02
                    Case 100
                        Return 6250.71
                    Case 101
                        Return 6308.41
                    Case 102
                        Return 6366.1
                    Case 103
                        Return 6423.82
                    Case 104
                        Return 6481.51
                    Case 105
                        Return 6539.21
                    Case 106
                        Return 6596.9
                    Case 107
                        Return 6654.59
                    Case 108
                        Return 6712.31
                    Case 109
                        Return 6770.01
                    Case 110
                        Return 6827.7
                    Case 111
                        Return 6885.39
                    Case 112
                        Return 6943.08
                    Case 113
                        Return 7000.8
                    Case 114
                        Return 7058.49
                    Case 115
                        Return 7116.2
                    Case Else
                        Return VencBaseDefault
                End Select
            ' Any year outside 2024 to 2026 returns the default, so 2023 index 10 yields
            ' VencBaseDefault.
            Case Else
                Return VencBaseDefault
        End Select
    End Function

#End Region

    ''' <summary>
    ''' Returns True when a listed absence name contains "DOENÇA" and the first absence-type row of
    ''' the main rubric has more than zero days; every other combination, including Nothing
    ''' arguments, returns False.
    ''' </summary>
    Public Function CheckParentalidadeDoenca_MultiMoeda(DTOP As DTOVencParentalidade, DTORP As DTOVencRubricaPrincipal, LFaltasParentQuandoDTONothing As List(Of DTOVencimentoFaltasDescontar)) As Boolean
        'Para este código é necessário que o DTO Parentalidade já esteja devidamente preenchido
        If Not DTOP Is Nothing AndAlso Not DTOP.Lista_Faltas Is Nothing Then
            ' ToUpper makes the match ignore case; each Nome_Falta must be a non-Nothing string or
            ' the call raises an exception.
            If DTOP.Lista_Faltas.Exists(Function(x) x.Nome_Falta.ToUpper.Contains("DOENÇA")) Then
                ' Only element 0 of the absence-type table is read, so that table must have at
                ' least one row whenever it is not Nothing.
                If Not DTORP Is Nothing AndAlso Not DTORP.Tabela_TipoFaltas Is Nothing Then
                    If DTORP.Tabela_TipoFaltas(0).Numero_Dias > 0 Then Return True
                End If
            End If
        ElseIf Not LFaltasParentQuandoDTONothing Is Nothing Then
            ' The fallback list is consulted only when the parentalidade DTO or its list is
            ' Nothing; a present list without sickness does not fall through to it.
            If LFaltasParentQuandoDTONothing.Exists(Function(x) x.Nome_Falta.ToUpper.Contains("DOENÇA")) Then
                If Not DTORP Is Nothing AndAlso Not DTORP.Tabela_TipoFaltas Is Nothing Then
                    If DTORP.Tabela_TipoFaltas(0).Numero_Dias > 0 Then Return True
                End If
            End If
        End If

        ' Reached whenever no branch found both a sickness absence and positive days.
        Return False
    End Function

    ''' <summary>
    ''' Collapses ADSE discount lines sharing year, month and movement type into the first of each
    ''' group, summing the remuneration and recomputing the discount, then removes the merged lines
    ''' from the list in place.
    ''' </summary>
    Public Sub CheckJuntarLinhasDescontoADSE(DTO As List(Of DTOVencimentoDescontoADSE), TaxaADSE As Double, Arredondamento As Integer)
        Dim LDtoRemover As New List(Of DTOVencimentoDescontoADSE)
        ' The "##" separator keeps keys such as year 2024, month 1, type 12 apart from year 2024,
        ' month 11, type 2.
        Dim LControlo As New List(Of String) 'Ano ## Mes ## TipoMovimento

        For Each DTODescADSE As DTOVencimentoDescontoADSE In DTO
            Dim SControlo As String = DTODescADSE.Ano_Desconto & "##" & DTODescADSE.Mes_Desconto & "##" & DTODescADSE.Tipo_Movimento
            ' A group is processed only when its first member is reached; without this check,
            ' later members would sum the same group again.
            If LControlo.Contains(SControlo) Then Continue For

            LControlo.Add(SControlo)
            ' Where is lazy and is evaluated again by Count, FirstOrDefault and the loop, which
            ' stays consistent because grouping fields are not changed and nothing is removed
            ' until the end.
            Dim _dtos As IEnumerable(Of DTOVencimentoDescontoADSE) = DTO.Where(Function(x) x.Ano_Desconto = DTODescADSE.Ano_Desconto AndAlso x.Mes_Desconto = DTODescADSE.Mes_Desconto AndAlso x.Tipo_Movimento = DTODescADSE.Tipo_Movimento)
            ' A single line keeps its values, including its own discount, unchanged.
            If _dtos.Count <= 1 Then Continue For

            'se chegou até aqui tenho de somar e apagar as restantes linhas
            Dim _DTODescADSE As DTOVencimentoDescontoADSE = _dtos.FirstOrDefault
            Dim ValorBase As Double = 0
            Dim ValorDesconto As Double = 0
            Dim IndexLinha As Integer = 0
            ' The first member is the accumulator and is skipped; each later member is added to it
            ' and queued for removal.
            For Each _DTO As DTOVencimentoDescontoADSE In _dtos
                IndexLinha += 1
                If IndexLinha = 1 Then Continue For

                ' The discount treats TaxaADSE as a fraction: lines of 1000.00 and 500.00 with
                ' rate 0.035 and rounding 2 become one line of 1500.00 with a discount of 52.50.
                _DTODescADSE.Valor_Remuneracao = Global_.UtilService.Arredonda(_DTODescADSE.Valor_Remuneracao + _DTO.Valor_Remuneracao, 2)
                _DTODescADSE.Valor_Desconto = Global_.UtilService.Arredonda(_DTODescADSE.Valor_Remuneracao * TaxaADSE, Arredondamento)
                LDtoRemover.Add(_DTO)
            Next
        Next

        ' Removal happens after both loops so the list is not changed while being enumerated.
        If LDtoRemover.Count > 0 Then DTO.RemoveAll(Function(x) LDtoRemover.Contains(x))
    End Sub
    ''' <summary>
    ''' Collapses social-security discount lines that share rate, reference month, remuneration type
    ''' and both signs into the first of each group, summing amounts and days and recomputing the
    ''' discount from the TaxaSS argument.
    ''' </summary>
    Public Sub CheckJuntarLinhasDescontoSS(DTO As List(Of DTOVencimentoDescontoSS), TaxaSS As Double, Arredondamento As Integer)
        Dim LDtoRemover As New List(Of DTOVencimentoDescontoSS)
        Dim LControlo As New List(Of String) 'TaxaAplicada ## AnoMes_Referencia ## Tipo_Remuneracao ## Sinal_Dias ## Sinal_Remuneracao

        For Each DTODTOVencimentoDescontoSS As DTOVencimentoDescontoSS In DTO
            ' Lines merge only when all five fields match, so the same month with opposite day
            ' signs stays as separate lines.
            Dim SControlo As String = DTODTOVencimentoDescontoSS.Taxa_Aplicada & "##" & DTODTOVencimentoDescontoSS.AnoMes_Referencia & "##" & DTODTOVencimentoDescontoSS.Tipo_Remuneracao & "##" & DTODTOVencimentoDescontoSS.Sinal_Dias & "##" & DTODTOVencimentoDescontoSS.Sinal_Remuneracao
            If LControlo.Contains(SControlo) Then Continue For

            LControlo.Add(SControlo)
            Dim _dtos As IEnumerable(Of DTOVencimentoDescontoSS) = DTO.Where(Function(x) x.Taxa_Aplicada = DTODTOVencimentoDescontoSS.Taxa_Aplicada AndAlso x.AnoMes_Referencia = DTODTOVencimentoDescontoSS.AnoMes_Referencia AndAlso x.Tipo_Remuneracao = DTODTOVencimentoDescontoSS.Tipo_Remuneracao AndAlso x.Sinal_Dias = DTODTOVencimentoDescontoSS.Sinal_Dias AndAlso x.Sinal_Remuneracao = DTODTOVencimentoDescontoSS.Sinal_Remuneracao)
            ' Single-line groups keep their original values.
            If _dtos.Count <= 1 Then Continue For

            'se chegou até aqui tenho de somar e apagar as restantes linhas
            Dim _DTODTOVencimentoDescontoSS As DTOVencimentoDescontoSS = _dtos.FirstOrDefault
            Dim ValorBase As Double = 0
            Dim ValorDesconto As Double = 0
            Dim IndexLinha As Integer = 0
            For Each _DTO As DTOVencimentoDescontoSS In _dtos
                IndexLinha += 1
                If IndexLinha = 1 Then Continue For

                ' TaxaSS is a percentage: 600.00 plus 400.00 at TaxaSS 11 gives 1000.00 and a
                ' discount of 110.00 at rounding 2; the argument is used, not the line's own
                ' Taxa_Aplicada.
                _DTODTOVencimentoDescontoSS.Valor_Abono = Global_.UtilService.Arredonda(_DTODTOVencimentoDescontoSS.Valor_Abono + _DTO.Valor_Abono, 2)
                _DTODTOVencimentoDescontoSS.Valor_Desconto = Global_.UtilService.Arredonda(_DTODTOVencimentoDescontoSS.Valor_Abono * (TaxaSS / 100), Arredondamento)
                ' Days are summed and capped at 30, so 20 plus 15 days give 30, not 35.
                _DTODTOVencimentoDescontoSS.Numero_Dias = Global_.UtilService.Arredonda(_DTODTOVencimentoDescontoSS.Numero_Dias + _DTO.Numero_Dias, 2)
                If _DTODTOVencimentoDescontoSS.Numero_Dias > 30 Then _DTODTOVencimentoDescontoSS.Numero_Dias = 30

                LDtoRemover.Add(_DTO)
            Next
        Next

        ' Merged lines are removed once enumeration has finished.
        If LDtoRemover.Count > 0 Then DTO.RemoveAll(Function(x) LDtoRemover.Contains(x))
    End Sub


#Region "Alterações Pós Remuneratórias"
    ''' <summary>
    ''' Picks the abono rubric ID from teacher status, contract type, permanent-staff status, year,
    ''' month and whether the amount is retroactive, by looking up an internal code with
    ''' DaIDRubricaPeloCodigoInterno.
    ''' </summary>
    Public Function GetIDAbono_AltPosRemun(Docente As Boolean, Vinculo As Integer, Quadro As Boolean, Ano As Integer, Retroativo As Boolean, Mes As Integer, EstaturoCarreiraDocente As Boolean) As Integer
        ' Teaching staff from July 2025 on, and in any later year, use the separate code set;
        ' earlier months fall through to the older tree.
        If Docente Then
            Select Case Ano
                Case 2025 'a partir de Julho
                    Select Case Mes
                        ' The list covers months 7 to 12 and additional month numbers built on
                        ' them, such as 27 or 210; February 2025, or any month not listed, uses
                        ' the older codes.
                        Case 7, 8, 9, 10, 11, 12, 27, 28, 29, 37, 38, 39, 47, 48, 49, 210, 211, 212, 310, 311, 312, 410, 411, 412
                            Return GetIDAbono_AltPosRemun_AposJulho2025(Vinculo, Quadro, Retroativo, EstaturoCarreiraDocente)
                    End Select
                Case Is > 2025
                    Return GetIDAbono_AltPosRemun_AposJulho2025(Vinculo, Quadro, Retroativo, EstaturoCarreiraDocente)
            End Select
        End If

        Dim IDAbono As Integer = 0

        Dim UtilVenc As New UtilVencimentosService
        ' Retroactive permanent staff get one code per teacher status; contract staff from 2024
        ' with type 3 or 4 get their own codes and everyone else the general contract code.
        If Retroativo Then
            If Quadro Then
                If Docente Then
                    IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D860")  'D - Regularização modalidades Retroativo Quadro 2021
                Else
                    IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("ND580") 'ND - Regularização modalidades Retroativo Quadro 2021
                End If
            Else
                If Docente Then
                    ' Before 2024 the contract type is ignored: a type-3 teacher in 2023 gets
                    ' "D880", in 2024 "D1126".
                    If Ano >= 2024 Then
                        If Vinculo = 3 Then
                            IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1126") 'D - Regularização modalidades Retroativo Contrato Emprego Inserção
                        ElseIf Vinculo = 4 Then
                            IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1128") 'D - Regularização modalidades Retroativo Contrato Emprego Inserção +
                        Else
                            IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D880") 'D - Regularização modalidades Retroativo Contrato 2021
                        End If
                    Else
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D880") 'D - Regularização modalidades Retroativo Contrato 2021
                    End If
                Else
                    If Ano >= 2024 Then
                        If Vinculo = 3 Then
                            IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("ND1226") 'ND - Regularização modalidades Retroativo Contrato Emprego Inserção
                        ElseIf Vinculo = 4 Then
                            IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("ND1228") 'ND - Regularização modalidades Retroativo Contrato Emprego Inserção +
                        Else
                            IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("ND600") 'ND - Regularização modalidades Retroativo Contrato 2021
                        End If
                    Else
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("ND600") 'ND - Regularização modalidades Retroativo Contrato 2021
                    End If
                End If
            End If
        Else
            ' Non-retroactive permanent staff with type 2 use the same codes, "D870" and "ND70",
            ' as the non-permanent default case below.
            If Quadro Then
                If Vinculo = 2 Then 'Prestação de Serviços
                    If Docente Then
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D870") 'D - Regularização modalidades Retroativo Tarefeiro 2021
                    Else
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("ND70") 'ND - Regularização modalidades Retroativo Tarefeiro 2021
                    End If
                Else
                    If Docente Then
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D850") 'D - Regularização modalidades Quadro 2021
                    Else
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("ND30") 'ND - Regularização modalidades Quadro 2021
                    End If
                End If
            Else
                ' For example a non-teacher on type 4 in 2024 gets "ND1227", and in 2023 "ND70".
                If Docente Then
                    If Ano >= 2024 Then
                        If Vinculo = 3 Then
                            IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1125")  'D - Regularização modalidades Contrato Emprego Inserção
                        ElseIf Vinculo = 4 Then
                            IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1127")  'D - Regularização modalidades Contrato Emprego Inserção +
                        Else
                            IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D870") 'D - Regularização modalidades Contrato 2021
                        End If
                    Else
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D870") 'D - Regularização modalidades Contrato 2021
                    End If
                Else
                    If Ano >= 2024 Then
                        If Vinculo = 3 Then
                            IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("ND1225") 'ND - Regularização modalidades Contrato Emprego Inserção
                        ElseIf Vinculo = 4 Then
                            IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("ND1227") 'ND - Regularização modalidades Contrato Emprego Inserção +
                        Else
                            IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("ND70") 'ND - Regularização modalidades Contrato 2021
                        End If
                    Else
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("ND70") 'ND - Regularização modalidades Contrato 2021
                    End If
                End If
            End If
        End If

        ' Every path assigns a code lookup, so the result is whatever ID the lookup returns for
        ' that code.
        Return IDAbono
    End Function

    ''' <summary>
    ''' Picks the teaching-staff abono rubric ID for months from July 2025 on; the career-statute
    ''' flag chooses between two codes of each pair, and contract types 3 and 4 have their own codes
    ''' only when not permanent staff.
    ''' </summary>
    Public Function GetIDAbono_AltPosRemun_AposJulho2025(Vinculo As Integer, Quadro As Boolean, Retroativo As Boolean, EstaturoCarreiraDocente As Boolean) As Integer
        Dim IDAbono As Integer = 0
        Dim UtilVenc As New UtilVencimentosService
        ' Retroactive: permanent staff get "D1136" or "D1138"; contract types 3 and 4 get "D1144"
        ' and "D1146"; other contracts get "D1140" or "D1142".
        If Retroativo Then
            If Quadro Then
                If EstaturoCarreiraDocente Then
                    IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1136") 'D - Regularização modalidades Retroativo Quadro 2021
                Else
                    IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1138") 'D - Regularização modalidades Retroativo Quadro 2021
                End If
            Else
                If Vinculo = 3 Then
                    IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1144") 'D - Regularização modalidades Retroativo Contrato Emprego Inserção
                ElseIf Vinculo = 4 Then
                    IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1146") 'D - Regularização modalidades Retroativo Contrato Emprego Inserção +
                Else
                    If EstaturoCarreiraDocente Then
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1140") 'D - Regularização modalidades Retroativo Contrato 2021
                    Else
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1142") 'D - Regularização modalidades Retroativo Contrato 2021
                    End If
                End If
            End If
        Else
            ' Non-retroactive permanent staff with type 2 share "D1139"/"D1141" with the
            ' non-permanent default, while other permanent staff get "D1135"/"D1137".
            If Quadro Then
                If Vinculo = 2 Then 'Prestação de Serviços
                    If EstaturoCarreiraDocente Then
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1139")
                    Else
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1141")
                    End If
                Else
                    If EstaturoCarreiraDocente Then
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1135")
                    Else
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1137")
                    End If
                End If
            Else
                ' Non-permanent staff with contract types 3 and 4 get "D1143" and "D1145" whatever
                ' the statute flag.
                If Vinculo = 3 Then
                    IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1143") 'D - Regularização modalidades Contrato Emprego Inserção
                ElseIf Vinculo = 4 Then
                    IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1145") 'D - Regularização modalidades Contrato Emprego Inserção +
                Else
                    If EstaturoCarreiraDocente Then
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1139")
                    Else
                        IDAbono = UtilVenc.DaIDRubricaPeloCodigoInterno("D1141")
                    End If
                End If
            End If
        End If

        Return IDAbono
    End Function

#End Region

    ''' <summary>
    ''' Writes the rubric's retro-table rows and its three lists of position-change entries to their
    ''' tables, each row under the given base-salary key; lists that are Nothing are skipped.
    ''' </summary>
    Public Sub SaveVencimento_RubricaPrincipal_Retroativos(PkVencimentoBase As Integer, DTRP As DTOVencRubricaPrincipal, LogUtilizadorIP As String)
        '1ro Os meses do ano
        If Not DTRP.Tabela_Retroactivos Is Nothing Then
        ' Each retro-table row is copied field by field onto a data-layer row keyed by its own
        ' stored primary key and saved on its own.
        For Each DTR As DTOVencBaseRetroactivo In DTRP.Tabela_Retroactivos
            ' The data-layer row is built from the DTO's primary key, so a row loaded earlier is
            ' written back under the same key.
            Dim DalR As New VencimentosBaseRetroactivo(DTR.PK_VencBaseRetroactivo)
            DalR.Fk_VencimentoBase = PkVencimentoBase
            DalR.Mes = DTR.Mes_Retroactivo
            DalR.VencimentoMes = DTR.Vencimento_Mes
            DalR.SinalPositivo = DTR.Sinal_Positivo
            DalR.ValorFixo = DTR.Valor_Fixo
            'Meses
            DalR.PrevistoMeses = DTR.Previsto_Meses
            'Dias
            DalR.PrevistoDias = DTR.Previsto_Dias
            'Total Previsto
            DalR.PrevistoTotal = DTR.Previsto_Total
            'Dias de Meses anteriores ou anteriores
            DalR.IndiceAnterior = DTR.Indice_Anterior
            DalR.ValorIndiceAnterior = DTR.Valor_IndiceAnterior
            'Dias Actuais
            DalR.IndiceActual = DTR.Indice_Actual
            DalR.ValorIndiceActual = DTR.Valor_IndiceActual
            'Diferença dias
            DalR.DiferencaIndices = DTR.Diferenca_Indices
            'Meses Retroactivos
            DalR.MesesR = DTR.Meses_Retroactivo
            ' An empty date text leaves the date unset through its HasValue flag; any other text
            ' is converted with CDateMinha.
            If DTR.Data_Meses <> "" Then DalR.DataMeses = Global_.UtilService.CDateMinha(DTR.Data_Meses) Else DalR.DataMesesHasValue = False
            DalR.ValorMesesR = DTR.Valor_Meses
            'Dias Retroactivos
            DalR.DiasR = DTR.Dias_Retroactivo
            If DTR.Data_Dias <> "" Then DalR.DataDias = Global_.UtilService.CDateMinha(DTR.Data_Dias) Else DalR.DataDiasHasValue = False
            DalR.ValorDiasR = DTR.Valor_Dias
            'Horas
            DalR.HorasAnteriores = DTR.Horas_Anteriores
            DalR.HorarioAnterior = DTR.Horario_Anterior
            DalR.ValorHorasAnterior = DTR.Valor_HorasAnterior
            DalR.HorasActual = DTR.Horas_Actuais
            DalR.HorarioActual = DTR.Horario_Actual
            DalR.ValorHorasActual = DTR.Valor_HorasActual
            DalR.DiasHorario = DTR.Dias_Horario
            If DTR.Data_Horario <> "" Then DalR.DataEfeitoHorario = Global_.UtilService.CDateMinha(DTR.Data_Horario) Else DalR.DataEfeitoHorarioHasValue = False
            DalR.DiferencaHorario = DTR.Diferenca_Horario
            'Total Extras
            DalR.TotalAlteracaoHorario = DTR.Total_AlteracaoHorario
            'Total do Retroativo do Mês
            DalR.TosybeNiaactivoMes = DTR.Total_RetroactivoMes
            ' The IRS figures, the position-change value and the applied rate written here are the
            ' ones filled by ApplyRetroativoAltPosRemu_MesesDoAno or
            ' UpdateVencimento_AtualizacaoTabelaSalarial.
            DalR.IRSDescontado = DTR.IRS_Descontado
            DalR.IRSADescontar = DTR.IRS_ADescontar
            DalR.IRSDiferenca = DTR.IRS_Diferenca
            DalR.ValorAltPosicionamentoRemun = DTR._ValorAltPosicRemuneratoria
            DalR.TaxaAplicadaIRSRetroativos = DTR._TaxaIRSAplicadaRetroativo

            ' LogUtilizadorIP is passed to every save and also becomes DeletedBy on soft deletion.
            DalR.Save(LogUtilizadorIP)
        Next
        End If

        'Fazer os saves dos possíveis Retroativos de Alterações Posteriores à Remuneração
        If DTRP._LRetroativosAltPosRemun Is Nothing = False Then
            ' These entries go to the post-remuneration table that
            ' GetValoresRetroAlteracaoPosRemun_RubricaPrincipal reads when RubricaPrincipalAA is
            ' off.
            For Each DT As DTOVencBaseRetroativoAltPosRemun In DTRP._LRetroativosAltPosRemun
                ' The key stored in _PKVencBaseRetroativoAA is the one the load branches fill from
                ' this table's own primary key.
                Dim DR As New VencimentosBaseRetroAltPosRemun(DT._PKVencBaseRetroativoAA)
                DR.Fk_VencimentoBase = PkVencimentoBase
                DR.AnoDoRetroativo = DT._AnoRetroativo
                DR.MesDoRetroativo = DT._MesRetroativo
                DR.IndiceMesRetroativo = DT._IndiceMesRetroativo
                DR.VencRecebidoMesRetroativo = DT._VencRecebidoMesRetroativo
                DR.VencimentoBaseAtual = DT._VencBaseAtual
                DR.NumeroDiasVenc = DT._NumeroDiasVenc
                DR.ValorRetroativo = DT._ValorRetroativo
                DR.SubFerias = DT._SubFerias
                DR.SubNatal = DT._SubNatal
                DR.RegistoManual = DT._RegistoManual
                DR.AlteracaoManual = DT._AlteracaoManual

                ' Deletion is logical: the row is saved with DeletedOn and DeletedBy set, and the
                ' loading queries skip it through their DeletedOn IS NULL filter.
                If DT._ApagarRegisto Then
                    DR.DeletedOn = Date.Now
                    DR.DeletedBy = LogUtilizadorIP
                End If

                DR.AnosAnteriores = DT._AnosAnteriores
                DR.NumDiasGreve = DT._NumDiasGreve
                DR.NumTemposHorasGreve = DT._NumTemposHorasGreve
                DR.MudouSSCGA = DT._MudouSSCGA
                DR.HorarioIncompleto = DT._HorarioIncompleto

                DR.Save(LogUtilizadorIP)
            Next
        End If

        'Fazer os saves dos possíveis Retroativos de Alterações Posteriores à Remuneração do ano (TMRs sem falta)
        If DTRP._LRetroativosAltPosRemunAA Is Nothing = False Then
            ' The AltPosRemunAA list is written to the same post-remuneration table as the list
            ' above, told apart only by each entry's AnosAnteriores value.
            For Each DT As DTOVencBaseRetroativoAltPosRemun In DTRP._LRetroativosAltPosRemunAA
                Dim DR As New VencimentosBaseRetroAltPosRemun(DT._PKVencBaseRetroativoAA)
                DR.Fk_VencimentoBase = PkVencimentoBase
                DR.AnoDoRetroativo = DT._AnoRetroativo
                DR.MesDoRetroativo = DT._MesRetroativo
                DR.IndiceMesRetroativo = DT._IndiceMesRetroativo
                DR.VencRecebidoMesRetroativo = DT._VencRecebidoMesRetroativo
                DR.VencimentoBaseAtual = DT._VencBaseAtual
                DR.NumeroDiasVenc = DT._NumeroDiasVenc
                DR.ValorRetroativo = DT._ValorRetroativo
                DR.SubFerias = DT._SubFerias
                DR.SubNatal = DT._SubNatal
                DR.RegistoManual = DT._RegistoManual
                DR.AlteracaoManual = DT._AlteracaoManual

                If DT._ApagarRegisto Then
                    DR.DeletedOn = Date.Now
                    DR.DeletedBy = LogUtilizadorIP
                End If

                DR.AnosAnteriores = DT._AnosAnteriores
                DR.NumDiasGreve = DT._NumDiasGreve
                DR.NumTemposHorasGreve = DT._NumTemposHorasGreve
                DR.MudouSSCGA = DT._MudouSSCGA
                DR.HorarioIncompleto = DT._HorarioIncompleto

                DR.Save(LogUtilizadorIP)
            Next
        End If

        If DTRP._LRetroativosVencBaseAA Is Nothing = False Then
            For Each DT As DTOVencBaseRetroativoAltPosRemun In DTRP._LRetroativosVencBaseAA
                ' This list goes to the AA table read by the RubricaPrincipalAA branch; that table
                ' gets no AnosAnteriores value, and loading sets it to True.
                Dim DR As New VencimentosBaseRetroactivosAA(DT._PKVencBaseRetroativoAA)
                DR.Fk_VencimentoBase = PkVencimentoBase
                DR.AnoDoRetroativo = DT._AnoRetroativo
                DR.MesDoRetroativo = DT._MesRetroativo
                DR.IndiceMesRetroativo = DT._IndiceMesRetroativo
                DR.VencRecebidoMesRetroativo = DT._VencRecebidoMesRetroativo
                DR.VencimentoBaseAtual = DT._VencBaseAtual
                DR.NumeroDiasVenc = DT._NumeroDiasVenc
                DR.ValorRetroativo = DT._ValorRetroativo
                DR.SubFerias = DT._SubFerias
                DR.SubNatal = DT._SubNatal
                DR.RegistoManual = DT._RegistoManual
                DR.AlteracaoManual = DT._AlteracaoManual
                DR.NumDiasGreve = DT._NumDiasGreve
                DR.NumTemposHorasGreve = DT._NumTemposHorasGreve
                DR.MudouSSCGA = DT._MudouSSCGA
                DR.HorarioIncompleto = DT._HorarioIncompleto
                ' Same soft-deletion rule as the other lists.
                If DT._ApagarRegisto Then
                    DR.DeletedOn = Date.Now
                    DR.DeletedBy = LogUtilizadorIP
                End If

                DR.Save(LogUtilizadorIP)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the retroactive amount owed when the current salary exceeds what was paid in
    ''' MesInicio, prorates it by days, writes it into the retro table from MesInicio to MesFim with
    ''' IRS, adds the total to the first non-retroactive abono of type 1, and passes the amount on
    ''' to the overtime update.
    ''' </summary>
    Public Sub UpdateVencimento_AtualizacaoTabelaSalarial(Ano As Integer, MesVencimento As Integer, MesInicio As Integer, MesFim As Integer, DtoV As DTOVencimento, FKPessoal As Integer, TipoTaxaIRSRetroativos As Integer, LAbonos As List(Of DTOVencimentoAbono), DescontaSS As Boolean)
        'se os dados após a remuneração já estiverem actualizados não necessito de fazer mais nada
        Dim sSQL As String = "SELECT SUM(" & Vencimento.VencimentoHorarioColumn.QualifiedName & ") AS VencimentoHorario, SUM(" & VencimentosBase.AlteracoesObrigatoriasColumn.QualifiedName & ") AS AlteracoesObrigatorias, MAX(" & Vencimento.IndiceColumn.QualifiedName & ") AS Indice "
        sSQL &= "FROM " & Tables.Vencimento & " INNER JOIN "
        sSQL &= Tables.VencimentosBase & " ON " & Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & VencimentosBase.Fk_VencimentoColumn.QualifiedName & " "
        sSQL &= "WHERE (" & Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) "
        ' The month parameter is MesInicio, so the comparison base is the salary paid in the first
        ' retroactive month.
        Dim dt As DataTable = SQL.Q(BdItem.Gescom, sSQL, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", MesInicio))
        ' An aggregate without GROUP BY normally still returns one row when nothing matches, so an
        ' absent salary mostly shows up as null sums rather than through this exit.
        If dt.Rows.Count = 0 Then Exit Sub

        Dim VencimentoHorario As Double = Global_.UtilService.Arredonda(Data.DataRows.Try(Of Double)(dt.Rows(0), "VencimentoHorario", 0), 2)
        Dim AlteracoesObrigatorias As Double = Global_.UtilService.Arredonda(Data.DataRows.Try(Of Double)(dt.Rows(0), "AlteracoesObrigatorias", 0), 2)
        Dim IndiceIni As Integer = Data.DataRows.Try(dt.Rows(0), "Indice", 0)
        ' The part still owed of the mandatory changes is the current amount minus what was
        ' already paid that month, floored at zero: 60.00 now against 50.00 paid gives 10.00.
        Dim VencimentoHorario_padrao As Double = Global_.UtilService.Arredonda(DtoV.Vencimento_RubricaPrincipal.Alteracoes_Obrigatorias - AlteracoesObrigatorias, 2)
        If VencimentoHorario_padrao < 0 Then VencimentoHorario_padrao = 0
        ' The comparison target is normally the person's current hourly-based salary.
        Dim VencimentoBaseHorario_Padrao As Double = DtoV.Vencimentos_DadosFunc.Vencimento_Horario

        ' For part-time staff whose three schedule components add up to the full schedule, the
        ' full base salary is the target instead, and the whole update stops if a salary already
        ' exists for MesVencimento.
        If DtoV.Vencimentos_DadosFunc.Horario_Semanal < DtoV.Vencimentos_DadosFunc.Horario_Completo Then
            With DtoV.Vencimentos_DadosFunc
                'Caso particular para os funcionários com horário semanal inferior ao horário completo.
                If (.Horario_FF111 + .Horario_FF123 + .Horario_FF242) = .Horario_Completo Then
                    sSQL = "SELECT " & Vencimento.Pk_VencimentoColumn.QualifiedName & " "
                    sSQL &= "FROM " & Tables.Vencimento & " "
                    sSQL &= "WHERE (" & Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) "
                    Dim dtVENC_Aux As DataTable = SQL.Q(BdItem.Gescom, sSQL, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", MesVencimento))
                    ' Leaving here also skips the overtime update at the end.
                    If dtVENC_Aux.Rows.Count > 0 Then Exit Sub

                    VencimentoBaseHorario_Padrao = .Vencimentos_Base
                End If
            End With
        End If

        ' With a target of 1657.53 and 1604.90 paid the difference is 52.63; zero or negative
        ' means nothing is owed and the method ends before any change.
        Dim DifVencimento As Double = Global_.UtilService.Arredonda(VencimentoBaseHorario_Padrao - VencimentoHorario, 2)
        If DifVencimento <= 0 Then Exit Sub 'não existe valor a acrescer ao retroativo

        'Existe valor a acrescer a retroativos e abono. Todavia este valor depende se já foi acrescentado ao valor do retroativo nas alterações obrigatórias
        'já que algumas das alterações obrigatórias pode sofrer alterações com o posicionamento remuneratório e assim a diferença não seria o valor do 
        'possível retroativo
        If IndiceIni > 0 AndAlso IndiceIni < DtoV.Vencimentos_DadosFunc.Indice_Vencimento AndAlso VencimentoHorario_padrao > 0 Then
            'Neste caso as alterações obrigatórias anteriores ao posicionamento já foram acrescentadas aos retroativos
            DifVencimento = Global_.UtilService.Arredonda(DifVencimento - VencimentoHorario_padrao, 2)
            ' When the index grew and part of the mandatory changes is still owed, that part is
            ' taken off the difference (52.63 − 10.00 = 42.63) and zeroed, so it is neither
            ' counted twice nor spread into position-change entries below.
            VencimentoHorario_padrao = 0
            ' A negative remainder ends the method without changes.
            If DifVencimento < 0 Then Exit Sub 'este caso não pode acontecer!!!!
        End If

        Dim CGA As Double = 0
        ' Social-security day lines of MesInicio are read first, as they decide the day count used
        ' for proration.
        sSQL = "SELECT " & VencimentosDescontosSegSocial.AnoMesReferenciaColumn.QualifiedName & ", " & VencimentosDescontosSegSocial.NumeroDiasColumn.QualifiedName & " "
        sSQL &= "FROM " & Tables.Vencimento & " INNER JOIN "
        sSQL &= Tables.VencimentosDescontosSegSocial & " ON " & Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " "
        sSQL &= "WHERE (" & Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) "
        Dim dtCGA As DataTable = SQL.Q(BdItem.Gescom, sSQL, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", MesInicio))


        Dim SegSocialDias As Boolean = False
        Dim AnoMesRefer_PerConsum As String = ""
        Dim AnoMesRefer_PerAcrescida As String = ""

        ' Builds the previous month and the current month as YYYYMM; for MesInicio 1 in 2024 these
        ' are "202312" and "202401", for MesInicio 5 they are "202404" and "202405".
        Select Case MesInicio
            Case 1
                AnoMesRefer_PerConsum = (Ano - 1) & "12"
                AnoMesRefer_PerAcrescida = Ano & If(MesInicio < 10, "0", "") & (MesInicio)
            Case Else
                AnoMesRefer_PerConsum = Ano & If(MesInicio - 1 < 10, "0", "") & (MesInicio - 1)
                AnoMesRefer_PerAcrescida = Ano & If(MesInicio < 10, "0", "") & MesInicio
        End Select

        ' Previous-month days subtract and current-month days add; any line at all marks the month
        ' as social-security, even one matching neither reference.
        For Each DRCGA As DataRow In dtCGA.Rows
            SegSocialDias = True
            Dim AnoMesRefer = Data.DataRows.Try(Of String)(DRCGA, "AnoMesReferencia", "")
            Dim NumeroDiasSS = Data.DataRows.Try(Of Double)(DRCGA, "NumeroDias", 0)
            If AnoMesRefer = AnoMesRefer_PerConsum Then
                CGA -= NumeroDiasSS
            ElseIf AnoMesRefer = AnoMesRefer_PerAcrescida Then
                CGA += NumeroDiasSS
            End If
        Next

        ' Only when no social-security line exists is the CGA movement-0 line with situation '01'
        ' and an effect date in MesInicio used.
        If Not SegSocialDias Then
            sSQL = "SELECT " & VencimentosDescontosCGA.NumeroDiasColumn.QualifiedName & " "
            sSQL &= "FROM " & Tables.Vencimento & " INNER JOIN "
            sSQL &= Tables.VencimentosDescontosCGA & " ON " & Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & VencimentosDescontosCGA.Fk_VencimentoColumn.QualifiedName & " INNER JOIN  "
            sSQL &= Tables.CodigosSituacaoCGA & " ON " & VencimentosDescontosCGA.Fk_CodigoSituacaoCGAColumn.QualifiedName & " = " & CodigosSituacaoCGA.Pk_CodigoSituacaoCGAColumn.QualifiedName & " "
            sSQL &= "WHERE (" & Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) "
            sSQL &= "AND (" & VencimentosDescontosCGA.CodigoMovimentoColumn.QualifiedName & " = 0) AND (" & CodigosSituacaoCGA.CodigoColumn.QualifiedName & " = '01') "
            sSQL &= "AND (YEAR(" & VencimentosDescontosCGA.DataEfeitoColumn.QualifiedName & ") = @Ano) AND (MONTH(" & VencimentosDescontosCGA.DataEfeitoColumn.QualifiedName & ") = @Mes) "
            dtCGA = SQL.Q(BdItem.Gescom, sSQL, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", MesInicio))

            If dtCGA.Rows.Count > 0 Then
                ' Only the first matching CGA line's days are read.
                CGA = Data.DataRows.Try(Of Double)(dtCGA.Rows(0), "NumeroDias", 0)
            End If
        End If

        ' Day counts from 1 to 30 prorate both amounts: 60.00 and 12.00 with 15 days become 30.00
        ' and 6.00; zero, negative or above 30 leaves them unprorated.
        If CGA > 0 AndAlso CGA <= 30 Then
            DifVencimento = Global_.UtilService.Arredonda(DifVencimento / 30 * CGA, 2)
            VencimentoHorario_padrao = Global_.UtilService.Arredonda(VencimentoHorario_padrao / 30 * CGA, 2)
        End If

        ' Without a retro table no month, total or abono is updated, but the overtime update below
        ' still runs.
        If Not DtoV.Vencimento_RubricaPrincipal.Tabela_Retroactivos Is Nothing Then
            Dim TosybeNiaativoGerado As Double = 0
            Dim TotalDiferencaIRS As Double = 0
            '1ro Os meses do ano
            For Mes As Integer = MesInicio To MesFim
                ' Each month in the range with a matching retro row is overwritten; months with no
                ' row are skipped.
                Dim dtoR As DTOVencBaseRetroactivo = DtoV.Vencimento_RubricaPrincipal.Tabela_Retroactivos.FirstOrDefault(Function(x) x.Mes_Retroactivo = Mes)
                If Not dtoR Is Nothing Then
                    'Fazer o refresh ao dtoR
                    dtoR.Valor_Fixo = Global_.UtilService.Arredonda(DifVencimento - VencimentoHorario_padrao, 2)

                    'Obter o IRS
                    Dim RemuneracaoCategoria_IRS As Double = Global_.UtilService.Arredonda(VencimentoBaseHorario_Padrao + DtoV.Vencimento_RubricaPrincipal.Rendimentos_OutraEscola, 2)

                    'Calcular a TaxaIRS e o IRS
                    Dim ReturnValue As Tuple(Of Double, Double, Boolean) = (New TabelasIRSService).GetValorIRSParaRetroativoVencimento(FKPessoal, Ano, dtoR.Vencimento_Mes + DifVencimento, MesVencimento, Mes, TipoTaxaIRSRetroativos, RemuneracaoCategoria_IRS, DifVencimento)
                    ' The IRS is asked for the month's salary plus the difference, using the
                    ' target salary plus income from another school as the category remuneration;
                    ' the tuple holds the rate, the amount and a flag.
                    Dim IRS_Horas As Double = ReturnValue.Item2
                    Dim TaxaIRS_Horas As Double = ReturnValue.Item1
                    Dim IRS_Diferenca As Double = 0
                    ' With the flag set nothing is withheld this month and the whole amount is the
                    ' difference; otherwise the difference is the amount minus what was withheld
                    ' then.
                    If ReturnValue.Item3 Then
                        'este é o IRS a descontar quando são meses anteriores e na altura do pagamento desse retroativo já auferia vencimento mas não tinha IRS a descontar porque a taxa e negativa.
                        IRS_Horas = 0
                        IRS_Diferenca = ReturnValue.Item2
                    Else
                        IRS_Diferenca = IRS_Horas - dtoR.IRS_Descontado
                    End If

                    'Actualizar os Retroativos (meses anteriores)
                    TosybeNiaativoGerado += DifVencimento
                    ' Every matched month adds the same prorated difference: three months at 30.00
                    ' give a total of 90.00.
                    TotalDiferencaIRS += IRS_Diferenca

                    dtoR.Total_RetroactivoMes = DifVencimento
                    dtoR.IRS_ADescontar = IRS_Horas
                    dtoR.IRS_Diferenca = IRS_Diferenca
                    dtoR._TaxaIRSAplicadaRetroativo = TaxaIRS_Horas
                    ' After the index-growth adjustment this value is 0; otherwise it records the
                    ' prorated mandatory-change part for the month.
                    dtoR._ValorAltPosicRemuneratoria = VencimentoHorario_padrao
                End If
            Next

            ' Position-change entries are built only when a mandatory-change part remains, using
            ' the computed branch with school 1, the same year as start and current, no earlier
            ' years and the teaching tables.
            If VencimentoHorario_padrao > 0 Then
                Dim LRet_AltPosRemun As List(Of DTOVencBaseRetroativoAltPosRemun) = GetValoresRetroAlteracaoPosRemun_RubricaPrincipal(0, 1, FKPessoal, Ano, MesInicio, MesFim, Ano, DtoV.Vencimentos_DadosFunc.Indice_Vencimento, DtoV.Vencimentos_DadosFunc.Vencimentos_Base, False, MesVencimento, False, DescontaSS, 0, True)
                For Each dr As DTOVencBaseRetroativoAltPosRemun In LRet_AltPosRemun
                    ' The computed retroactive values are replaced by the same prorated
                    ' mandatory-change part in every month entry.
                    dr._ValorRetroativo = VencimentoHorario_padrao
                Next

                'LRetroativosAltPosRemun
                DtoV.Vencimento_RubricaPrincipal._AnoInicioRetroativoAltPosRemun = Ano
                ' The start year and month are stored with the list so later steps know where the
                ' position-change retroactive begins.
                DtoV.Vencimento_RubricaPrincipal._MesInicioRetroativoAltPosRemun = MesInicio
                DtoV.Vencimento_RubricaPrincipal._LRetroativosAltPosRemun = LRet_AltPosRemun
            End If

            'Actualizar DTO de RubricaPrincipal
            DtoV.Vencimento_RubricaPrincipal.Total_Retroactivos = Global_.UtilService.Arredonda(TosybeNiaativoGerado, 2)
            ' Both rubric totals are replaced, not added to.
            DtoV.Vencimento_RubricaPrincipal.Total_DiferencaIRS = Global_.UtilService.Arredonda(TotalDiferencaIRS, 2)

            'Gerar o abono referente ao retroativo - quando o funcionário sofre alterações após a remuneração
            Dim dtoAbonoMudancaRetroativo As DTOVencimentoAbono = LAbonos.FirstOrDefault(Function(x) x.Tipo_Abono = 1 AndAlso Not x.Abono_Retroactivo)
            ' Only the first abono of type 1 that is not retroactive gets the total; without one
            ' the total stays only in the rubric.
            If Not dtoAbonoMudancaRetroativo Is Nothing Then
                dtoAbonoMudancaRetroativo.Valor_Abono = Global_.UtilService.Arredonda(dtoAbonoMudancaRetroativo.Valor_Abono + TosybeNiaativoGerado, 2)
            End If
        End If


        ' The overtime step receives the difference after the index-growth adjustment and
        ' proration.
        UpdateVencimento_AtuaTabelaSalarial_HorasExtra(Ano, MesInicio, DifVencimento, DtoV, FKPessoal, LAbonos)
    End Sub

    ''' <summary>
    ''' Adds the overtime value of the salary difference for MesInicio to the overtime DTO and to
    ''' the first non-retroactive abono of type 5, when the person had overtime hours that month.
    ''' </summary>
    Private Sub UpdateVencimento_AtuaTabelaSalarial_HorasExtra(Ano As Integer, MesInicio As Integer, TosybeNiaativo As Double, DtoV As DTOVencimento, FKPessoal As Integer, LAbonos As List(Of DTOVencimentoAbono))
        'Se o funcionário tem direito a horas extra e se já sofreu alterações de carácter obrigatório no posicionamento remuneratório não tem o vencimento/hora correcto
        'caso ainda não tenha sido gerado nenhum valor de retroativo de alterações obrigatórias então tenho de gerar um abono DQ

        If TosybeNiaativo <= 0 Then Exit Sub
        ' Only rows whose two hour counts add up to more than zero are returned, and only the
        ' first is read.
        Dim sSQL As String = "SELECT " & VencimentosHorasExtraordinaria.Coef1DColumn.QualifiedName & ", " & VencimentosHorasExtraordinaria.Coef2DColumn.QualifiedName & ", " & VencimentosHorasExtraordinaria.Horas1DColumn.QualifiedName & ", " & VencimentosHorasExtraordinaria.Horas2DColumn.QualifiedName & " "
        sSQL &= "FROM " & Tables.Vencimento & " INNER JOIN "
        sSQL &= Tables.VencimentosHorasExtraordinaria & " ON " & Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & VencimentosHorasExtraordinaria.Fk_VencimentoColumn.QualifiedName & " "
        sSQL &= "WHERE (" & Vencimento.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) "
        sSQL &= "AND ((ISNULL(" & VencimentosHorasExtraordinaria.Horas1DColumn.QualifiedName & ", 0) + ISNULL(" & VencimentosHorasExtraordinaria.Horas2DColumn.QualifiedName & ", 0)) > 0) "
        Dim dt As DataTable = SQL.Q(BdItem.Gescom, sSQL, SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", MesInicio))
        ' No overtime in MesInicio means nothing changes.
        If dt.Rows.Count = 0 Then Exit Sub

        Dim HorasExtra1D As Double = Data.DataRows.Try(Of Double)(dt.Rows(0), "Horas1D", 0)
        Dim HorasExtra2D As Double = Data.DataRows.Try(Of Double)(dt.Rows(0), "Horas2D", 0)

        Dim VHE1 As Double = 0
        Dim VHE2 As Double = 0
        Dim TVHE As Double = 0

        If HorasExtra1D > 0 Then
            Dim Coef1D As Double = Data.DataRows.Try(Of Double)(dt.Rows(0), "Coef1D", 0)
            ' Each band is difference × 12 / 1820 × coefficient × hours: 60.00 with coefficient
            ' 1.5 and 10 hours gives 720 / 1820 × 15 = 5.934, so the two bands are summed and
            ' rounded to 5.93.
            VHE1 = TosybeNiaativo * 12 / 1820 * Coef1D * HorasExtra1D
        End If
        If HorasExtra2D > 0 Then
            Dim Coef2D As Double = Data.DataRows.Try(Of Double)(dt.Rows(0), "Coef2D", 0)
            VHE2 = TosybeNiaativo * 12 / 1820 * Coef2D * HorasExtra2D
        End If
        TVHE = Global_.UtilService.Arredonda(VHE1 + VHE2, 2)
        ' A zero or negative total leaves both DTOs unchanged.
        If TVHE <= 0 Then Exit Sub

        Dim dtoVHE As DTOVencHoraExtraordinaria = DtoV.Vencimento_HorasExtra
        If Not dtoVHE Is Nothing Then
            ' The overtime fixed value is replaced by this amount, while the abono below has it
            ' added.
            dtoVHE.Valor_Fixo = TVHE

            ' The type-5 abono is updated only when the overtime DTO exists.
            Dim dtoAbonoMudancaTrabalho As DTOVencimentoAbono = LAbonos.FirstOrDefault(Function(x) x.Tipo_Abono = 5 AndAlso Not x.Abono_Retroactivo)
            If Not dtoAbonoMudancaTrabalho Is Nothing Then
                dtoAbonoMudancaTrabalho.Valor_Abono = Global_.UtilService.Arredonda(dtoAbonoMudancaTrabalho.Valor_Abono + TVHE, 2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies a generic abono DTO onto its data-layer row, keyed by the DTO's own primary key,
    ''' links it to the given salary and saves it with the user/IP log text.
    ''' </summary>
    Public Sub GravaVencimento_AbonoGenerico(PKVencimento As Integer, DT As DTOVencAbonoGenerico, LogUtilizadorIP As String)
        Dim DR As New VencimentosAbonoGenerico(DT._PKVencimentoAbonoGenerico)
        DR.Fk_Vencimento = PKVencimento
        DR.TipoDoAbono = DT._TipoAbono
        DR.ValorFixo = DT._ValorFixo
        DR.ValorFixoR = DT._ValorFixoR
        DR.Faltas = DT._Faltas
        DR.DescontoFaltas = DT._DescontoFaltas
        DR.ValorFinal = DT._ValorFinal
        DR.Save(LogUtilizadorIP)
    End Sub

End Class

End Namespace
