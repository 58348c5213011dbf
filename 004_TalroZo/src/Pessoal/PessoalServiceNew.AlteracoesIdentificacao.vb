' Records and reads back audit entries for changes to a staff member's identification data.
' CheckAlteracoesTempoServico compares a stored service-time record (TS) with the incoming DTO
' field by field, and SaveAlteracaoTabelaDescontos does the same for one deduction entry. Each
' difference goes through SaveAlteracaoIdentificacao, which writes one D_LogIdentificacao row with
' the old and the new value as text. GetLogsAlteracoesIdentificacao reads those rows back and
' joins them, through a SQL UNION, with deleted-step rows and with career-progression entries
' parsed from D_LOG text, returning DTOLogIdentificacao items. Callers must pass TS while it still
' holds the saved values, because the TS side is logged as the previous situation.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALPESSOAL
Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.DALDTOAvaliacoes

Imports System.Data
Imports Strings = Microsoft.VisualBasic.Strings

Namespace Pessoal
Partial Public Class PessoalServiceNew

#Region "Verificar Alterações aos Registos de Tempo de Serviço"

    ''' <summary>
    ''' Writes one log entry per changed field, all tagged with the same TipoRegisto. TS is the old
    ''' side and DTOTS the new side. A null on the TS side is first mapped to a default (empty
    ''' string, 0 or False), so a missing stored value and an empty or zero incoming value count as
    ''' equal and are not logged.
    ''' </summary>
    Public Sub CheckAlteracoesTempoServico(FKPessoal As Integer, TS As PessoalTempoServico, _
                                           DTOTS As DTOPessoalTempoServico, UtilizadorLOG As String)


        ' A DTO with primary key 0 is a record not yet saved, so there is nothing to compare
        ' against and no entries are written.
        If DTOTS Is Nothing OrElse DTOTS.PK_PessoalTempoServico = 0 Then Exit Sub

        ' The year description goes into every TipoRegisto, so each entry shows which service year
        ' changed.
        Dim auxAnoDescricao As String = TS.AnoDescricao

        Dim auxDateStr As String = ""
        ' The date is rendered with the same zero-padded day-month-year text the DTO carries. A
        ' mismatch in format would make every save log a spurious date change. With no date, ""
        ' matches an empty DTO field.
        If TS.DataInicioHasValue Then auxDateStr = TS.DataInicio.To_ddmmyyyy_ZeroPadded

        If DTOTS.DataInicio <> auxDateStr Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Data Início: " & auxDateStr, "Data Início: " & DTOTS.DataInicio, _
                                       UtilizadorLOG)
        End If

        auxDateStr = ""
        If TS.DataFimHasValue Then auxDateStr = TS.DataFim.To_ddmmyyyy_ZeroPadded

        If DTOTS.DataFim <> auxDateStr Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Data Termo: " & auxDateStr, "Data Termo: " & DTOTS.DataFim, _
                                       UtilizadorLOG)
        End If

        Dim auxInteger As Integer = 0
        ' Null maps to 0. Example: TS null and DTO 0 logs nothing, while TS null and DTO 5 logs
        ' "Decorrido: 0" → "Decorrido: 5".
        If TS.TempoDecorridoHasValue Then auxInteger = TS.TempoDecorrido

        If DTOTS.Tempo_Decorrido <> auxInteger Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Decorrido: " & auxInteger, "Decorrido: " & DTOTS.Tempo_Decorrido, _
                                       UtilizadorLOG)
        End If

        auxInteger = 0
        If TS.TempoDescontarHasValue Then auxInteger = TS.TempoDescontar

        If DTOTS.Tempo_Descontar <> auxInteger Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Descontar: " & auxInteger, "Descontar: " & DTOTS.Tempo_Descontar, _
                                       UtilizadorLOG)
        End If

        Dim auxBool As Boolean = False
        ' Booleans are concatenated into the text as "True" or "False".
        If TS.EstaEscolaHasValue Then auxBool = TS.EstaEscola

        If DTOTS.Esta_Escola <> auxBool Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Cálculo Automático: " & auxBool, "Cálculo Automático: " & DTOTS.Esta_Escola, _
                                       UtilizadorLOG)
        End If

        auxInteger = 0
        If TS.AntiguidadeHasValue Then auxInteger = TS.Antiguidade

        If DTOTS.Antiguidade <> auxInteger Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Antiguidade: " & auxInteger, "Antiguidade: " & DTOTS.Antiguidade, _
                                       UtilizadorLOG)
        End If

        auxInteger = 0
        If TS.AposentacaoHasValue Then auxInteger = TS.Aposentacao

        If DTOTS.Aposentacao <> auxInteger Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Aposentação: " & auxInteger, "Aposentação: " & DTOTS.Aposentacao, _
                                       UtilizadorLOG)
        End If

        auxInteger = 0
        If TS.ProgressaoHasValue Then auxInteger = TS.Progressao

        If DTOTS.Progressao <> auxInteger Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Progressão: " & auxInteger, "Progressão: " & DTOTS.Progressao, _
                                       UtilizadorLOG)
        End If

        auxInteger = 0
        If TS.ConcursoAntesHasValue Then auxInteger = TS.ConcursoAntes

        If DTOTS.ConcursoAntes <> auxInteger Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Antes Prof.: " & auxInteger, "Antes Prof.: " & DTOTS.ConcursoAntes, _
                                       UtilizadorLOG)
        End If

        auxInteger = 0
        If TS.ConcursoDepoisHasValue Then auxInteger = TS.ConcursoDepois

        If DTOTS.ConcursoDepois <> auxInteger Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Depois Prof.: " & auxInteger, "Depois Prof.: " & DTOTS.ConcursoDepois, _
                                       UtilizadorLOG)
        End If

        ' Defaults to "0", so a DBNull code reads as "0", while a Nothing code becomes "" on the
        ' next line.
        Dim auxString As String = "0"
        If Not TS.CodigoEscolaME Is DBNull.Value Then auxString = TS.CodigoEscolaME
        If auxString Is Nothing Then auxString = ""

        If DTOTS._CodigoEscolaME <> auxString Then
            ' "" and "0" are both treated as "no school code". Example: stored DBNull ("0")
            ' against DTO "" logs nothing, but stored "0" against DTO "1234" logs the change. The
            ' empty If branch is what suppresses the entry.
            If ({"", "0"}).Contains(auxString) AndAlso ({"", "0"}).Contains(DTOTS._CodigoEscolaME) Then
            Else
                SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                           "Cod. Escola: " & auxString, "Cod. Escola: " & DTOTS._CodigoEscolaME, _
                                           UtilizadorLOG)
            End If
        End If

        auxString = ""
        ' Unlike the school code, the name has no "0" equivalence: only DBNull and "" are treated
        ' alike.
        If Not TS.Escola Is DBNull.Value Then auxString = TS.Escola

        If DTOTS.Escola <> auxString Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Nome Escola: " & auxString, "Nome Escola: " & DTOTS.Escola, _
                                       UtilizadorLOG)
        End If

        Dim auxBoolean As Boolean = False
        If TS.MeiaJornadaHasValue Then auxBoolean = TS.MeiaJornada

        If DTOTS._MeiaJornada <> auxBoolean Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Meia Jornada: " & auxBoolean, "Meia Jornada: " & DTOTS._MeiaJornada, _
                                       UtilizadorLOG)
        End If

        Dim auxFKCategoriaProfissional As Integer = 0
        If TS.Fk_CategoriaProfissionalRBHasValue Then auxFKCategoriaProfissional = TS.Fk_CategoriaProfissionalRB

        ' The change is detected on the ids but logged with the category names. Each id is looked
        ' up in CategoriaProfissional. An id that loads as new (not found) leaves its side as
        ' "Categoria Prof.: " with no name.
        If DTOTS._FKCategoriaProfissional <> auxFKCategoriaProfissional Then
            Dim auxCategoriaProfNEW As String = ""
            Dim auxCategoriaProfOLD As String = ""

            Dim AuxCAT1 As New CategoriaProfissional(TS.Fk_CategoriaProfissionalRB)
            If Not AuxCAT1.IsNew Then auxCategoriaProfOLD = AuxCAT1.Categoria

            Dim AuxCAT2 As New CategoriaProfissional(DTOTS._FKCategoriaProfissional)
            If Not AuxCAT2.IsNew Then auxCategoriaProfNEW = AuxCAT2.Categoria

            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Categoria Prof.: " & auxCategoriaProfOLD, "Categoria Prof.: " & auxCategoriaProfNEW, _
                                       UtilizadorLOG)
        End If

        Dim auxDouble As Double = 0
        If TS.HorarioFonteFinanc111HasValue Then auxDouble = TS.HorarioFonteFinanc111

        ' Doubles are compared exactly, so any difference in the stored value, however small,
        ' produces an entry.
        If DTOTS.Horario_FF111 <> auxDouble Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Horário FF(1): " & auxDouble, "Horário FF(1): " & DTOTS.Horario_FF111, _
                                       UtilizadorLOG)
        End If

        auxDouble = 0
        If TS.HorarioFonteFinanc123HasValue Then auxDouble = TS.HorarioFonteFinanc123

        If DTOTS.Horario_FF123 <> auxDouble Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Horário FF(2): " & auxDouble, "Horário FF(2): " & DTOTS.Horario_FF123, _
                                       UtilizadorLOG)
        End If

        auxDouble = 0
        If TS.HorarioFonteFinanc242HasValue Then auxDouble = TS.HorarioFonteFinanc242

        If DTOTS.Horario_FF242 <> auxDouble Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Horário FF(3): " & auxDouble, "Horário FF(3): " & DTOTS.Horario_FF242, _
                                       UtilizadorLOG)
        End If

        auxDouble = 0
        If TS.HorarioCompletoHasValue Then auxDouble = TS.HorarioCompleto

        If DTOTS.Horario_Completo <> auxDouble Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Horário Completo: " & auxDouble, "Horário Completo: " & DTOTS.Horario_Completo, _
                                       UtilizadorLOG)
        End If

        Dim auxInt As Integer = 0
        If TS.FeriasConcedidasHasValue Then auxInt = TS.FeriasConcedidas

        If DTOTS.Ferias_Concedidas <> auxInt Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Férias Concedidas: " & auxInt, "Férias Concedidas: " & DTOTS.Ferias_Concedidas, _
                                       UtilizadorLOG)
        End If

        auxInt = 0
        If TS.FeriasAcumuladasHasValue Then auxInt = TS.FeriasAcumuladas

        If DTOTS.Ferias_Acumuladas <> auxInt Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Férias Acumuladas: " & auxInt, "Férias Acumuladas: " & DTOTS.Ferias_Acumuladas, _
                                       UtilizadorLOG)
        End If

        auxInt = 0
        If TS.FeriasGozadasHasValue Then auxInt = TS.FeriasGozadas

        If DTOTS.Ferias_Gozadas <> auxInt Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Férias Gozadas: " & auxInt, "Férias Gozadas: " & DTOTS.Ferias_Gozadas, _
                                       UtilizadorLOG)
        End If

        auxInt = 0
        ' CInt rounds any fractional value before comparing, so a stored 2.4 compares as 2 and
        ' logs nothing against a DTO value of 2.
        If TS.FeriasFaltasHasValue Then auxInt = CInt(TS.FeriasFaltas)

        If DTOTS.Ferias_Faltas <> auxInt Then
            SaveAlteracaoIdentificacao(FKPessoal, "ALTERAÇÃO TEMPO SERVIÇO - " & auxAnoDescricao, _
                                       "Férias Faltas: " & auxInt, "Férias Faltas: " & DTOTS.Ferias_Faltas, _
                                       UtilizadorLOG)
        End If

    End Sub

