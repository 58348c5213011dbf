' Wraps one support record for a student, discipline and school year, with its support lines, its
' reports per teaching period, and the absence summaries linked to it, all reached through
' SubSonic data objects. A constructor resolves the record id and copies its columns into private
' fields, then loads the record's support lines. Most write methods open a fresh data object by
' id, change it and save it with audit data built from user and ip, so the fields loaded at
' construction stay as they were. The workflow methods set the proposal, evaluation, acceptance,
' start and end dates. The removal methods log each row before deleting child rows first and the
' record last. Shared methods find or create records by student, discipline, year and type.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Sql
Imports MilaLia.Core.Extensions.Ids
Imports MilaLia.Core.Shared
Imports MilaLia.Core
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs

''' <summary>
''' Holds a snapshot of one FichaApoio row taken at construction. The write methods below save
''' through new data objects and do not update these fields, so a new instance is needed to read
''' back saved changes.
''' </summary>
Public Class FichaApoioAluno

    ''' <summary>
    ''' Stays 0 when the id constructor finds no row, because loading is skipped. Every instance
    ''' query then filters on 0.
    ''' </summary>
    Private _idFichaApoio As Integer
    Private _idAluno As Integer
    Private _idDisciplina As Integer
    Private _grupo As String
    Private _anoLectivo As Integer
    Private _estado As String
    Private _propostoEm As Date?
    Private _avaliadoEm As Date?
    Private _aceiteEm As Date?
    Private _idTipo As Integer
    ''' <summary>
    ''' Filled once by CarregaLinhasApoio, with one LinhaApoio per support line of this record.
    ''' </summary>
    Dim _listaDeApoios As New List(Of LinhaApoio)
    Dim _idProfessor As Integer
    Dim _terminadoEm As Date?
    Dim _iniciadoEm As Date?

    '''
    ''' Apoio nao deve ser instanciado por valores vazios, valor 0 é enviado para o acesso a base de dados, no caso de um bd disponibilizar um ID para 
    ''' nulo nao nos iria dar nulo e sim registos errados
    '''
#Region "Construtores"
    ''' <summary>
    ''' Unlike the id constructor, this one does no existence check. When no record matches,
    ''' DarIdFichaApoio returns 0 and CarregarVariaveisFicha runs with that 0. The lookup ignores
    ''' the support type, so with several matching records ExecuteScalar takes the first id the
    ''' database returns.
    ''' </summary>
    Public Sub New(ByVal idAluno As Integer, ByVal idDisciplina As Integer, ByVal anoLectivo As Integer)
        Dim idFicha As Integer = DarIdFichaApoio(idAluno, idDisciplina, anoLectivo)
        CarregarVariaveisFicha(idFicha)
    End Sub

    Public Sub New(ByVal idFichaApoio As Integer)
        ' When the row is absent, every field keeps its default (ids 0, strings Nothing, dates
        ' Nothing) and the support list stays empty.
        If Not EstaFichaExiste(idFichaApoio) Then Exit Sub
        CarregarVariaveisFicha(idFichaApoio)

    End Sub
