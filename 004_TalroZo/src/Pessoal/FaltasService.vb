' Builds an employee's absence history and saves or authorises absence communications grouped by a
' shared group number. DaRegistosFaltasFuncionario runs two queries over one date range: first the
' recorded absences with their linked justification, communication and salary data, then the
' communications for the same employee and range that no recorded absence points to. Each row
' becomes a DTORegistoFaltasFuncionario, and both sets are merged and sorted by
' ComparadorDTORegistoFaltasFuncionario. The GravaComunicacaoFaltas overloads give every day of
' one request the same GrupoComunicacao value, and the group lookups then find all communications
' of that request again so they can be authorised together.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
Partial Public Class FaltasService

    ''' <summary>
    ''' Returns recorded absences first, then the communications not yet linked to a recorded
    ''' absence, all sorted at the end. IDs of communications already linked are collected in the
    ''' first loop and excluded in the second query, so the first loop must finish before that query
    ''' is built.
    ''' </summary>
    Public Function DaRegistosFaltasFuncionario(IDFuncionario As Integer, DataInicio As Date, DataFim As Date) As List(Of DTORegistoFaltasFuncionario)

        Dim listaRegistosFaltasFuncionario As New List(Of DTORegistoFaltasFuncionario)
        ' Seeded with "-1" so the NOT IN list built later is never empty; each linked
        ' communication adds ", id", e.g. links 12 and 15 give "-1, 12, 15".
        Dim listaFaltasRegistadas As String = "-1"
        Dim lrUtils As New GLOBAL_.UtilService

        ' The left joins keep recorded absences that have no web justification, absence type,
        ' medical convention, communication, salary or classification; those columns then come
        ' back as DBNull and the loop below falls back to defaults.
        Dim strSql As String = DB.Select(
                                      FaltasFuncionario.Columns.Pk_FaltaFuncionario,
                                      Tables.FaltasFuncionario & "." & FaltasFuncionario.Columns.Data_Falta & " AS Data_Falta",
                                      Tables.FaltasFuncionario & "." & FaltasFuncionario.Columns.Tempo,
                                      Tables.FaltasFuncionario & "." & FaltasFuncionario.Columns.FaltaSegDia,
                                      Tables.FaltasFuncionario & "." & FaltasFuncionario.Columns.Horas,
                                      Tables.FaltasFuncionario & "." & FaltasFuncionario.Columns.MeioDia,
                                      Falta.Columns.Pk_Falta,
                                      Falta.Columns.Letra,
                                      Falta.Columns.Descr,
                                      ConvencaoMedico.Columns.Pk_Convencao,
                                      ConvencaoMedico.TipoColumn.QualifiedName,
                                      Tables.ConvencaoMedico & "." & ConvencaoMedico.Columns.Convencao & " AS Convencao ",
                                      Tables.JustificacoesWeb & "." & JustificacoesWeb.Columns.NumConvencao,
                                      Tables.JustificacoesWeb & "." & JustificacoesWeb.Columns.CedulaMedico,
                                      Tables.FaltasFuncionario & "." & FaltasFuncionario.Columns.MotivoFalta,
                                      FaltasFuncionario.Columns.Fk_ComunicacaoFalta,
                                      Tables.ComunicacaoFalta & "." & ComunicacaoFalta.Columns.CreatedOn,
                                      Tables.ComunicacaoFalta & "." & ComunicacaoFalta.Columns.DiaFalta,
                                      ComunicacaoFalta.Columns.DataAutorizacao,
                                      ComunicacaoFalta.Columns.Autorizacao,
                                      ComunicacaoFalta.Columns.ObservacoesAutorizacao,
                                      Tables.FaltasFuncionario & "." & FaltasFuncionario.Columns.DataDeferido,
                                      FaltasFuncionario.Columns.Deferido,
                                      FaltasFuncionario.Columns.RectificarRegistoFalta,
                                      FaltasFuncionario.Columns.Fk_Vencimento,
                                      Vencimento.Columns.Mes,
                                      FaltasFuncionario.Columns.FaltaComponenteLetiva,
                                      D_ClassificacaoFaltum.AbreviaturaColumn.QualifiedName & " AS SiglaClassif",
                                      D_ClassificacaoFaltum.DescricaoColumn.QualifiedName & " AS DescrClassif",
                                      FaltasFuncionario.Id_FuncionarioColumn.QualifiedName & " AS PK_Pessoal ",
                                      FaltasFuncionario.Fk_MunicipioExpFaltasLOGColumn.QualifiedName,
                                      ComunicacaoFalta.GrupoComunicacaoColumn.QualifiedName
                                     ).
                 From(FaltasFuncionario.Schema).
                 LeftOuterJoin(JustificacoesWeb.Id_FaltaFuncionarioColumn, FaltasFuncionario.Pk_FaltaFuncionarioColumn).
                 LeftOuterJoin(Falta.Pk_FaltaColumn, FaltasFuncionario.Id_FaltaColumn).
                 LeftOuterJoin(ConvencaoMedico.Pk_ConvencaoColumn, JustificacoesWeb.ConvencaoColumn).
                 LeftOuterJoin(ComunicacaoFalta.Pk_ComunicacaoFaltasColumn, FaltasFuncionario.Fk_ComunicacaoFaltaColumn).
                 LeftOuterJoin(Vencimento.Pk_VencimentoColumn, FaltasFuncionario.Fk_VencimentoColumn).
                 LeftOuterJoin(D_ClassificacaoFaltum.Pk_ClassificacaoFaltaColumn, ComunicacaoFalta.Fk_ClassificacaoFaltaColumn).
                 BuildSqlStatement()

        ' The WHERE and ORDER BY text is appended after BuildSqlStatement; the employee and both
        ' range limits go in as parameters, and the dates are cut to .Date so time parts don't
        ' narrow the range.
        strSql &= "WHERE (" & FaltasFuncionario.Id_FuncionarioColumn.QualifiedName & " = @IDFuncionario) AND ("
        strSql &= lrUtils.SQLIsBetweenParam(FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") "
        strSql &= "ORDER BY " & FaltasFuncionario.Columns.Data_Falta & " DESC "
        Dim RegFaltasFuncionario As DataTable = SQL.Q(
                                                      SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                                      strSql,
                                                      SQL.Parameter("IDFuncionario", IDFuncionario),
                                                      SQL.Parameter("DataInicio", DataInicio.Date),
                                                      SQL.Parameter("DataFim", DataFim.Date)
                                                     )

        ' Despite the variable name, these are the distinct PK_FaltaFuncionario values of the
        ' recorded absences, which CheckJustificacaoFalta receives along with the employee and
        ' range.
        Dim _listaComunicacoesFalta = RegFaltasFuncionario.Distinct("PK_FaltaFuncionario").ToList()

        ' Only positive group numbers are kept, so rows with group 0 or lower play no part in the
        ' group check.
        Dim _gruposComunicacao = RegFaltasFuncionario.Distinct("GrupoComunicacao").Where(Function(x) x > 0).ToList()

        ' The two returned lists are used at the Contains checks below: a match on the row's
        ' PK_FaltaFuncionario or, failing that, on its GrupoComunicacao marks the row as justified
        ' in parts.
        Dim _listaComunicacoesFaltasJustificadasPorPartes As List(Of Integer) = CheckJustificacaoFalta(IDFuncionario, _listaComunicacoesFalta, DataInicio.Date, DataFim.Date)
        Dim _listaGruposFaltasJustificadasPorPartes = CheckJustificacaoFaltaPorGrupoComunicacao(_gruposComunicacao)

        Dim tipoAusencia As List(Of DTOTipoFaltaPedidoAusencia)

        '   verificar Grupo na lista de faltas
        For Each row As DataRow In RegFaltasFuncionario.Rows
            Dim pDataFalta As String = CType(CType(row("Data_Falta"), DateTime).Date, String)
            Dim pTipoJust As Integer = 0
            Dim pTipoIDJustificacao As String = ""
            Dim pJustificacao As String = ""
            Dim pNUmConvencao As String = ""
            Dim pCedMedico As String = ""
            Dim pDeferido As Boolean = False
            Dim pFkVencimento As String = "--"

            ' FaltaComponenteLetiva falls back to False when the value can't be read.
            Dim _FaltaComponenteLetiva = lrUtils.TryGetValue(row("FaltaComponenteLetiva"), False)

            ' Justification fields are filled only when the JustificacoesWeb row links to a
            ' ConvencaoMedico row; otherwise they stay 0 and empty strings.
            If row("PK_Convencao") IsNot System.DBNull.Value Then
                pTipoJust = DataRows.Try(row, "PK_Convencao", 0)
                pTipoIDJustificacao = DataRows.Try(Of String)(row, "Tipo", "")
                pJustificacao = DataRows.Try(Of String)(row, "Convencao", "")
                pNUmConvencao = DataRows.Try(Of String)(row, "NumConvencao", "")
                pCedMedico = DataRows.Try(Of String)(row, "CedulaMedico", "")
            End If
            ' A null Deferido counts as not granted.
            If row("Deferido") IsNot System.DBNull.Value Then
                If CType(row("Deferido"), Boolean) Then pDeferido = True
            End If

            ' Every recorded absence with a nonzero communication link appends that communication
            ' ID to the exclusion list for the second query.
            If DataRows.Try(row, "FK_ComunicacaoFalta", 0) <> 0 Then
                listaFaltasRegistadas &= ", " & DataRows.Try(row, "FK_ComunicacaoFalta", 0)
            End If

            '   guardar info das autorizações da comunicação
            Dim strDataComunicacao As String = ""
            ' Each communication date stays an empty string when its column is null; otherwise it
            ' is written as zero-padded dd/mm/yyyy.
            Dim strDataDiaComunicacao As String = ""
            Dim strDataAutorizacao As String = ""
            Dim strDataDefereAutorizacao As String = ""
            Dim strAutorizacao As String = ""
            Dim strObsAutorizacao As String = ""
            If row("CreatedOn") IsNot System.DBNull.Value Then strDataComunicacao = CType(row("CreatedOn"), Date).To_ddmmyyyy_ZeroPadded
            If row("DiaFalta") IsNot System.DBNull.Value Then strDataDiaComunicacao = CType(row("DiaFalta"), Date).To_ddmmyyyy_ZeroPadded
            If row("DataAutorizacao") IsNot System.DBNull.Value Then strDataAutorizacao = CType(row("DataAutorizacao"), Date).To_ddmmyyyy_ZeroPadded
            If row("DataDeferido") IsNot System.DBNull.Value Then strDataDefereAutorizacao = CType(row("DataDeferido"), Date).To_ddmmyyyy_ZeroPadded
            If row("Autorizacao") IsNot System.DBNull.Value Then strAutorizacao = row("Autorizacao")
            If row("ObservacoesAutorizacao") IsNot System.DBNull.Value Then strObsAutorizacao = row("ObservacoesAutorizacao")

            ' The salary label is chosen in this order: "--" when the link is null or 0; for
            ' values at or below -200508 the text from the sixth character on goes to DaNomeMes
            ' (e.g. "-200508" gives "08"); other negative values give "N/A"; positive values take
            ' the month from the joined Vencimento.Mes and keep "--" if that is null.
            If row("FK_Vencimento") IsNot System.DBNull.Value Then
                If CType(row("FK_Vencimento"), Integer) <> 0 Then
                    If DataRows.Try(row, "FK_Vencimento", 0) <= -200508 Then
                        pFkVencimento = lrUtils.DaNomeMes(Mid(DataRows.Try(Of String)(row, "FK_Vencimento", "0"), 6, 20), True)
                    Else
                        If CType(row("FK_Vencimento"), Integer) < 0 Then
                            pFkVencimento = "N/A"
                        Else
                            '   descobrir qual o vencimento - leitura alternativa de campos
                            If row("Mes") IsNot System.DBNull.Value Then
                                pFkVencimento = lrUtils.DaNomeMes(CType(row("Mes"), Integer), True)
                            End If
                        End If
                    End If
                End If
            End If
            ' Only a label still blank or "--" becomes "EXP", and only when the export log link is
            ' positive; "N/A" and month names are kept.
            If (Trim(pFkVencimento) = "" OrElse pFkVencimento = "--") AndAlso DataRows.Try(row, "Fk_MunicipioExpFaltasLOG", 0) > 0 Then pFkVencimento = "EXP"

            Dim _pkFalta = lrUtils.TryGetValue(row("PK_Falta"), 0)
            Dim _codFalta = lrUtils.TryGetValue(row("Letra"), "")
            Dim _descrFalta = lrUtils.TryGetValue(row("Descr"), "")

            ' PK_FaltaFuncionario is cast directly here and in the constructor, so every row of
            ' the first query must carry it.
            Dim _FaltaGrupoJustificado = _listaComunicacoesFaltasJustificadasPorPartes.Contains(CType(row("PK_FaltaFuncionario"), Integer))
            If _FaltaGrupoJustificado = False Then
                _FaltaGrupoJustificado = _listaGruposFaltasJustificadasPorPartes.Contains(DataRows.Try(row, "GrupoComunicacao", 0))
            End If

            ' Several constructor arguments are fixed to False or "", and the date passed in the
            ' granted-date slot is DataDeferido from the recorded absence, not the communication's
            ' authorisation date.
            listaRegistosFaltasFuncionario.Add(
                New DTORegistoFaltasFuncionario(
                                        CType(row("PK_FaltaFuncionario"), Integer),
                                        _pkFalta,
                                        _codFalta,
                                        _descrFalta,
                                        pDataFalta,
                                        DataRows.Try(row, "Tempo", 0),
                                        False, False,
                                        DataRows.Try(Of Boolean)(row, "FaltaSegDia", False),
                                        pDeferido,
                                        strDataDefereAutorizacao, "", "",
                                        False,
                                        DataRows.Try(Of Boolean)(row, "MeioDia", False),
                                        DataRows.Try(row, "Horas", 0),
                                        pTipoJust,
                                        pTipoIDJustificacao,
                                        pJustificacao, pNUmConvencao, pCedMedico,
                                        DataRows.Try(Of String)(row, "MotivoFalta", ""),
                                        DataRows.Try(row, "FK_ComunicacaoFalta", 0),
                                        strDataComunicacao, strDataDiaComunicacao,
                                        strDataAutorizacao, strAutorizacao, strObsAutorizacao,
                                        DataRows.Try(Of Boolean)(row, "RectificarRegistoFalta", False),
                                        pFkVencimento, _FaltaComponenteLetiva,
                                        DataRows.Try(Of String)(row, "SiglaClassif", "--"),
                                        DataRows.Try(Of String)(row, "DescrClassif", "--"),
                                        _FaltaGrupoJustificado,
                                        DataRows.Try(row, "PK_Pessoal", 0)
                                       )
                )

        Next

        '   comunicações de falta que ainda não têm registo de falta associado (validadas via PAA por ex)
        '   excluem-se os IDs de ComunicacaoFalta já ligados às FaltasFuncionario encontradas
        strSql = DB.Select(
                        ComunicacaoFalta.Columns.Pk_ComunicacaoFaltas,
                        Tables.ComunicacaoFalta & "." & ComunicacaoFalta.Columns.DiaFalta & " AS Data_Falta",
                        ComunicacaoFalta.Columns.Tempos,
                        ComunicacaoFalta.Columns.SegFaltaDia,
                        ComunicacaoFalta.Columns.Horas,
                        ComunicacaoFalta.Columns.MeioDia,
                        Falta.Columns.Pk_Falta,
                        Falta.Columns.Letra,
                        Falta.Columns.Descr,
                        ComunicacaoFalta.Columns.MotivoFalta,
                        ComunicacaoFalta.Columns.CreatedOn,
                        ComunicacaoFalta.Columns.DataAutorizacao,
                        ComunicacaoFalta.Columns.Autorizacao,
                        ComunicacaoFalta.Columns.ObservacoesAutorizacao,
                        D_ClassificacaoFaltum.AbreviaturaColumn.QualifiedName,
                        D_ClassificacaoFaltum.DescricaoColumn.QualifiedName,
                        ComunicacaoFalta.Fk_FuncionarioColumn.QualifiedName & " AS PK_Pessoal",
                        ComunicacaoFalta.DespachoColumn.QualifiedName,
                        ComunicacaoFalta.DataDespachoColumn.QualifiedName,
                        ComunicacaoFalta.Columns.TipoFalta
                       ).
                 From(ComunicacaoFalta.Schema).
                 LeftOuterJoin(Falta.Pk_FaltaColumn, ComunicacaoFalta.IDFaltaColumn).
                 LeftOuterJoin(D_ClassificacaoFaltum.Pk_ClassificacaoFaltaColumn, ComunicacaoFalta.Fk_ClassificacaoFaltaColumn).
                 BuildSqlStatement()
        ' Same employee and date range as the first query, applied to the communication's own
        ' absence day, minus every communication already linked to a recorded absence.
        strSql &= "WHERE (" & ComunicacaoFalta.Fk_FuncionarioColumn.QualifiedName & " = @IDFuncionario) AND ("
        strSql &= ComunicacaoFalta.Pk_ComunicacaoFaltasColumn.QualifiedName & " NOT IN (" & listaFaltasRegistadas & ")) AND (" & lrUtils.SQLIsBetweenParam(ComunicacaoFalta.DiaFaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") "
        strSql &= "ORDER BY " & ComunicacaoFalta.Columns.DiaFalta & " DESC "
        RegFaltasFuncionario = New DataTable
        ' Reuses the variable of the first query; the rows read from here on come only from
        ' ComunicacaoFalta with its Falta and classification joins.
        RegFaltasFuncionario = SQL.Q(
                                     SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                     strSql,
                                     SQL.Parameter("IDFuncionario", IDFuncionario),
                                     SQL.Parameter("DataInicio", DataInicio.Date),
                                     SQL.Parameter("DataFim", DataFim.Date)
                                     )

        ' carregar tipos de ausência para popular a label que é procurada nos casos pós PAA onde o despacho pode estar a "I"nvalidado
        tipoAusencia = AutorizarAprovarValidarService.GetTiposDeFaltasPedidosAusencia()

        '   acrescentar as restantes faltas não registadas
        For Each row As DataRow In RegFaltasFuncionario.Rows
            ' Data_Falta is DiaFalta, which the range filter has already required to be non-null,
            ' so it is converted directly.
            Dim pDataFalta As String = CStr(CDate(row("Data_Falta")).To_ddmmyyyy_ZeroPadded)
            Dim pTipoJust As Integer = 0
            Dim pTipoIDJustificacao As String = ""
            Dim pJustificacao As String = ""
            Dim pNUmConvencao As String = ""
            Dim pCedMedico As String = ""
            Dim pDataDespacho As String = ""
            Dim pFNumFalta As Integer = 0
            Dim pCodFalta As String = ""
            Dim pDescrFalta As String = ""
            Dim pDataComunicacao As String = ""
            Dim pdataAutorizacao As String = ""
            Dim pDataCriacao As String = ""
            Dim pAutorizacao As String = ""
            Dim pObservacoesAutorizacao As String = ""

            ' despacho "A"utorizado => assume que a falta foi deferida
            Dim foiDespachadoComoAutorizado As Boolean = DataRows.Try(Of String)(row, "Despacho", "") = "A"

            '   guardar info das autorizações da comunicação
            If row("PK_Falta") IsNot System.DBNull.Value Then pFNumFalta = CType(row("PK_Falta"), Integer)
            ' Absence code and description stay empty when the communication links to no Falta
            ' row; an empty description triggers the lookup further down.
            If row("Letra") IsNot System.DBNull.Value Then pCodFalta = CType(row("Letra"), String)
            If row("Descr") IsNot System.DBNull.Value Then pDescrFalta = CType(row("Descr"), String)

            If row("DataAutorizacao") IsNot System.DBNull.Value Then pdataAutorizacao = CType(row("DataAutorizacao"), Date).To_ddmmyyyy_ZeroPadded
            ' The communication's day is the same DiaFalta value used for pDataFalta above.
            If row("Data_Falta") IsNot System.DBNull.Value Then pDataComunicacao = CType(row("Data_Falta"), Date).To_ddmmyyyy_ZeroPadded
            If row("CreatedOn") IsNot System.DBNull.Value Then pDataCriacao = CType(row("CreatedOn"), Date).To_ddmmyyyy_ZeroPadded
            If row("Autorizacao") IsNot System.DBNull.Value Then pAutorizacao = CType(row("Autorizacao"), String)
            If row("ObservacoesAutorizacao") IsNot System.DBNull.Value Then pObservacoesAutorizacao = CType(row("ObservacoesAutorizacao"), String)
            ' The dispatch date is shown only for an "I" dispatch here; the block below may still
            ' fill it when the description is missing.
            If DataRows.Try(Of String)(row, "Despacho", "") = "I" Then
                If row("DataDespacho") IsNot System.DBNull.Value Then pDataDespacho = DataRows.Try(Of Date)(row, "DataDespacho", #1/1/1900#).To_ddmmyyyy_ZeroPadded()
            End If

            If String.IsNullOrWhiteSpace(pDescrFalta) Then
                ' The code is matched after trimming both sides, so padded keys in the
                ' absence-request types still match; with no match the description stays empty.
                Dim FaltaEncontrada = tipoAusencia.FirstOrDefault(Function(x) x._PK.Trim() = DataRows.Try(Of String)(row, "Letra", "").Trim())
                If FaltaEncontrada IsNot Nothing Then
                    pDescrFalta = FaltaEncontrada._Descricao
                End If
                ' When no description was found, any dispatch date present is shown regardless of
                ' the dispatch value, but a date already set above is kept.
                If String.IsNullOrWhiteSpace(pDataDespacho) Then
                    If row("DataDespacho") IsNot System.DBNull.Value Then pDataDespacho = DataRows.Try(Of Date)(row, "DataDespacho", #1/1/1900#).To_ddmmyyyy_ZeroPadded
                End If
            End If

            ' PK_FaltaFuncionario 0 marks entries that have no recorded absence; the salary label
            ' is fixed to "--" and the justified-in-parts flag to False, and Tempos, SegFaltaDia,
            ' MeioDia, Horas and PK_ComunicacaoFaltas are cast directly, so they must not be null.
            listaRegistosFaltasFuncionario.Add(
                New DTORegistoFaltasFuncionario(
                                        0,
                                        pFNumFalta,
                                        pCodFalta,
                                        pDescrFalta,
                                        pDataFalta,
                                        CType(row("Tempos"), Integer),
                                        False, False,
                                        CType(row("SegFaltaDia"), Boolean),
                                        foiDespachadoComoAutorizado,
                                        pDataDespacho, "", "",
                                        False,
                                        CType(row("MeioDia"), Boolean),
                                        CType(row("Horas"), Integer),
                                        pTipoJust,
                                        pTipoIDJustificacao,
                                        pJustificacao, pNUmConvencao, pCedMedico,
                                        DataRows.Try(Of String)(row, "MotivoFalta", ""),
                                        CType(row("PK_ComunicacaoFaltas"), Integer),
                                        pDataCriacao, pDataComunicacao, pdataAutorizacao,
                                        pAutorizacao, pObservacoesAutorizacao,
                                        False,
                                        "--",
                                        False,
                                        DataRows.Try(Of String)(row, "Abreviatura", "--"),
                                        DataRows.Try(Of String)(row, "Descricao", "--"),
                                        False,
                                        DataRows.Try(row, "PK_Pessoal", 0)
                                       ) With {._TipoFaltaPedido = DataRows.Try(Of String)(row, "TipoFalta", "")}
                )

        Next

        ' The DESC ordering of each query only shapes the list before this point; the final order
        ' of the merged list is whatever the comparer decides.
        listaRegistosFaltasFuncionario.Sort(New ComparadorDTORegistoFaltasFuncionario)

        Return listaRegistosFaltasFuncionario
    End Function

    'Adiciona uma Comunicação de Falta
    Public Sub GravaComunicacaoFaltas(PKPessoal As Integer, ListaDias As List(Of Date), Tempos As Integer, TemposLectivosFalta As DTOComunicacaoFaltasTempos, SegFaltaDia As Boolean, Motivo As String, Horas As Integer, MeioDia As Boolean, Autorizacao As String, LogUtilizadorIP As String, ObservacoesAutorizacao As String, ObservacoesComunicacao As String)
        ' One new group number is taken before the loop, so all days of this request share it; an
        ' empty day list saves nothing.
        Dim grupoComunicao As Integer = DaUltimoGrupoComunicacao() + 1
        For i As Integer = 0 To ListaDias.Count - 1
            ' Each day is saved as a new communication (key 0) with its time part removed and with
            ' no disciplines, no plan delivered and no receiving teacher.
            GravaComunicacaoFalta(0, grupoComunicao, PKPessoal, ListaDias(i).Date, Tempos, TemposLectivosFalta, SegFaltaDia, Motivo, Horas, MeioDia, Autorizacao, Nothing, False, 0, LogUtilizadorIP, ObservacoesAutorizacao, ObservacoesComunicacao)
        Next
    End Sub

    ''' <summary>
    ''' Reuses the group of an existing communication; only when PKComunicacao loads no stored row
    ''' does it take a new group number.
    ''' </summary>
    Public Sub GravaComunicacaoFaltas(PKComunicacao As Integer, PKPessoal As Integer, ListaDias As List(Of Date), Tempos As Integer, TemposLectivosFalta As DTOComunicacaoFaltasTempos, SegFaltaDia As Boolean, Motivo As String, Horas As Integer, MeioDia As Boolean, Autorizacao As String, LogUtilizadorIP As String, ObservacoesAutorizacao As String, ObservacoesComunicacao As String)
        Dim comFalta = New DALPESSOAL.ComunicacaoFalta(PKComunicacao)
        Dim grupoComunicao As Integer = comFalta.GrupoComunicacao
        If comFalta.IsNew Then
            grupoComunicao = DaUltimoGrupoComunicacao() + 1
        End If
        For i As Integer = 0 To ListaDias.Count - 1
            ' The same PKComunicacao and group are passed for every day in the list.
            GravaComunicacaoFalta(PKComunicacao, grupoComunicao, PKPessoal, ListaDias(i).Date, Tempos, TemposLectivosFalta, SegFaltaDia, Motivo, Horas, MeioDia, Autorizacao, Nothing, False, 0, LogUtilizadorIP, ObservacoesAutorizacao, ObservacoesComunicacao)
        Next
    End Sub

    ''' <summary>
    ''' Same as the first overload but also forwards the disciplines, plan delivery flag and
    ''' receiving teacher for each day.
    ''' </summary>
    Public Sub GravaComunicacaoFaltas(PKPessoal As Integer, ListaDias As List(Of Date), Tempos As Integer, TemposLectivosFalta As DTOComunicacaoFaltasTempos, SegFaltaDia As Boolean, Motivo As String, Horas As Integer, MeioDia As Boolean, Autorizacao As String, lDTODisciplinas As List(Of DTOComunicacaoFaltaDisciplina), EntregouPlano As Boolean, FKDocenteRecebeuPlano As Integer, LogUtilizadorIP As String, ObservacoesAutorizacao As String, ObservacoesComunicacao As String)
        Dim grupoComunicao As Integer = DaUltimoGrupoComunicacao() + 1
        For i As Integer = 0 To ListaDias.Count - 1
            GravaComunicacaoFalta(0, grupoComunicao, PKPessoal, ListaDias(i).Date, Tempos, TemposLectivosFalta, SegFaltaDia, Motivo, Horas, MeioDia, Autorizacao, lDTODisciplinas, EntregouPlano, FKDocenteRecebeuPlano, LogUtilizadorIP, ObservacoesAutorizacao, ObservacoesComunicacao)
        Next
    End Sub

    ''' <summary>
    ''' Group 0 means the communication belongs to no group, so an empty list is returned without a
    ''' query.
    ''' </summary>
    Public Function GetIdsComunicaFaltasDoGrupo(grupoComunicacao As Integer) As List(Of Integer)
        If grupoComunicacao = 0 Then
            Return New List(Of Integer)
        End If

        ' Returns the distinct communication keys that share the given group number.
        Return DB.Select(DALPESSOAL.ComunicacaoFalta.Columns.Pk_ComunicacaoFaltas) _
                            .From(DALPESSOAL.ComunicacaoFalta.Schema) _
                            .Where(DALPESSOAL.ComunicacaoFalta.Columns.GrupoComunicacao) _
                            .IsEqualTo(grupoComunicacao) _
                            .ExecuteDataSet().Tables(0).Distinct(Of Integer)()
    End Function

    ''' <summary>
    ''' A communication whose group is 0 yields an empty list, not a list holding only itself.
    ''' </summary>
    Public Function GetIdsComunicaFaltasDoGrupoPeloIdComunicacaoFalta(idComunicacaoFalta As Integer) As List(Of Integer)
        Dim grupoComunicacao = GetGrupoComunicacao(idComunicacaoFalta)
        If grupoComunicacao = 0 Then
            Return New List(Of Integer)
        End If

        Return GetIdsComunicaFaltasDoGrupo(grupoComunicacao)
    End Function

    Public Function GetGrupoComunicacao(idComunicacaoFalta As Integer) As Integer
        ' Reads the group number of one communication from the first cell of the result.
        Return DB.Select(DALPESSOAL.ComunicacaoFalta.Columns.GrupoComunicacao) _
                            .From(DALPESSOAL.ComunicacaoFalta.Schema) _
                            .Where(DALPESSOAL.ComunicacaoFalta.Columns.Pk_ComunicacaoFaltas) _
                            .IsEqualTo(idComunicacaoFalta) _
                            .ExecuteDataSet().Tables(0).FirstCell(Of Integer)(0)
    End Function

    ''' <summary>
    ''' Authorises and grants every communication in the same group as the given one, one by one in
    ''' list order; when that group is 0 nothing is processed, not even idComunicacaoFalta itself.
    ''' </summary>
    Public Sub AutorizaEDefereComunicacaoFaltasDoGrupo(idComunicacaoFalta As Integer, logUtilizadorIP As String)
        Dim ids = GetIdsComunicaFaltasDoGrupoPeloIdComunicacaoFalta(idComunicacaoFalta)
        For Each id In ids
            AutorizaEDefereComunicacaoFalta(id, logUtilizadorIP)
        Next
    End Sub

End Class
End Namespace