#End Region

#Region "SAVE LOG IDENTIFICAÇÃO"
    ''' <summary>
    ''' Creates a fresh D_LogIdentificacao (id 0) for each call, so every change is its own row.
    ''' Save receives the acting user's name.
    ''' </summary>
    Public Sub SaveAlteracaoIdentificacao(FKPessoal As Integer, ByVal TipoRegisto As String, ByVal SituacaoAnterior As String, _
                                          ByVal SituacaoAtual As String, ByVal UtilizadorLOG As String)

        Dim auxLOGIdent As New D_LogIdentificacao(0)
        auxLOGIdent.Fk_Pessoal = FKPessoal
        auxLOGIdent.TipoRegisto = TipoRegisto
        ' Both situation texts are cut to their first 250 characters, and shorter text is kept
        ' whole. TipoRegisto is not cut, so callers keep it short.
        auxLOGIdent.SituacaoAnterior = Strings.Left(SituacaoAnterior, 250)
        auxLOGIdent.SituacaoAtual = Strings.Left(SituacaoAtual, 250)

        auxLOGIdent.Save(UtilizadorLOG)

    End Sub

    ''' <summary>
    ''' Logs deduction changes under the "DESCONTOS" type. When no saved deduction exists, one
    ''' "added" entry is written; otherwise the saved PessoalDesconto row is compared with the
    ''' incoming values, one entry per differing field.
    ''' </summary>
    Public Sub SaveAlteracaoTabelaDescontos(idPessoal As Integer, idPessoalDesconto As Integer, idDesconto As Integer, _
                                            abreviaturaDesconto As String, tipoValorPercentagem As String, valorPercentagem As Double, _
                                            numBeneficiario As String, dataLimite As String, utilizadorLog As String)

        ' Id 0 means a new deduction, so a single entry "--" → abbreviation is written.
        If idPessoalDesconto = 0 Then
            Dim auxAbreviaturaDesconto As String = abreviaturaDesconto

            ' With no abbreviation supplied, the text falls back to DescontoX of the Desconto
            ' loaded by idDesconto.
            Select Case auxAbreviaturaDesconto
                Case ""
                    Dim auxDesconto As New Desconto(idDesconto)
                    auxAbreviaturaDesconto = auxDesconto.DescontoX
            End Select

            SaveAlteracaoIdentificacao(idPessoal, "DESCONTOS", "--", auxAbreviaturaDesconto, utilizadorLog)
        Else

            Dim auxPessoalDesconto As New PessoalDesconto(idPessoalDesconto)
            ' An id that loads no row is treated like a new deduction and logged the same way.
            If auxPessoalDesconto.IsNew Then
                Dim auxAbreviaturaDesconto As String = abreviaturaDesconto

                Select Case auxAbreviaturaDesconto
                    Case ""
                        Dim auxDesconto As New Desconto(idDesconto)
                        auxAbreviaturaDesconto = auxDesconto.DescontoX
                End Select

                SaveAlteracaoIdentificacao(idPessoal, "DESCONTOS", "--", auxAbreviaturaDesconto, utilizadorLog)
            Else

                ' From here the prefix uses abreviaturaDesconto exactly as passed, with no
                ' Desconto lookup, so an empty argument gives "() Tipo: …".
                If auxPessoalDesconto.TipoValorPercent <> tipoValorPercentagem Then
                    SaveAlteracaoIdentificacao(idPessoal, "DESCONTOS", _
                                               "(" & abreviaturaDesconto & ") Tipo: " & auxPessoalDesconto.TipoValorPercent & "", _
                                               "(" & abreviaturaDesconto & ") Tipo: " & tipoValorPercentagem & "", _
                                               utilizadorLog)
                End If

                ' Exact Double comparison, as with the service-time hours.
                If auxPessoalDesconto.ValorPercentagem <> valorPercentagem Then
                    SaveAlteracaoIdentificacao(idPessoal, "DESCONTOS", _
                                               "(" & abreviaturaDesconto & ") Valor: " & auxPessoalDesconto.ValorPercentagem & "", _
                                               "(" & abreviaturaDesconto & ") Valor: " & valorPercentagem & "", _
                                               utilizadorLog)
                End If

                If auxPessoalDesconto.NumBeneficiario <> numBeneficiario Then
                    SaveAlteracaoIdentificacao(idPessoal, "DESCONTOS", _
                                               "(" & abreviaturaDesconto & ") Nº: " & auxPessoalDesconto.NumBeneficiario & "", _
                                               "(" & abreviaturaDesconto & ") Nº: " & numBeneficiario & "", _
                                               utilizadorLog)
                End If

                ' The saved deduction has no limit date, so only an incoming date of at least 8
                ' characters after trimming (a full date) is logged. The old side is shown as
                ' "--".
                If Not auxPessoalDesconto.DataLimiteHasValue() Then

                    If Strings.Trim(dataLimite).Length >= 8 Then
                        If auxPessoalDesconto.DataLimite.To_ddmmyyyy_ZeroPadded() <> dataLimite Then
                            SaveAlteracaoIdentificacao(idPessoal, "DESCONTOS", _
                                                       "(" & abreviaturaDesconto & ") Data Limite: --", _
                                                       "(" & abreviaturaDesconto & ") Data Limite: " & dataLimite & "", _
                                                       utilizadorLog)
                        End If
                    End If

                Else

                    ' A saved date is compared as zero-padded text against the incoming string. A
                    ' blank or short dataLimite counts as the date being removed and logs old date
                    ' → "--".
                    If Strings.Trim(dataLimite).Length >= 8 Then
                        If auxPessoalDesconto.DataLimite.To_ddmmyyyy_ZeroPadded <> dataLimite Then
                            SaveAlteracaoIdentificacao(idPessoal, "DESCONTOS", _
                                                       "(" & abreviaturaDesconto & ") Data Limite: " & auxPessoalDesconto.DataLimite.To_ddmmyyyy_ZeroPadded & "", _
                                                       "(" & abreviaturaDesconto & ") Data Limite: " & dataLimite & "", _
                                                       utilizadorLog)
                        End If
                    Else
                        SaveAlteracaoIdentificacao(idPessoal, "DESCONTOS", _
                                                   "(" & abreviaturaDesconto & ") Data Limite: " & auxPessoalDesconto.DataLimite.To_ddmmyyyy_ZeroPadded & "", _
                                                   "(" & abreviaturaDesconto & ") Data Limite: --", _
                                                   utilizadorLog)
                    End If

                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads the first log row whose Fk_Pessoal matches. If that row is not new, at least one entry
    ''' exists.
    ''' </summary>
    Public Function CheckPessoalTemLogAlteracoesIdentificacao(ByVal FKPessoal As Integer) As Boolean
        Dim auxLog As New D_LogIdentificacao(D_LogIdentificacao.Columns.Fk_Pessoal, FKPessoal)
        Return Not auxLog.IsNew
    End Function

    ''' <summary>
    ''' Merges three sources into one list: D_LogIdentificacao rows, deleted-step rows from
    ''' pessoalescaloesapagados, and career-progression entries parsed from D_LOG.
    ''' </summary>
    Public Function GetLogsAlteracoesIdentificacao(ByVal FKPessoal As Integer) As List(Of DTOLogIdentificacao)

        Dim Result As List(Of DTOLogIdentificacao)

        Dim AuxList As New List(Of DTOLogIdentificacao)

        Dim SQL As String

        ' These six columns set the shape of the UNION. The second SELECT must give the same
        ' number of columns in the same order with compatible types, because UNION matches columns
        ' by position.
        SQL = "SELECT " & D_LogIdentificacao.Pk_LogIdentificacaoColumn.QualifiedName & ", " & _
        D_LogIdentificacao.TipoRegistoColumn.QualifiedName & ", "

        SQL &= D_LogIdentificacao.SituacaoAnteriorColumn.QualifiedName & ", " & _
        D_LogIdentificacao.SituacaoAtualColumn.QualifiedName & ", " & _
        D_LogIdentificacao.CreatedOnColumn.QualifiedName & ", "

        SQL &= D_LogIdentificacao.CreatedByColumn.QualifiedName & " "

        SQL &= "FROM " & GalmelioDal.DALPESSOAL.Tables.D_LogIdentificacao & " "

        ' The id is concatenated here as an integer, while the second SELECT takes the same value
        ' through the @FKPessoal parameter passed to Q.
        SQL &= "WHERE (" & D_LogIdentificacao.Fk_PessoalColumn.QualifiedName & " = " & FKPessoal & ") "

        ' Plain UNION also drops rows that are exact duplicates across the two parts.
        SQL &= "UNION "
        ' Deleted steps get PK 0 and type 'ESCALAO_APAGADO'. The old situation joins step, index
        ' and salary with the change date as zero-padded dd-mm-yyyy; day 5, month 3, year 2021
        ' gives "(05-03-2021)". The new situation is always '--'.
        SQL &= "Select 0 AS PK_LogIdentificacao, 'ESCALAO_APAGADO' AS TipoRegisto, '(Esc.) ' + cast(Escalao AS Varchar(10)) + ' » (Ind.)' + cast(indice AS Varchar(10)) + ' » (Venc.)' + CAST(Vencimento AS Varchar(50)) + "
        SQL &= "' (' + case when (day(DataAlteracao)<10) then '0' else '' end + cast(Day(DataAlteracao) AS VARCHAR(10)) + '-' + case when (month(DataAlteracao)<10) then '0' else '' end + cast(month(DataAlteracao) AS VARCHAR(10)) + '-' + CAST(YEAR(DataAlteracao) AS VARCHAR(10)) + ')' AS SituacaoAnterior, '--' AS SituacaoAtual, CreatedON, CreatedBy "
        SQL &= "FROM pessoalescaloesapagados "
        ' Rows without DataAlteracao are excluded. Under SQL Server's default NULL concatenation,
        ' the date parts would otherwise make the whole SituacaoAnterior NULL.
        SQL &= "where (idfuncionario = @FKPessoal) AND (NOT DataAlteracao IS NULL) "
        ' In a UNION this ORDER BY sorts the combined result, newest first.
        SQL &= "order by CreatedOn DESC"

        Dim dt As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("FKPessoal", FKPessoal))

        dt.OrderBy("CreatedOn", False)

        'ALTERAÇÕES AO ESTADO CIVIL (LOG)
        For Each r As DataRow In dt.Rows
            ' Each column is read with the second argument as the fallback. A missing CreatedOn
            ' becomes 1900-01-01.
            Dim auxTipoRegisto As String = r.Try(Of String)("TipoRegisto", "")
            Dim auxSituacaoAnterior As String = r.Try(Of String)("SituacaoAnterior", "")
            Dim auxSituacaoAtual As String = r.Try(Of String)("SituacaoAtual", "")
            Dim auxDateTime As DateTime = r.Try(Of DateTime)("CreatedOn", New DateTime(1900, 1, 1, 0, 0, 0))
            Dim auxUser As String = r.Try(Of String)("CreatedBy", "")

            ' Marital-status entries store ids as text. A numeric 0 is shown as "--", and a known
            ' id is replaced by its EstadoCivil name. An unknown id or non-numeric text is left as
            ' stored.
            If auxTipoRegisto = "ESTADO_CIVIL" Then
                If IsNumeric(auxSituacaoAnterior) Then
                    If CInt(auxSituacaoAnterior) = 0 Then
                        auxSituacaoAnterior = "--"
                    Else
                        Dim ec As New EstadosCivi(CInt(auxSituacaoAnterior))
                        If Not ec.IsNew Then
                            auxSituacaoAnterior = ec.EstadoCivil
                        End If
                    End If
                End If

                If IsNumeric(auxSituacaoAtual) Then
                    If CInt(auxSituacaoAtual) = 0 Then
                        auxSituacaoAtual = "--"
                    Else
                        Dim ec As New EstadosCivi(CInt(auxSituacaoAtual))
                        If Not ec.IsNew Then
                            auxSituacaoAtual = ec.EstadoCivil
                        End If
                    End If
                End If
            End If

            ' Deleted-step rows arrive here with PK 0. The date is passed both as a DateTime and
            ' as formatted text.
            AuxList.Add(New DTOLogIdentificacao(r.Try(Of Integer)("Pk_LogIdentificacao", 0), _
                                                auxTipoRegisto, _
                                                auxSituacaoAnterior, _
                                                auxSituacaoAtual, _
                                                auxDateTime, _
                                                auxDateTime.To_ddmmyyyyhhmmss, _
                                                auxUser))
        Next

        'Mudança de progressão de escalão
        Dim aux_add_log As Boolean = False
        ' The LIKE pattern keeps the semicolons around the id, so FKPessoal 12 matches ";
        ' FKPessoal:12;" but not "; FKPessoal:123;".
        SQL = "select registolog, CreatedOn, CreatedBy "
        SQL &= "FROM D_LOG "
        SQL &= "where (TipoLOG = 'ATIVOU/DESATIVOU PROGRESSAO CARREIRA VENCIMENTO') and (RegistoLOG like '%; FKPessoal:" & FKPessoal & ";%') order by PK_LOG desc"
        dt = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, SQL, MilaLia.Core.SQL.EmptyParam)
        For Each r As DataRow In dt.Rows
            Dim auxRegistoLOG As String = r.Try(Of String)("RegistoLOG", "")
            ' The log text is split on ";". A field must start with a space before "Anterior" or
            ' "Atual" to match, and its value is only the text between the first and second colon.
            ' Example: "; Anterior:X; Atual:Y;" gives "X" and "Y".
            Dim listaDataRegistoLOG() As String = Split(auxRegistoLOG, ";")
            Dim valor_anterior As String = ""
            Dim valor_atual As String = ""
            For Each campo As String In listaDataRegistoLOG
                If campo.StartsWith(" Anterior") Then
                    Dim campo_split() As String = Split(campo, ":")
                    valor_anterior = campo_split(1)
                End If
                If campo.StartsWith(" Atual") Then
                    Dim campo_split() As String = Split(campo, ":")
                    valor_atual = campo_split(1)
                End If
            Next
            ' Rows carrying neither value add nothing and are skipped.
            If valor_anterior = "" AndAlso valor_atual = "" Then
                Continue For
            End If
            Dim auxDateTime As DateTime = r.Try(Of DateTime)("CreatedOn", New DateTime(1900, 1, 1, 0, 0, 0))
            Dim auxUser As String = r.Try(Of String)("CreatedBy", "")

            ' Set only when a D_LOG entry is appended, because those entries break the date order
            ' of the first query.
            aux_add_log = True
            AuxList.Add(New DTOLogIdentificacao(0, _
                                                "PROGRESSÃO CARREIRA", _
                                                valor_anterior, _
                                                valor_atual, _
                                                auxDateTime, _
                                                auxDateTime.To_ddmmyyyyhhmmss, _
                                                auxUser))
        Next

        If aux_add_log Then
            ' Re-sorts the merged list newest first on _DataAlteracao. Without progression
            ' entries, the list keeps the order from the first query.
            Result = AuxList.OrderByDescending(Function(x) x._DataAlteracao).ToList()
        Else
            Result = AuxList

        End If

        Return Result
    End Function

#End Region


End Class

End Namespace