#End Region
    Public ReadOnly Property IDFichaApoio() As Integer
        Get
            Return _idFichaApoio
        End Get
    End Property

    Public Function GetGrupo() As String
        Return _grupo
    End Function

    Public Function GetIDDisciplina() As Integer
        Return _idDisciplina
    End Function
    Public Function GetIDProfessor() As Integer
        Return _idProfessor
    End Function

    ''' <summary>
    ''' Marked obsolete with the error flag, so any call fails to compile. It falls back to Now when
    ''' there is no proposal date.
    ''' </summary>
    <Obsolete("Usar a propriadade PropostoEm", True)>
    Public Function dataInicio() As Date
        Return If(_propostoEm IsNot Nothing, _propostoEm.Value, Now)
    End Function

    ''' <summary>
    ''' True once an evaluation date is stored. The two functions below follow the same rule for the
    ''' acceptance date and the proposal date.
    ''' </summary>
    Public Function AvaliadaPeloDt() As Boolean
        Return If(_avaliadoEm IsNot Nothing, True, False)
    End Function

    Public Function AprovadoPeloExecutivo() As Boolean
        Return If(_aceiteEm IsNot Nothing, True, False)
    End Function
    Public Function Proposto() As Boolean
        Return If(_propostoEm IsNot Nothing, True, False)
    End Function

    Public ReadOnly Property PropostoEm() As Date?
        Get
            Return _propostoEm
        End Get
    End Property

    Public ReadOnly Property AvaliadoEm() As Date?
        Get
            Return _avaliadoEm
        End Get
    End Property

    Public ReadOnly Property AceiteEm() As Date?
        Get
            Return _aceiteEm
        End Get
    End Property

    Public ReadOnly Property TerminadoEm() As Date?
        Get
            Return _terminadoEm
        End Get
    End Property

    Public ReadOnly Property IniciadoEm() As Date?
        Get
            Return _iniciadoEm
        End Get
    End Property

    ''' <summary>
    ''' Each nullable date column becomes a Date? through its HasValue flag, so an unset column
    ''' reads as Nothing rather than as a default date.
    ''' </summary>
    Private Sub CarregarVariaveisFicha(ByVal idFicha As Integer)
        Dim fichaDal As New DALENSINOBASICO.FichaApoio(idFicha)
        ' The id is assigned before CarregaLinhasApoio runs at the end, because that query filters
        ' on _idFichaApoio. Reordering would load the lines of record 0.
        _idFichaApoio = idFicha
        _idAluno = fichaDal.Fk_Aluno
        _idDisciplina = fichaDal.Fk_Disciplina
        _anoLectivo = fichaDal.AnoLectivo
        _estado = fichaDal.EstadoFicha
        _idTipo = fichaDal.Fk_TipoApoio
        ' A database null becomes "", which is the empty value that
        ' VerificaSeTemSumariosForaDoIntervalo tests _grupo against and that RemoverGrupo writes.
        _grupo = If(fichaDal.Grupo Is DBNull.Value, "", fichaDal.Grupo)
        _aceiteEm = If(fichaDal.AceiteEmHasValue, New Date?(fichaDal.AceiteEm), Nothing)
        _propostoEm = If(fichaDal.PropostoEmHasValue, New Date?(fichaDal.PropostoEm), Nothing)
        _avaliadoEm = If(fichaDal.AvaliadoEmHasValue, New Date?(fichaDal.AvaliadoEm), Nothing)
        _idProfessor = fichaDal.Fk_ProfessorApoio
        _terminadoEm = If(fichaDal.TerminadoEmHasValue, New Date?(fichaDal.TerminadoEm), Nothing)
        _iniciadoEm = If(fichaDal.IniciadoEmHasValue, New Date?(fichaDal.IniciadoEm), Nothing)

        CarregaLinhasApoio()
    End Sub

    Private Sub CarregaLinhasApoio()
        ' Selects every column of every support line whose foreign key is this record.
        Dim ls As LinhasApoioCollection = DB.Select().From(DALENSINOBASICO.LinhasApoio.Schema).Where(DALENSINOBASICO.LinhasApoio.Columns.Fk_FichaApoio).IsEqualTo(_idFichaApoio).ExecuteAsCollection(Of LinhasApoioCollection)()
        For Each linha As LinhasApoio In ls
            ' Missing line dates become Date.MinValue here, unlike the record's own dates, which
            ' become Nothing.
            If linha IsNot Nothing Then _listaDeApoios.Add(New LinhaApoio(linha.Pk_LinhasApoio, linha.Fk_Dificuldade, linha.Fk_FichaApoio,
                                                                          linha.Estrategia, If(linha.PropostoEmHasValue, New Date?(linha.PropostoEm), New Date?(Date.MinValue)),
                                                                          If(linha.EncerradoEmHasValue, New Date?(linha.EncerradoEm), New Date?(Date.MinValue)), linha.Estado))
        Next
    End Sub

    ''' <summary>
    ''' Returns the distinct primary keys of this record's support lines, or an empty list when
    ''' there are none. RemoverFichaApoioAndRelations deletes by these ids.
    ''' </summary>
    Public Function GetLinhaApoio() As List(Of Integer)
        Dim ret = New List(Of Integer)

        Dim dtResults As DataTable = DB.Select(LinhasApoio.Columns.Pk_LinhasApoio).From(DALENSINOBASICO.LinhasApoio.Schema).Where(LinhasApoio.Columns.Fk_FichaApoio).IsEqualTo(_idFichaApoio).ExecuteDataSet().Tables(0)

        If IsNothing(dtResults) OrElse dtResults.Rows.Count = 0 Then Return ret

        Return dtResults.Distinct(LinhasApoio.Columns.Pk_LinhasApoio).ToList()

    End Function

    ''' <summary>
    ''' Same pattern for the reports attached to this record. It feeds both cascade removal methods.
    ''' </summary>
    Public Function GetRelatoriosApoio() As List(Of Integer)
        Dim ret = New List(Of Integer)

        Dim dtResults As DataTable = DB.Select(RelatoriosApoio.Columns.Pk_Relatorio).From(RelatoriosApoio.Schema).Where(RelatoriosApoio.Columns.Fk_FichaApoio).IsEqualTo(_idFichaApoio).ExecuteDataSet().Tables(0)

        If IsNothing(dtResults) OrElse dtResults.Rows.Count = 0 Then Return ret
        Return dtResults.Distinct(DALENSINOBASICO.RelatoriosApoio.Columns.Pk_Relatorio).ToList()

    End Function

    ''' <summary>
    ''' Get-or-create lookup. It looks for the report of this record and teaching period. When none
    ''' exists, it inserts one dated with that period's DataEpoca and saves it, so the returned
    ''' object carries a primary key either way.
    ''' </summary>
    Private Function DaRelatorioApoio(idFichaApoio As Integer, idEpoca As Integer, user As String, ip As String) As DALENSINOBASICO.RelatoriosApoio

        Dim ret As DALENSINOBASICO.RelatoriosApoio = DB.Select().From(RelatoriosApoio.Schema).Where(RelatoriosApoio.Columns.Fk_FichaApoio).IsEqualTo(idFichaApoio).And(RelatoriosApoio.Columns.Fk_EpocaLectiva).IsEqualTo(idEpoca).ExecuteSingle(Of RelatoriosApoio)()

        If ret Is Nothing Then
            Dim epoca As New EpocasLectiva(idEpoca)
            ret = New RelatoriosApoio(0)
            ret.Fk_EpocaLectiva = idEpoca
            ret.Fk_FichaApoio = idFichaApoio
            ret.DataRelatorio = epoca.DataEpoca
            ret.Save(UtilService.BuildBySubSonic(user, ip, 50))
            Return ret
        Else
            Return ret
        End If


    End Function

    ''' <summary>
    ''' Distinct ids of the difficulty reports under one report. The list is empty when there are
    ''' none.
    ''' </summary>
    Public Function GetRelatoriosDificuldades(idRelatorioApoio As Integer) As List(Of Integer)
        Dim ret = New List(Of Integer)

        Dim dtResults As DataTable = DB.Select(DificuldadesRelatorio.Columns.Pk_DificuldadeRelatorio).From(DALENSINOBASICO.DificuldadesRelatorio.Schema).Where(DificuldadesRelatorio.Columns.Fk_RelatorioApoio).IsEqualTo(idRelatorioApoio).ExecuteDataSet().Tables(0)

        If IsNothing(dtResults) OrElse dtResults.Rows.Count = 0 Then Return ret
        Return dtResults.Distinct(DificuldadesRelatorio.Columns.Pk_DificuldadeRelatorio).ToList()

    End Function

    ''' <summary>
    ''' Same as the previous query, narrowed to one difficulty. RemoveDificuldadesERelatorios uses
    ''' it to delete only that difficulty's report entries.
    ''' </summary>
    Public Function GetRelatoriosDificuldadesByDificuldade(idRelatorioApoio As Integer, idDificuldade As Integer) As List(Of Integer)
        Dim ret = New List(Of Integer)

        Dim dtResults As DataTable = DB.Select(DificuldadesRelatorio.Columns.Pk_DificuldadeRelatorio).From(DALENSINOBASICO.DificuldadesRelatorio.Schema).Where(DificuldadesRelatorio.Columns.Fk_RelatorioApoio).IsEqualTo(idRelatorioApoio).And(DificuldadesRelatorio.Columns.Fk_Dificuldade).IsEqualTo(idDificuldade).ExecuteDataSet().Tables(0)

        If IsNothing(dtResults) OrElse dtResults.Rows.Count = 0 Then Return ret
        Return dtResults.Distinct(DificuldadesRelatorio.Columns.Pk_DificuldadeRelatorio).ToList()

    End Function

    ''' <summary>
    ''' Absence summary ids are found by student, discipline and group inside the school year's date
    ''' span, not by record id. Any summary for that student and group in the year therefore
    ''' matches. The list stays empty when no school year was loaded.
    ''' </summary>
    Private Function GetIdFaltasAluno() As List(Of Integer)
        Dim ret = New List(Of Integer)

        If _anoLectivo = 0 Then Return ret

        ' The SubSonic builder supplies only the SELECT and join. The filter is appended as text:
        ' student, discipline and group go in as named parameters, and the date bounds are spliced
        ' in as literal strings from GetAnoLectivoRange.
        Dim query As String = DB.Select(SumarioFaltaApoioIndividual.Columns.Pk_SumarioFaltaApoioIndividual).From(DALENSINOBASICO.SumarioFaltaApoioIndividual.Schema) _
        .InnerJoin(DALENSINOBASICO.SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn, DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn).BuildSqlStatement() _
        &
        " Where " & SumarioFaltaApoioIndividual.Columns.Fk_Aluno & " = @_idAluno " _
        &
        " And " & SumarioFaltaApoioIndividual.Fk_DisciplinaColumn.QualifiedName & " =  @_idDisciplina " _
        &
        " And " & SumarioApoioIndividual.Columns.Grupo & " =  @_grupo " _
        &
        " And " & SumarioFaltaApoioIndividual.Columns.DataFalta & " BETWEEN " & GetAnoLectivoRange(_anoLectivo)

        Dim dtResults = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("_idAluno", _idAluno), SQL.Parameter("_idDisciplina", _idDisciplina), SQL.Parameter("_grupo", _grupo))

        For Each dr As DataRow In dtResults.Rows
            ' The id column is read with 0 as the fallback value.
            ret.Add(dr.Try(SumarioFaltaApoioIndividual.Columns.Pk_SumarioFaltaApoioIndividual, 0))
        Next
        Return ret

    End Function

    ''' <summary>
    ''' Builds the BETWEEN operands as two quoted yyyyMMdd strings, running from P1DataInicio to
    ''' P3DataFim of the AnoLectivo row whose Ano equals the argument.
    ''' </summary>
    Private Function GetAnoLectivoRange(ano As Integer) As String
        Dim tb As DALIDENT.AnoLectivo = DALIDENT.DB.Select().From(DALIDENT.AnoLectivo.Schema).Where(DALIDENT.AnoLectivo.Columns.Ano).IsEqualTo(ano).ExecuteSingle(Of DALIDENT.AnoLectivo)
        Return "'" & Format(tb.P1DataInicio, "yyyyMMdd") & "' AND '" & Format(tb.P3DataFim, "yyyyMMdd") & "'"
    End Function

    ''' <summary>
    ''' Collects attachments from every record of the same student, discipline and type, across all
    ''' school years, not only from this record.
    ''' </summary>
    Function GetAnexos() As List(Of DTOAnexosFichaApoio)

        Dim helper As New EnsinoBasico.ImagensServiceNovoLayout()
        Dim ret As New List(Of DTOAnexosFichaApoio)

        Dim dtResults = DB.Select(DALENSINOBASICO.FichaApoio.Columns.Pk_FichaApoio).From(DALENSINOBASICO.FichaApoio.Schema) _
            .Where(DALENSINOBASICO.FichaApoio.Columns.Fk_TipoApoio).IsEqualTo(_idTipo) _
                .And(DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina).IsEqualTo(_idDisciplina) _
                .And(DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno).IsEqualTo(_idAluno).ExecuteDataSet().Tables(0)

        For Each idFicha As Integer In dtResults.Distinct(DALENSINOBASICO.FichaApoio.Columns.Pk_FichaApoio).ToList
            ret.AddRange(helper.GetListAnexosFichaApoio(idFicha))
        Next
        Return ret

    End Function

#Region "Grupos Apoio"
    ''' <summary>
    ''' The teacher confirms the proposal. The state becomes "Proposto" only when it is blank, and
    ''' existing states are kept. The date is stored as its day part. The row is saved only when
    ''' something changed.
    ''' </summary>
    Public Sub ConfirmaPropostaApoioDocente(data As Date?, texto As String, user As String, ip As String)
        Dim bdFicha As New DALENSINOBASICO.FichaApoio(_idFichaApoio)
        If String.IsNullOrWhiteSpace(bdFicha.EstadoFicha) Then bdFicha.EstadoFicha = "Proposto"
        ' The comparison with Nothing tests against the default Date, so passing the default value
        ' clears the column just as passing Nothing does.
        If data IsNot Nothing AndAlso data.Value <> Nothing Then
            bdFicha.PropostoEm = data.Value.Date
        Else
            bdFicha.PropostoEmHasValue = False
        End If
        bdFicha.JustifcacaoProfessor = texto
        If bdFicha.IsDirty Then bdFicha.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Same pattern as the teacher step, applied to the class director's evaluation date and
    ''' justification.
    ''' </summary>
    Public Sub AvaliaPropostaApoioDT(data As Date?, texto As String, user As String, ip As String)
        Dim bdFicha As New DALENSINOBASICO.FichaApoio(_idFichaApoio)
        If String.IsNullOrWhiteSpace(bdFicha.EstadoFicha) Then bdFicha.EstadoFicha = "Proposto"
        If data IsNot Nothing AndAlso data.Value <> Nothing Then
            bdFicha.AvaliadoEm = data.Value.Date
        Else
            bdFicha.AvaliadoEmHasValue = False
        End If
        bdFicha.JustifcacaoDirectorTurma = texto
        If bdFicha.IsDirty Then bdFicha.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Executive decision. A blank or "Proposto" state moves to "Em Apoio", and any other state is
    ''' left alone. AceiteEm is recorded even when estado is False.
    ''' </summary>
    Public Sub AprovaPropostaApoioExecutivo(data As Date?, texto As String, estado As Boolean, user As String, ip As String)
        Dim bdFicha As New DALENSINOBASICO.FichaApoio(_idFichaApoio)
        If String.IsNullOrWhiteSpace(bdFicha.EstadoFicha) OrElse bdFicha.EstadoFicha = "Proposto" Then bdFicha.EstadoFicha = "Em Apoio"
        If data IsNot Nothing AndAlso data.Value <> Nothing Then
            bdFicha.AceiteEm = data.Value.Date
            ' IniciadoEm is set only on approval and only when it is still empty, so approving
            ' again later does not move the start date.
            If estado AndAlso Not bdFicha.IniciadoEmHasValue Then
                bdFicha.IniciadoEm = data.Value.Date
            End If
        Else
            bdFicha.AceiteEmHasValue = False
        End If
        bdFicha.JustifcacaoExecutivo = texto
        bdFicha.AprovadoExecutivo = estado
        If bdFicha.IsDirty Then bdFicha.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Besides the teacher and group, it writes back the discipline and student held in this
    ''' instance before the conditional save.
    ''' </summary>
    Public Sub AtribuirGrupo(grupo As String, idProfessorApoio As Integer, user As String, ip As String)

        Dim ficha = New DALENSINOBASICO.FichaApoio(_idFichaApoio)
        ficha.Fk_ProfessorApoio = idProfessorApoio
        ficha.Grupo = grupo
        ficha.Fk_Disciplina = _idDisciplina
        ficha.Fk_Aluno = _idAluno
        If ficha.IsDirty Then ficha.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    Sub RemoverGrupo(user As String, ip As String)
        Dim ficha = New DALENSINOBASICO.FichaApoio(_idFichaApoio)

        ' The teacher key becomes null, and the group becomes "" rather than null.
        ficha.Fk_ProfessorApoioHasValue = False
        ficha.Grupo = ""
        If ficha.IsDirty Then ficha.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

