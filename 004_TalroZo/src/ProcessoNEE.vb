' Wraps one ProcessoNEE record for a student (FkAluno) and AnoLectivo, together with its factor
' lines (LinhasProcessoNEE) and reports (RelatoriosNEE). A constructor loads the row into private
' fields once. Every write method then reloads the row by _idProcesso, changes only the columns it
' owns and saves, so the private fields are a snapshot that later writes do not refresh. Shared
' methods create a process or test for one without needing an instance. Factor edits and deletions
' are recorded through EnsinoBasico.LogService with the caller's user and IP.
Imports System.Transactions
Imports InovarDal.DALENSINOBASICO
Imports InovarDal
Imports SubSonic
Imports System.Web
Imports TalroZo.GLOBAL_

Public Class ProcessoNEE
    ''' <summary>
    ''' Primary key of the process row. Every instance method uses it to reload or delete, so a
    ''' constructor must set it before any write.
    ''' </summary>
    Private _idProcesso As Integer
    Private _idAluno As Integer
    Private _dataInicio As String
    Private _dataFim As String
    Private _estado As Integer
    Private _anoLectivo As Integer
    Private _temNecessidadesVisao As Boolean
    Private _temNecessidadesAudicao As Boolean
    Private _temNecessidadesMotora As Boolean
    Private _temNecessidadesCognitiva As Boolean
    Private _temNecessidadesEmocionalPersonalidade As Boolean
    Private _temNecessidadesSaude As Boolean
    Private _temNecessidadesComunicacional As Boolean
    Private _necessidadeConfirmada As Boolean
    Private _razoesNecessidade As String
    Private _dataNecessidadeConfirmada As String

    Private _medidasAdoptar As String
    Private _dataRelatorioMedidasAdoptar As String
    Private _medidasAdoptarElaboradoPor As String
    Private _temConcordanciaEE As Boolean
    Private _dataConcordanciaEE As String
    Private _dataHomologacao As String
    ''' <summary>
    ''' Holds 0 when the column is null, and GravaPEINEE likewise treats 0 as "no value" when
    ''' writing.
    ''' </summary>
    Private _condenadorId As Integer
    Private _idProfessorProposta As Integer
    ''' <summary>
    ''' Used only for TryGetValue, which returns the given default ("" or 0) when the value is
    ''' missing.
    ''' </summary>
    Private utils As New UtilService

    ''' <summary>
    ''' Loads by student and year and fills only the key, student, start and end dates, state and
    ''' year. The need flags, measures and other dates keep their defaults (False or Nothing). A
    ''' matching row is expected, because its members are read directly.
    ''' </summary>
    Public Sub New(ByVal idAluno As Integer, ByVal anoLectivo As Integer)
        Dim processo As DALENSINOBASICO.ProcessoNEE
        processo = DB.Select.From(DALENSINOBASICO.ProcessoNEE.Schema).Where(DALENSINOBASICO.ProcessoNEE.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(DALENSINOBASICO.ProcessoNEE.Columns.FkAluno).IsEqualTo(idAluno).ExecuteSingle(Of DALENSINOBASICO.ProcessoNEE)()
        _idProcesso = processo.Pk_ProcessoEE
        _idAluno = processo.FkAluno
        ' TryGetValue turns a missing date into an empty string. No 1900 check is applied here,
        ' unlike the other constructor.
        _dataInicio = utils.TryGetValue(Of String)(processo.DataInicio, "")
        _dataFim = utils.TryGetValue(Of String)(processo.DataFim, "")
        _estado = processo.Estado
        _anoLectivo = processo.AnoLectivo
    End Sub

    ''' <summary>
    ''' Loads by primary key and fills every field. A nullable flag reads as False when its column
    ''' has no value, and text and id columns fall back to "" or 0.
    ''' </summary>
    Public Sub New(ByVal idProcessoNEE As Integer)
        Dim processo As DALENSINOBASICO.ProcessoNEE
        processo = New DALENSINOBASICO.ProcessoNEE(idProcessoNEE)
        _idProcesso = processo.Pk_ProcessoEE
        _idAluno = processo.FkAluno
        _estado = processo.Estado
        _anoLectivo = processo.AnoLectivo
        _temNecessidadesVisao = If(processo.TemNecessidadesVisaoHasValue, processo.TemNecessidadesVisao, False)
        _temNecessidadesAudicao = If(processo.TemNecessidadesAudicaoHasValue, processo.TemNecessidadesAudicao, False)
        _temNecessidadesMotora = If(processo.TemNecessidadesMotoraHasValue, processo.TemNecessidadesMotora, False)
        _temNecessidadesCognitiva = If(processo.TemNecessidadesCognitivaHasValue, processo.TemNecessidadesCognitiva, False)
        _temNecessidadesEmocionalPersonalidade = If(processo.TemNecessidadesEmocionalPersonalidadeHasValue, processo.TemNecessidadesEmocionalPersonalidade, False)
        _temNecessidadesSaude = If(processo.TemNecessidadesSaudeHasValue, processo.TemNecessidadesSaude, False)
        _temNecessidadesComunicacional = If(processo.TemNecessidadesComunicacionalHasValue, processo.TemNecessidadesComunicacional, False)
        _necessidadeConfirmada = If(processo.NecessidadeConfirmadaHasValue, processo.NecessidadeConfirmada, False)
        _temConcordanciaEE = If(processo.TemConcordanciaEEHasValue, processo.TemConcordanciaEE, False)
        _medidasAdoptarElaboradoPor = utils.TryGetValue(Of String)(processo.MedidasAdoptarElaboradoPor, "")
        _condenadorId = utils.TryGetValue(Of Integer)(processo.CondenadorId, 0)
        _razoesNecessidade = utils.TryGetValue(Of String)(processo.RazoesNecessidade, "")
        _dataConcordanciaEE = utils.TryGetValue(Of String)(processo.DataConcordanciaEE, "")
        _medidasAdoptar = utils.TryGetValue(Of String)(processo.MedidasAdoptar, "")
        _idProfessorProposta = utils.TryGetValue(Of Integer)(processo.Fk_ProfessorProposta, 0)


        ' Each date is kept only when it is present and its text differs from "01-01-1900" after
        ' being reformatted as zero-padded day-month-year and passed through CDateMinha. Otherwise
        ' the field is an empty string, so a stored value that formats to that text reads back as
        ' blank.
        Me._dataInicio = If(((processo.DataInicioHasValue AndAlso TalroZo.GLOBAL_.UtilService.CDateMinha(MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(processo.DataInicio)).ToString() <> "01-01-1900")), processo.DataInicio.ToString(), "")
        Me._dataFim = If(((processo.DataFimHasValue AndAlso TalroZo.GLOBAL_.UtilService.CDateMinha(MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(processo.DataFim)).ToString() <> "01-01-1900")), processo.DataFim.ToString(), "")
        Me._dataNecessidadeConfirmada = If(((processo.DataNecessidadeConfirmadaHasValue AndAlso TalroZo.GLOBAL_.UtilService.CDateMinha(MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(processo.DataNecessidadeConfirmada)).ToString() <> "01-01-1900")), processo.DataNecessidadeConfirmada.ToString(), "")
        Me._dataRelatorioMedidasAdoptar = If(((processo.DataRelatorioMedidasAdoptarHasValue AndAlso TalroZo.GLOBAL_.UtilService.CDateMinha(MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(processo.DataRelatorioMedidasAdoptar)).ToString() <> "01-01-1900")), processo.DataRelatorioMedidasAdoptar.ToString(), "")
        Me._dataHomologacao = If(((processo.DataHomologacaoHasValue AndAlso TalroZo.GLOBAL_.UtilService.CDateMinha(MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(processo.DataHomologacao)).ToString() <> "01-01-1900")), processo.DataHomologacao.ToString(), "")

    End Sub

    ''' <summary>
    ''' Empty input clears the start date, because HasValue is reset first and a date is assigned
    ''' only for non-empty text. Non-empty text is converted with CType under the current culture
    ''' and throws if it cannot be parsed.
    ''' </summary>
    Public Sub GravaAlteraDataInicoNEE(ByVal dataInicio As String)
        Dim processo As DALENSINOBASICO.ProcessoNEE = New DALENSINOBASICO.ProcessoNEE(_idProcesso)
        processo.DataInicioHasValue = False
        If dataInicio <> "" Then processo.DataInicio = CType(dataInicio, Date)

        processo.Save()
    End Sub

    ''' <summary>
    ''' Loads the report with idRelatorio and overwrites its date, owning process and text. It then
    ''' saves and returns the key read after Save, which is the generated key when a new row was
    ''' written.
    ''' </summary>
    Public Function CriaAlteraDataRelatorio(ByVal dataRelatorio As String, ByVal idRelatorio As Integer, ByVal texto As String) As Integer

        Dim relatorio As New DALENSINOBASICO.RelatoriosNEE(idRelatorio)

        ' dataRelatorio must parse as a date; unlike the start date, there is no empty case here.
        relatorio.DataRelatorio = CType(dataRelatorio, Date)
        relatorio.Fk_ProcessoNEE = _idProcesso
        relatorio.Relatorio = texto
        relatorio.Save()

        Return relatorio.Pk_RelatorioNEE

    End Function


    ''' <summary>
    ''' Shared, so it needs no loaded process. It inserts a row with state 0 and the proposing
    ''' teacher, and returns the key generated on save. It does not call
    ''' EsteAlunoJaTemProcessoPorAno itself.
    ''' </summary>
    Public Shared Function CriarUmNovoProcessoNEE(ByVal idAluno As Integer, ByVal anoLectivo As Integer, ByVal idProfessor As Integer) As Integer
        Dim processoNEE As New DALENSINOBASICO.ProcessoNEE
        processoNEE.FkAluno = idAluno
        processoNEE.AnoLectivo = anoLectivo
        processoNEE.Fk_ProfessorProposta = idProfessor
        processoNEE.Estado = 0

        processoNEE.Save()

        Return processoNEE.Pk_ProcessoEE


    End Function

    ''' <summary>
    ''' Deletes only the process row. It returns True once the delete call returns; any exception
    ''' from that call propagates instead of producing False.
    ''' </summary>
    Public Function RemoverProcessoNEE() As Boolean
        Dim removido As Boolean
        DALENSINOBASICO.ProcessoNEE.Delete(_idProcesso)
        removido = True

        Return removido
    End Function

    ''' <summary>
    ''' Deletes the factor lines and reports that reference this process before the process itself,
    ''' so no child row is left pointing at a removed key. The three deletes are separate calls.
    ''' </summary>
    Public Sub RemoveProcessoAndRelations()
        DALENSINOBASICO.LinhasProcessoNEE.Delete(DALENSINOBASICO.LinhasProcessoNEE.Columns.Fk_ProcessoNEE, _idProcesso)
        DALENSINOBASICO.RelatoriosNEE.Delete(DALENSINOBASICO.RelatoriosNEE.Columns.Fk_ProcessoNEE, _idProcesso)
        DALENSINOBASICO.ProcessoNEE.Delete(_idProcesso)
    End Sub

    ''' <summary>
    ''' Uses the same student and year filter as the first constructor and returns the query's
    ''' scalar result converted to Boolean.
    ''' </summary>
    Public Shared Function EsteAlunoJaTemProcessoPorAno(ByVal idAluno As Integer, ByVal anoLectivo As Integer) As Boolean


        Return DB.Select.From(DALENSINOBASICO.ProcessoNEE.Schema).
        Where(DALENSINOBASICO.ProcessoNEE.Columns.AnoLectivo).IsEqualTo(anoLectivo).
        And(DALENSINOBASICO.ProcessoNEE.Columns.FkAluno).IsEqualTo(idAluno).ExecuteScalar(Of Boolean)()

    End Function

    ''' <summary>
    ''' Returns True when the process has any factor line or a stored start date; either one blocks
    ''' deletion.
    ''' </summary>
    Public Function ProcessoNEENaoPodeSerEliminado() As Boolean
        Dim temNecessidades As Boolean = Me.TenhoNecessidadesAssociadas()
        Dim temDataInicio As Boolean = Me.tenhoDataDeInicio()

        Return Me.TenhoNecessidadesAssociadas _
            OrElse (Me.tenhoDataDeInicio())

    End Function

    ''' <summary>
    ''' Queries LinhasProcessoNEE for rows of this process and returns the scalar result as Boolean.
    ''' </summary>
    Private Function TenhoNecessidadesAssociadas() As Boolean


        Return DB.Select.From(DALENSINOBASICO.LinhasProcessoNEE.Schema).
            Where(DALENSINOBASICO.LinhasProcessoNEE.Columns.Fk_ProcessoNEE).IsEqualTo(_idProcesso) _
            .ExecuteScalar(Of Boolean)()
    End Function

    ''' <summary>
    ''' Checks the database rather than _dataInicio, so it also sees a start date saved after this
    ''' instance was built.
    ''' </summary>
    Private Function tenhoDataDeInicio() As Boolean

        Return DB.Select.From(DALENSINOBASICO.ProcessoNEE.Schema).
            Where(DALENSINOBASICO.ProcessoNEE.Columns.DataInicio).IsNotNull.
            And(DALENSINOBASICO.ProcessoNEE.Columns.Pk_ProcessoEE).IsEqualTo(_idProcesso) _
            .ExecuteScalar(Of Boolean)()

    End Function

    ''' <summary>
    ''' Director-side save of a factor line. It writes the same qualificacao to both Qualificacao
    ''' and QualificacaoDirectorTurma and approves the line unless the qualification is 0. For
    ''' example, 3 sets AprovadoDirectorTurma to True, while 0 sets it to False.
    ''' </summary>
    Public Sub AdicionaAlteraFactoresDT(ByVal idLinhasProcesso As Integer, ByVal idFactor As Integer, ByVal qualificacao As Integer, ByVal utilizador As String, ByVal ip As String)
        Dim linhas As DALENSINOBASICO.LinhasProcessoNEE = New DALENSINOBASICO.LinhasProcessoNEE(idLinhasProcesso)
        Dim aprovado = True
        ' Second load of the same row, left unchanged, so the change log receives the values as
        ' they were before this edit.
        Dim linhasBkp As DALENSINOBASICO.LinhasProcessoNEE = New DALENSINOBASICO.LinhasProcessoNEE(idLinhasProcesso)
        linhas.Fk_ProcessoNEE = _idProcesso
        linhas.Qualificacao = qualificacao
        linhas.QualificacaoDirectorTurma = qualificacao
        linhas.Fk_Factor = idFactor
        If qualificacao = 0 Then
            aprovado = False
        End If
        linhas.AprovadoDirectorTurma = aprovado
        ' Read before Save so that the log branch below reflects the record's state before
        ' writing.
        Dim novo = linhas.IsNew
        ' Save is skipped when nothing changed, but the log entry below is written either way.
        If linhas.IsDirty Then
            linhas.Save()
        End If

        Dim logService As New EnsinoBasico.LogService(utilizador, ip)
        If novo Then
            logService.fucinalidadeNova(linhas)
        Else
            logService.funcionalidadeAlterada(linhasBkp)
        End If

    End Sub

    ''' <summary>
    ''' Teacher-side save of a factor line. It sets Qualificacao and QualificacaoProfessor, marks
    ''' AprovadoDocente and resets AprovadoDirectorTurma to False, so any edit here clears director
    ''' approval.
    ''' </summary>
    Public Sub AdicionaAlteraFactoresD(ByVal idLinhasProcesso As Integer, ByVal idFactor As Integer, ByVal qualificacao As Integer, ByVal utilizador As String, ByVal ip As String)
        Dim linhas As DALENSINOBASICO.LinhasProcessoNEE = New DALENSINOBASICO.LinhasProcessoNEE(idLinhasProcesso)
        Dim linhasBkp As DALENSINOBASICO.LinhasProcessoNEE = New DALENSINOBASICO.LinhasProcessoNEE(idLinhasProcesso)
        linhas.Fk_ProcessoNEE = _idProcesso
        linhas.Qualificacao = qualificacao
        linhas.Fk_Factor = idFactor
        linhas.AprovadoDocente = True
        linhas.AprovadoDirectorTurma = False
        linhas.QualificacaoProfessor = qualificacao
        Dim novo = linhas.IsNew
        If linhas.IsDirty Then
            linhas.Save()
        End If

        Dim logService As New EnsinoBasico.LogService(utilizador, ip)
        If novo Then
            logService.fucinalidadeNova(linhas)
        Else
            logService.funcionalidadeAlterada(linhasBkp)
        End If


    End Sub

    ''' <summary>
    ''' Reloads the row and saves only when the new text differs, so unchanged text causes no write.
    ''' The AP and FA variants below follow the same pattern on their own columns.
    ''' </summary>
    Public Sub AdicionaObservacoesProcessoFC(ByVal texto As String)

        Dim processo As DALENSINOBASICO.ProcessoNEE = New DALENSINOBASICO.ProcessoNEE(_idProcesso)
        processo.ObseracoesFC = texto
        If processo.IsDirty Then
            processo.Save()
        End If
    End Sub

    Public Sub AdicionaObservacoesProcessoAP(ByVal texto As String)

        Dim processo As DALENSINOBASICO.ProcessoNEE = New DALENSINOBASICO.ProcessoNEE(_idProcesso)
        processo.ObseracoesAP = texto
        If processo.IsDirty Then
            processo.Save()
        End If
    End Sub

    Public Sub AdicionaObservacoesProcessoFA(ByVal texto As String)

        Dim processo As DALENSINOBASICO.ProcessoNEE = New DALENSINOBASICO.ProcessoNEE(_idProcesso)
        processo.ObseracoesFA = texto
        If processo.IsDirty Then
            processo.Save()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the line first, then logs only its id, since no row remains to describe.
    ''' </summary>
    Public Sub EliminaFactores(ByVal idLinhaProcesso As Integer, ByVal utilizador As String, ByVal ip As String)

        DALENSINOBASICO.LinhasProcessoNEE.Delete(idLinhaProcesso)

        Dim logService As New EnsinoBasico.LogService(utilizador, ip)
        logService.funcionalidadeApagada(idLinhaProcesso)


    End Sub

    ''' <summary>
    ''' Deletes one report by its key without checking that the report belongs to this process.
    ''' </summary>
    Public Sub EliminaRelatorio(ByVal idRelatorio As Integer)

        DALENSINOBASICO.RelatoriosNEE.Delete(idRelatorio)

    End Sub

    ''' <summary>
    ''' Writes the need flags, confirmation and reasons from the DTO. An empty
    ''' dataNecessidadeConfirmada clears the stored date; any other text must parse with CDate.
    ''' </summary>
    Public Sub GravaDecisao(ByVal dto As DALDTOs.DtoDecisaoEnsinoEspecial)

        Dim processo As DALENSINOBASICO.ProcessoNEE = New DALENSINOBASICO.ProcessoNEE(_idProcesso)
        processo.TemNecessidadesVisao = dto.temNecessidadesVisao
        processo.TemNecessidadesAudicao = dto.temNecessidadesAudicao
        processo.TemNecessidadesMotora = dto.temNecessidadesMotora
        processo.TemNecessidadesCognitiva = dto.temNecessidadesCognitiva
        processo.TemNecessidadesEmocionalPersonalidade = dto.temNecessidadesEmocionalPersonalidade
        processo.TemNecessidadesSaude = dto.temNecessidadesSaude
        processo.TemNecessidadesComunicacional = dto.temNecessidadesComunicacional
        processo.NecessidadeConfirmada = dto.necessidadeConfirmada
        processo.RazoesNecessidade = dto.razoesNecessidade
        If dto.dataNecessidadeConfirmada = "" Then
            processo.DataNecessidadeConfirmadaHasValue = False
        Else
            processo.DataNecessidadeConfirmada = CDate(dto.dataNecessidadeConfirmada)
        End If

        If processo.IsDirty Then processo.Save()
    End Sub

    ''' <summary>
    ''' Each optional column is first marked as having no value and then set only when the DTO
    ''' supplies one, so condenadorId 0 or an empty date string leaves that column null. For
    ''' example, condenadorId 0 clears a previously stored CondenadorId.
    ''' </summary>
    Public Sub GravaPEINEE(ByVal dto As DALDTOs.DtoPEINEE)


        Dim processo As DALENSINOBASICO.ProcessoNEE = New DALENSINOBASICO.ProcessoNEE(_idProcesso)
        processo.MedidasAdoptarElaboradoPor = dto.medidasAdoptarElaboradoPor
        processo.MedidasAdoptar = dto.medidasAdoptar
        processo.TemConcordanciaEE = dto.temConcordanciaEE
        processo.CondenadorIdHasValue = False
        If dto.condenadorId <> 0 Then processo.CondenadorId = dto.condenadorId
        processo.DataHomologacaoHasValue = False
        If dto.dataHomologacao <> "" Then processo.DataHomologacao = CDate(dto.dataHomologacao)
        processo.DataConcordanciaEEHasValue = False
        If dto.dataConcordanciaEE <> "" Then processo.DataConcordanciaEE = CDate(dto.dataConcordanciaEE)

        processo.DataRelatorioMedidasAdoptarHasValue = False
        If dto.dataRelatorioMedidasAdoptar <> "" Then processo.DataRelatorioMedidasAdoptar = CDate(dto.dataRelatorioMedidasAdoptar)
        ' Instance fields such as _medidasAdoptar are not updated here; a fresh instance is needed
        ' to read the saved values.
        If processo.IsDirty Then
            processo.Save()
        End If
    End Sub

End Class