#End Region

    Public Sub EncerraApoioEDificuldade(data As Date?, user As String, ip As String)
        ' Joins the record to its support lines to get every line primary key, then closes each
        ' line before closing the record itself.
        Dim dtResuslt As DataTable = DB.Select(LinhasApoio.Columns.Pk_LinhasApoio).From(DALENSINOBASICO.FichaApoio.Schema).InnerJoin(DALENSINOBASICO.LinhasApoio.Fk_FichaApoioColumn, DALENSINOBASICO.FichaApoio.Pk_FichaApoioColumn) _
            .Where(DALENSINOBASICO.FichaApoio.Columns.Pk_FichaApoio).IsEqualTo(_idFichaApoio).ExecuteDataSet().Tables(0)

        For Each dr As DataRow In dtResuslt.Rows
            ' Despite the variable name, the value is a LinhasApoio primary key, which is what
            ' InsereFimDificuldades loads by.
            Dim idDificuldade As Integer = dr.Try(DALENSINOBASICO.LinhasApoio.Columns.Pk_LinhasApoio, 0)
            InsereFimDificuldades(idDificuldade, data, user, ip)
        Next
        EncerraApoio(data, user, ip)
    End Sub

    ''' <summary>
    ''' Sets or clears TerminadoEm and always saves. When an end date exists, it then asks
    ''' ApoiosService to delete absences from that date to 31 August of the following year. For
    ''' example, AnoLectivo 2023 gives New Date(2024, 8, 31) as the upper bound.
    ''' </summary>
    Public Sub EncerraApoio(data As Date?, user As String, ip As String)
        Dim bdFicha As New DALENSINOBASICO.FichaApoio(_idFichaApoio)
        If data Is Nothing Then
            bdFicha.TerminadoEmHasValue = False
        Else
            bdFicha.TerminadoEm = data.Value
        End If

        bdFicha.Save(UtilService.BuildBySubSonic(user, ip, 50))

        ' The check reads the flag after saving, so passing Nothing skips the absence cleanup.
        If bdFicha.TerminadoEmHasValue Then
            Dim bbService As New EnsinoBasico.ApoiosService()
            bbService.ApagaFaltasEntreDatas({bdFicha.Pk_FichaApoio}, bdFicha.AnoLectivo, bdFicha.TerminadoEm, New Date(bdFicha.AnoLectivo + 1, 8, 31), user, ip)
        End If
    End Sub

    ''' <summary>
    ''' Insert-or-update keyed by difficulty. EstaLinhaExiste returns the line's primary key, or 0
    ''' when there is none. With 0, SubSonic's ActiveRecord finds no row, so the object stays new
    ''' and Save inserts it. The state is always reset to "Em Apoio".
    ''' </summary>
    Public Sub AdicionaDificuldade(idDificuldade As Integer, inicio As Date?, fim As Date?, obs As String, user As String, ip As String)
        Dim linha As Integer = EstaLinhaExiste(idDificuldade)
        Dim ficha As New DALENSINOBASICO.LinhasApoio(linha)
        ficha.Fk_FichaApoio = _idFichaApoio
        ficha.Fk_Dificuldade = idDificuldade
        ficha.Estado = "Em Apoio"
        ficha.Observacoes = obs
        ' A Nothing or default date clears the column instead of storing a default date.
        If inicio IsNot Nothing AndAlso inicio.Value <> Nothing Then
            ficha.PropostoEm = inicio.Value
        Else
            ficha.PropostoEmHasValue = False
        End If
        If fim IsNot Nothing AndAlso fim.Value <> Nothing Then
            ficha.EncerradoEm = fim.Value
        Else
            ficha.EncerradoEmHasValue = False
        End If
        ficha.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Maps line primary key to difficulty id for lines that have a proposal date and no closing
    ''' date. Both checks are done in SQL, with IsNull and IsNotNull.
    ''' </summary>
    Public Function ListaDificuldadeSemDataDeTermo() As Dictionary(Of Integer, Integer)
        Dim ret = New Dictionary(Of Integer, Integer)

        Dim dtResults As DataTable = DB.Select(LinhasApoio.Columns.Pk_LinhasApoio, LinhasApoio.Columns.Fk_Dificuldade) _
                                    .From(DALENSINOBASICO.LinhasApoio.Schema).Where(DALENSINOBASICO.LinhasApoio.Columns.Fk_FichaApoio).IsEqualTo(_idFichaApoio) _
                                    .And(DALENSINOBASICO.LinhasApoio.Columns.EncerradoEm).IsNull.And(DALENSINOBASICO.LinhasApoio.Columns.PropostoEm).IsNotNull().ExecuteDataSet().Tables(0)
        For Each dr As DataRow In dtResults.Rows
            ret(dr.Try(LinhasApoio.Columns.Pk_LinhasApoio, 0)) = dr.Try(LinhasApoio.Columns.Fk_Dificuldade, 0)
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Soft removal: the line stays and only its state changes to "Excluido". It returns without
    ''' saving when this record has no line for the difficulty.
    ''' </summary>
    Public Sub RemoverDificuldade(idDificuldade As Integer, user As String, ip As String)
        Dim linha As Integer = EstaLinhaExiste(idDificuldade)
        If linha = 0 Then Exit Sub

        Dim ficha As New DALENSINOBASICO.LinhasApoio(linha)
        ficha.Fk_FichaApoio = _idFichaApoio
        ficha.Fk_Dificuldade = idDificuldade
        ficha.Estado = "Excluido"
        ficha.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub
    ''' <summary>
    ''' Hard delete with no log, unlike RemoveDificuldade, which logs first.
    ''' </summary>
    Public Sub DeleteDificuldade(idDificuldade As Integer)
        Dim linha As Integer = EstaLinhaExiste(idDificuldade)
        If linha = 0 Then Exit Sub
        DALENSINOBASICO.LinhasApoio.Delete(linha)
    End Sub
    ''' <summary>
    ''' Insert-or-update like AdicionaDificuldade, but it touches only the state and the proposal
    ''' date (day part). Observations and the closing date keep their stored values.
    ''' </summary>
    Public Sub InsereInicioDificuldade(idDificuldade As Integer, inicio As Date, user As String, ip As String)
        Dim linha As Integer = EstaLinhaExiste(idDificuldade)
        Dim ficha As New DALENSINOBASICO.LinhasApoio(linha)
        ficha.Fk_FichaApoio = _idFichaApoio
        ficha.Fk_Dificuldade = idDificuldade
        ficha.Estado = "Em Apoio"
        ficha.PropostoEm = inicio.Date
        ficha.Save(UtilService.BuildBySubSonic(user, ip, 50))

    End Sub

    ''' <summary>
    ''' Works on line primary keys. Lines never proposed are skipped. The closing date keeps its
    ''' time part here, whereas InsereFimDificuldade stores only the day.
    ''' </summary>
    Public Sub AdicionaTermoDificuldades(lIDsLinhaApoio As List(Of Integer), data As Date, user As String, ip As String)
        For Each n In lIDsLinhaApoio
            Dim linhaApoio As New DALENSINOBASICO.LinhasApoio(n)
            If Not linhaApoio.PropostoEmHasValue Then
                Continue For
            End If
            linhaApoio.EncerradoEm = data
            linhaApoio.Estado = "Excluido"
            If (linhaApoio.IsDirty) Then
                linhaApoio.Save(UtilService.BuildBySubSonic(user, ip, 50))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Insert-or-update by difficulty that marks the line "Excluido" with a closing date. When no
    ''' line exists, it creates one already closed.
    ''' </summary>
    Public Sub InsereFimDificuldade(idDificuldade As Integer, fim As Date, user As String, ip As String)
        Dim linha As Integer = EstaLinhaExiste(idDificuldade)
        Dim ficha As New DALENSINOBASICO.LinhasApoio(linha)
        ficha.Fk_FichaApoio = _idFichaApoio
        ficha.Fk_Dificuldade = idDificuldade
        ficha.Estado = "Excluido"
        ficha.EncerradoEm = fim.Date
        ficha.Save(UtilService.BuildBySubSonic(user, ip, 50))

    End Sub

    ''' <summary>
    ''' The first argument is loaded as a LinhasApoio primary key, not a difficulty id. With no end
    ''' date, the line is still marked "Excluido" and its closing date is cleared.
    ''' </summary>
    Public Sub InsereFimDificuldades(idDificuldade As Integer, fim As Date?, user As String, ip As String)

        Dim linhaApoio = New DALENSINOBASICO.LinhasApoio(idDificuldade)
        linhaApoio.Estado = "Excluido"
        If Not fim.HasValue Then
            linhaApoio.EncerradoEmHasValue = False
        Else
            linhaApoio.EncerradoEm = fim.Value.Date
        End If
        linhaApoio.Save(UtilService.BuildBySubSonic(user, ip, 50))

    End Sub

    ''' <summary>
    ''' Reopens a line: the state goes back to "Em Apoio" and the closing date is cleared. The
    ''' proposal date is left unchanged.
    ''' </summary>
    Public Sub RemoveFimDificuldade(idDificuldade As Integer, user As String, ip As String)
        Dim linha As Integer = EstaLinhaExiste(idDificuldade)
        Dim ficha As New DALENSINOBASICO.LinhasApoio(linha)
        ficha.Fk_FichaApoio = _idFichaApoio
        ficha.Fk_Dificuldade = idDificuldade
        ficha.Estado = "Em Apoio"
        ficha.EncerradoEmHasValue = False
        ficha.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    <Obsolete("", True)>
    Private Sub AlteraDatasLinhasApoio(data As Date, user As String, ip As String)
        Dim qr As String = DB.Select(DALENSINOBASICO.LinhasApoio.Columns.Pk_LinhasApoio).From(DALENSINOBASICO.LinhasApoio.Schema).BuildSqlStatement() &
            " Where " & LinhasApoio.Columns.Fk_FichaApoio & " = @_idFichaApoio" &
            " And " & DALENSINOBASICO.LinhasApoio.Columns.PropostoEm & " > Convert(datetime,@data,105)"

        Dim dbResult As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, qr, SQL.Parameter("_idFichaApoio", _idFichaApoio), SQL.Parameter("data", data.Date))
        For Each dr As DataRow In dbResult.Rows
            MudaDataProposta(dr.Try(DALENSINOBASICO.LinhasApoio.Columns.Pk_LinhasApoio, 0), data, user, ip)
        Next

    End Sub


    ''' <summary>
    ''' Returns without saving for id 0 and for an id with no row (IsNew), so this method only ever
    ''' updates and never inserts.
    ''' </summary>
    Public Sub MudaDataProposta(idLinha As Integer, data As Date, user As String, ip As String)
        If idLinha = 0 Then Exit Sub

        Dim la = New DALENSINOBASICO.LinhasApoio(idLinha)
        If la.IsNew Then Exit Sub

        la.PropostoEm = data
        la.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Always inserts a new report. The primary key is read after Save, which is when the new key
    ''' is available.
    ''' </summary>
    Public Function CriaRelatorio(idEpocaLectiva As Integer, data As Date, user As String, ip As String) As Integer
        Dim rel As New DALENSINOBASICO.RelatoriosApoio
        rel.Fk_FichaApoio = _idFichaApoio
        rel.Fk_EpocaLectiva = idEpocaLectiva
        rel.DataRelatorio = data
        rel.Save(UtilService.BuildBySubSonic(user, ip, 50))
        Return rel.Pk_Relatorio
    End Function

    <Obsolete("Usar CriaRelatoriosParaDificuldades", True)>
    Public Sub CriaRelatotiosParaDificuldades(idRelatorio As Integer, idDificuldade As Integer, user As String, ip As String)

    End Sub

    ''' <summary>
    ''' Creates one difficulty report with empty text. GravaRelatorioDificuldade later fills in the
    ''' text by that report's id.
    ''' </summary>
    Public Sub CriaRelatoriosParaDificuldades(idRelatorio As Integer, idDificuldade As Integer, user As String, ip As String)

        Dim relA As New DALENSINOBASICO.DificuldadesRelatorio
        relA.Fk_Dificuldade = idDificuldade
        relA.Fk_RelatorioApoio = idRelatorio
        relA.Texto = ""
        relA.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Makes sure this record has a report for the period, then syncs its difficulty entries.
    ''' ExecuteScalar yields 0 when no report exists, and that case creates one dated with data. An
    ''' idEpoca of 0 does nothing.
    ''' </summary>
    Public Sub SincronizaRelatorios(idEpoca As Integer, data As Date, user As String, ip As String)

        If idEpoca = 0 Then Exit Sub

        Dim idRelatorio As Integer = DB.Select(RelatoriosApoio.Columns.Pk_Relatorio).From(RelatoriosApoio.Schema) _
            .Where(RelatoriosApoio.Columns.Fk_EpocaLectiva).IsEqualTo(idEpoca).And(RelatoriosApoio.Columns.Fk_FichaApoio).IsEqualTo(_idFichaApoio).ExecuteScalar(Of Integer)()
        If idRelatorio <> 0 Then
            Me.SincronizaDificuldadesRelatorio(idRelatorio, idEpoca, data, user, ip)
        Else
            Me.SincronizaDificuldadesRelatorio(CriaRelatorio(idEpoca, data, user, ip), idEpoca, data, user, ip)

        End If

    End Sub
    ''' <summary>
    ''' For each open difficulty of this record (proposed and not closed), it adds a difficulty
    ''' report only when the report lacks one. Repeated calls therefore do not create duplicates.
    ''' </summary>
    Public Sub SincronizaDificuldadesRelatorio(idRelatorio As Integer, idEpoca As Integer, data As Date, user As String, ip As String)
        Dim token As Boolean = False
        Dim qr1 As String = DB.Select(DALENSINOBASICO.LinhasApoio.Columns.Fk_Dificuldade).From(DALENSINOBASICO.Dificuldade.Schema) _
            .InnerJoin(DALENSINOBASICO.LinhasApoio.Fk_DificuldadeColumn, DALENSINOBASICO.Dificuldade.Pk_DificuldadeColumn).InnerJoin(DALENSINOBASICO.FichaApoio.Pk_FichaApoioColumn, DALENSINOBASICO.LinhasApoio.Fk_FichaApoioColumn).BuildSqlStatement() &
        " Where " & DALENSINOBASICO.LinhasApoio.Columns.Fk_FichaApoio & " = @idFichaApoio " &
         " And A_LinhasApoio." & DALENSINOBASICO.LinhasApoio.Columns.PropostoEm & " is not  null " _
        & " And( " & DALENSINOBASICO.LinhasApoio.Columns.EncerradoEm & " is null )"
        Dim dtResult As DataTable = SQL.Q(BdItem.EnsinoBasico, qr1, SQL.Parameter("idFichaApoio", _idFichaApoio))
        For Each dr As DataRow In dtResult.Rows
            Dim fichaApoio As New FichaApoioAluno(_idFichaApoio)
            ' The difficulty id is read twice from the row, both times with 0 as the fallback.
            If Not VerificaRelatorioDificuldadeExiste(idRelatorio, dr.Try(DALENSINOBASICO.LinhasApoio.Columns.Fk_Dificuldade, 0)) Then fichaApoio.CriaRelatoriosParaDificuldades(idRelatorio, dr.Try(DALENSINOBASICO.LinhasApoio.Columns.Fk_Dificuldade, 0), user, ip)

        Next

    End Sub

    ''' <summary>
    ''' Saves the text on the report for the given record and period, creating the report first
    ''' through DaRelatorioApoio if needed. It uses the idFicha argument, not this instance's id.
    ''' </summary>
    Public Sub GravaRelatorio(idEpoca As Integer, idFicha As Integer, text As String, user As String, ip As String)

        Dim rel As New DALENSINOBASICO.RelatoriosApoio(DaRelatorioApoio(idFicha, idEpoca, user, ip).Pk_Relatorio)
        rel.Texto = text
        rel.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    Public Sub GravaRelatorioDificuldade(idRelatorioDificuldade As Integer, text As String, user As String, ip As String)

        Dim rel As New DALENSINOBASICO.DificuldadesRelatorio(idRelatorioDificuldade)
        rel.Texto = text
        rel.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Copies this record as a new row. MarkNew on the loaded object makes Save insert it under a
    ''' new key. AnoLectivo becomes the calendar year of DataInicioApoio, and all four workflow
    ''' dates are set to it. Every other column keeps the source values.
    ''' </summary>
    Public Sub CopiaFichaApoio(DataInicioApoio As Date, user As String, ip As String)

        Dim AnoLectivoData As Integer = DataInicioApoio.Year

        Dim ficha = New DALENSINOBASICO.FichaApoio(_idFichaApoio)
        ficha.MarkNew()
        ficha.AnoLectivo = AnoLectivoData
        ficha.AceiteEm = DataInicioApoio
        ficha.PropostoEm = DataInicioApoio
        ficha.AvaliadoEm = DataInicioApoio
        ficha.IniciadoEm = DataInicioApoio
        ficha.Save(UtilService.BuildBySubSonic(user, ip, 50))

        ' Read after Save, this holds the inserted row's key, which the copied lines must point
        ' to.
        Dim fkFichaNOVA As Integer = ficha.Pk_FichaApoio

        ' Only lines without a closing date are copied. Each is marked new, repointed at the new
        ' record, given DataInicioApoio as its proposal date, and saved in one batch.
        Dim LinhasApoioAlteraData As LinhasApoioCollection = DB.Select().From(DALENSINOBASICO.LinhasApoio.Schema).Where(DALENSINOBASICO.LinhasApoio.Columns.Fk_FichaApoio).IsEqualTo(_idFichaApoio).And(DALENSINOBASICO.LinhasApoio.Columns.EncerradoEm).IsNull().ExecuteAsCollection(Of LinhasApoioCollection)()
        Dim LinhasApoioAlteraDataCollectionToSave As New LinhasApoioCollection

        For Each linhaApoio As DALENSINOBASICO.LinhasApoio In LinhasApoioAlteraData
            linhaApoio.MarkNew()
            linhaApoio.Fk_FichaApoio = fkFichaNOVA
            linhaApoio.PropostoEm = DataInicioApoio
            LinhasApoioAlteraDataCollectionToSave.Add(linhaApoio)
        Next

        LinhasApoioAlteraDataCollectionToSave.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))


    End Sub

    <Obsolete("Usar RemoverFichaApoio", True)>
    Public Sub RemoverPropostaFichaApoio()
        DALENSINOBASICO.FichaApoio.Delete(_idFichaApoio)
    End Sub

    ''' <summary>
    ''' Logs a snapshot of the record under a fixed key, then deletes only the record row. Child
    ''' rows are not touched.
    ''' </summary>
    Public Sub RemoverFichaApoio(user As String, ip As String)
        Dim ls = New LogService(user, ip)
        ls.SetLog(Of DALENSINOBASICO.FichaApoio)("BB96E9F7-4513-4B92-BEB7-D2D00482E254", New DALENSINOBASICO.FichaApoio(_idFichaApoio))
        DALENSINOBASICO.FichaApoio.Delete(_idFichaApoio)
    End Sub
    ''' <summary>
    ''' Cascade order: each report's difficulty entries, then the report, then the support lines,
    ''' then the absence summaries, and the record last. Every row is logged before its delete.
    ''' </summary>
    Public Sub RemoverFichaApoioAndRelations(user As String, ip As String)
        Dim ls = New LogService(user, ip)
        For Each idRelatorio In GetRelatoriosApoio()
            For Each idDifRelatorio In GetRelatoriosDificuldades(idRelatorio)
                ls.SetLog(Of DificuldadesRelatorio)("70C29515-5196-48AA-9FA8-8F12171E52A2", New DificuldadesRelatorio(idDifRelatorio))
                DificuldadesRelatorio.Delete(idDifRelatorio)
            Next
            ls.SetLog(Of DALENSINOBASICO.RelatoriosApoio)("D7BD508F-3E36-4A77-9D72-56FD3140D78B", New RelatoriosApoio(idRelatorio))
            DALENSINOBASICO.RelatoriosApoio.Delete(idRelatorio)
        Next

        For Each idLinha In GetLinhaApoio()
            ls.SetLog(Of LinhasApoio)("2E1A56DE-23CE-43F6-855B-C2430090FE65", New LinhasApoio(idLinha))
            DALENSINOBASICO.LinhasApoio.Delete(idLinha)
        Next

        ' The absences are matched by student, discipline, group and school year (see
        ' GetIdFaltasAluno), so they must be read while this instance still holds those fields.
        For Each idFaltas In GetIdFaltasAluno()
            ls.SetLog(Of SumarioFaltaApoioIndividual)("402A938B-9356-4E22-8882-D11C832C7E2E", New SumarioFaltaApoioIndividual(idFaltas))
            SumarioFaltaApoioIndividual.Delete(idFaltas)
        Next

        RemoverFichaApoio(user, ip)
    End Sub

    ''' <summary>
    ''' Logs and deletes the line for the difficulty. EstaLinhaExiste returns 0 when there is no
    ''' line, and this method does not check for that.
    ''' </summary>
    Public Sub RemoveDificuldade(idDificuldade As Integer, user As String, ip As String)
        Dim ls = New LogService(user, ip)

        Dim idLinha = EstaLinhaExiste(idDificuldade)
        ls.SetLog(Of DALENSINOBASICO.LinhasApoio)("263544B4-8B46-4B5A-A47C-623F2C7C890D", New DALENSINOBASICO.LinhasApoio(idLinha))
        DALENSINOBASICO.LinhasApoio.Delete(idLinha)
    End Sub

    ''' <summary>
    ''' First removes the difficulty's entries from every report of this record, then the support
    ''' line itself, logging each row before deleting it.
    ''' </summary>
    Public Sub RemoveDificuldadesERelatorios(idDificuldade As Integer, user As String, ip As String)
        Dim ls = New LogService(user, ip)

        Dim idLinha = EstaLinhaExiste(idDificuldade)
        For Each idRelatorios In GetRelatoriosApoio()
            For Each idDifRelatorio In GetRelatoriosDificuldadesByDificuldade(idRelatorios, idDificuldade)
                ls.SetLog(Of DALENSINOBASICO.DificuldadesRelatorio)("726040ED-874F-4109-8091-8FA41307C50C", New DALENSINOBASICO.DificuldadesRelatorio(idDifRelatorio))
                DificuldadesRelatorio.Delete(idDifRelatorio)
            Next
        Next

        ls.SetLog(Of DALENSINOBASICO.LinhasApoio)("726040ED-874F-4109-8091-2C3514B8D73B", New DALENSINOBASICO.LinhasApoio(idLinha))
        DALENSINOBASICO.LinhasApoio.Delete(idLinha)
    End Sub

    ''' <summary>
    ''' Counts only lines that have a proposal date. A record whose lines were never proposed
    ''' therefore counts as having none.
    ''' </summary>
    Public Function TemDificuldadesAssociadas() As Boolean
        Dim numLinhas As Integer = DB.Select(SubsonicExtensions.Count(DALENSINOBASICO.LinhasApoio.Pk_LinhasApoioColumn, "")).From(DALENSINOBASICO.LinhasApoio.Schema) _
            .Where(DALENSINOBASICO.LinhasApoio.Columns.Fk_FichaApoio).IsEqualTo(_idFichaApoio).And(LinhasApoio.Columns.PropostoEm).IsNotNull() _
            .ExecuteScalar(Of Integer)
        Return numLinhas > 0
    End Function

    ''' <summary>
    ''' Returns the primary key of this record's line for the difficulty, or 0 when there is none.
    ''' Most methods above use it to choose between insert and update.
    ''' </summary>
    Public Function EstaLinhaExiste(idDificuldade As Integer) As Integer

        Return DB.Select(DALENSINOBASICO.LinhasApoio.Columns.Pk_LinhasApoio).From(DALENSINOBASICO.LinhasApoio.Schema).
            Where(DALENSINOBASICO.LinhasApoio.Columns.Fk_Dificuldade).IsEqualTo(idDificuldade).
            And(DALENSINOBASICO.LinhasApoio.Columns.Fk_FichaApoio).IsEqualTo(_idFichaApoio).ExecuteScalar(Of Integer)
    End Function

    Public Function TemEstaDificuldade(idDificuldade As Integer) As Boolean
        Dim numLinhas As Integer = DB.Select(SubsonicExtensions.Count(DALENSINOBASICO.LinhasApoio.Pk_LinhasApoioColumn, "")).From(DALENSINOBASICO.LinhasApoio.Schema).
            Where(DALENSINOBASICO.LinhasApoio.Columns.Fk_Dificuldade).IsEqualTo(idDificuldade).
            And(DALENSINOBASICO.LinhasApoio.Columns.Fk_FichaApoio).IsEqualTo(_idFichaApoio).ExecuteScalar(Of Integer)
        Return numLinhas > 0
    End Function

    ''' <summary>
    ''' Used by SincronizaDificuldadesRelatorio to keep one entry per difficulty in each report.
    ''' </summary>
    Private Function VerificaRelatorioDificuldadeExiste(idRelatorio As Integer, idDificuldade As Integer) As Boolean
        Dim numLinhas = DB.Select(SubsonicExtensions.Count(DificuldadesRelatorio.Pk_DificuldadeRelatorioColumn, "")).From(DALENSINOBASICO.DificuldadesRelatorio.Schema).Where(DificuldadesRelatorio.Columns.Fk_RelatorioApoio).IsEqualTo(idRelatorio) _
            .And(DificuldadesRelatorio.Columns.Fk_Dificuldade).IsEqualTo(idDificuldade).ExecuteScalar(Of Integer)
        Return numLinhas > 0

    End Function

    ''' <summary>
    ''' A record may be removed exactly when it has no proposed support lines.
    ''' </summary>
    Public Function VerificaSeAFichaPodeSerRemovida() As Boolean
        Return Not TemDificuldadesAssociadas()
    End Function

    ''' <summary>
    ''' Returns False right away unless the teacher, discipline and group are all set and at least
    ''' one date is given. It then fetches the earliest and latest dates of the teacher's individual
    ''' support summaries, looking between the first and last dates of the school year's periods.
    ''' </summary>
    Public Function VerificaSeTemSumariosForaDoIntervalo(dataInicio As Date?, dataTermo As Date?) As Boolean
        If Not (_idProfessor <> 0 AndAlso _idDisciplina <> 0 AndAlso _grupo <> "") OrElse (dataInicio Is Nothing AndAlso dataTermo Is Nothing) Then
            Return False
        End If

        Dim anoService As New EnsinoBasico.AnoLectivoService()
        Dim todasAsDatas = anoService.DaListaDatasPeriodosAnoLectivo(_anoLectivo)

        Dim professorService As New EnsinoBasico.ProfessorServiceNovoLayout()
        Dim datasSumariosDoProfessor = professorService.GetMinMaxDatasSumariosApoioIndividualProfessor(_idProfessor, _idDisciplina, _grupo, todasAsDatas.Min(), todasAsDatas.Max())


        ' If either bound is missing, the teacher has no summaries to compare with, and the result
        ' is False.
        If datasSumariosDoProfessor.Any(Function(x) x Is Nothing) Then Return False

        ' An omitted date counts as valid. For example, with summaries spanning day 10 to day 200,
        ' a start on day 5 makes inicioValido False and the method returns False. A start on day
        ' 20 with no end date returns True.
        Dim inicioValido As Boolean = If(dataInicio Is Nothing, True, dataInicio > datasSumariosDoProfessor.Min())
        Dim fimValido As Boolean = If(dataTermo Is Nothing, True, dataTermo < datasSumariosDoProfessor.Max())

        If Not inicioValido Then
            Return False
        Else
            Return fimValido
        End If

    End Function

#Region "STATIC"

    ''' <summary>
    ''' Maps each support type id to its description. A missing description becomes "".
    ''' </summary>
    Public Shared Function GetDicTiposApoio() As Dictionary(Of Integer, String)
        Dim ret = New Dictionary(Of Integer, String)
        Dim dtResults As DataTable = DB.Select(TipoApoio.Columns.Pk_TipoApoio, TipoApoio.Columns.Descricao) _
                                    .From(TipoApoio.Schema).ExecuteDataSet().Tables(0)
        Dim id As Integer
        Dim val As String
        For Each dr As DataRow In dtResults.Rows
            id = dr.Try(TipoApoio.Columns.Pk_TipoApoio, 0)
            val = dr.Try(TipoApoio.Columns.Descricao, "")
            ret.Item(id) = val
        Next
        Return ret
    End Function

    ''' <summary>
    ''' The loop returns on the first element, so this yields the primary key of the first record
    ''' matching all four keys, or 0 when none matches.
    ''' </summary>
    Public Shared Function IDApoio(idAluno As Integer, idDisciplina As Integer, anoLectivo As Integer, tipo As Integer) As Integer
        Dim fichas As FichaApoioCollection = DB.Select().From(DALENSINOBASICO.FichaApoio.Schema).Where(DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno).IsEqualTo(idAluno).And(DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).And(DALENSINOBASICO.FichaApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(DALENSINOBASICO.FichaApoio.Columns.Fk_TipoApoio).IsEqualTo(tipo).ExecuteAsCollection(Of FichaApoioCollection)()

        For Each Fa As DALENSINOBASICO.FichaApoio In fichas
            Return Fa.Pk_FichaApoio
        Next

        Return 0 'Não existe ficha
    End Function

    ''' <summary>
    ''' Same lookup without the type filter. The idMatriz argument is compared with Fk_Disciplina.
    ''' </summary>
    Private Shared Function DarIdFichaApoio(idAluno As Integer, idMatriz As Integer, anoLectivo As Integer) As Integer
        Dim idFicha As Integer = DB.Select(DALENSINOBASICO.FichaApoio.Columns.Pk_FichaApoio).From(DALENSINOBASICO.FichaApoio.Schema) _
            .Where(DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina).IsEqualTo(idMatriz) _
            .And(DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno).IsEqualTo(idAluno) _
            .And(DALENSINOBASICO.FichaApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteScalar(Of Integer)
        Return idFicha
    End Function

    ''' <summary>
    ''' Get-or-create by student, discipline, year and type. An existing record's key is returned
    ''' unchanged. Otherwise a record holding only those four columns is inserted and its new key
    ''' returned.
    ''' </summary>
    Public Shared Function SaveApoios(idAluno As Integer, idDisciplina As Integer, anoLectivo As Integer, tipo As Integer, user As String, ip As String) As Integer
        Dim Existe = DB.Select(DALENSINOBASICO.FichaApoio.Columns.Pk_FichaApoio).From(DALENSINOBASICO.FichaApoio.Schema).Where(DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno).IsEqualTo(idAluno) _
            .And(DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).And(DALENSINOBASICO.FichaApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .And(DALENSINOBASICO.FichaApoio.Columns.Fk_TipoApoio).IsEqualTo(tipo) _
            .ExecuteDataSet().Tables(0)

        If Existe.Rows.Count > 0 Then
            Return Existe.Rows(0).Try(DALENSINOBASICO.FichaApoio.Columns.Pk_FichaApoio, 0)
        End If

        Dim fa As New DALENSINOBASICO.FichaApoio
        fa.Fk_Aluno = idAluno
        fa.Fk_Disciplina = idDisciplina
        fa.AnoLectivo = anoLectivo
        fa.Fk_TipoApoio = tipo
        fa.Save(UtilService.BuildBySubSonic(user, ip, 50))
        Return fa.Pk_FichaApoio()
    End Function

    ''' <summary>
    ''' The existence check ignores the type, so a record of any type for the same student,
    ''' discipline and year blocks the insert. In that case it returns False without writing; it
    ''' returns True after inserting.
    ''' </summary>
    Public Shared Function ProporParaApoio(idAluno As Integer, idDisciplina As Integer, anoLectivo As Integer, tipo As Integer, user As String, ip As String) As Boolean
        If EstaFichaExiste(idAluno, idDisciplina, anoLectivo) Then Return False 'Aluno já existe na ficha de apoio

        Dim fa As New DALENSINOBASICO.FichaApoio
        fa.Fk_Aluno = idAluno
        fa.Fk_Disciplina = idDisciplina
        fa.AnoLectivo = anoLectivo
        fa.Fk_TipoApoio = tipo
        fa.Save(UtilService.BuildBySubSonic(user, ip, 50))
        Return True

    End Function

    ''' <summary>
    ''' The id constructor uses this existence check on the primary key to skip loading when no row
    ''' exists.
    ''' </summary>
    Private Shared Function EstaFichaExiste(idFicha As Integer) As Boolean
        Return DB.Select().From(DALENSINOBASICO.FichaApoio.Schema).Where(DALENSINOBASICO.FichaApoio.Columns.Pk_FichaApoio).IsEqualTo(idFicha).ExecuteScalar(Of Boolean)()
    End Function

    ''' <summary>
    ''' Same existence check by discipline, student and year, with no type filter.
    ''' </summary>
    Private Shared Function EstaFichaExiste(idAluno As Integer, idMatriz As Integer, anoLectivo As Integer) As Boolean
        Return DB.Select().From(DALENSINOBASICO.FichaApoio.Schema).Where(DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina).IsEqualTo(idMatriz) _
            .And(DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno).IsEqualTo(idAluno) _
            .And(DALENSINOBASICO.FichaApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteScalar(Of Boolean)()
    End Function
#End Region

End Class
