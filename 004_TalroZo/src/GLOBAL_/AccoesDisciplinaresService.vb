' Reads, saves and deletes disciplinary records together with the per-school catalogues of motives
' and measures they point to, the files attached to them and the behaviour rows linked to them.
' Every list reader starts from GetRegistosMainQuery, adds its own filter and maps each row with
' RegistoFromDataRow. Most readers then call UpdateTurmasNasAccoesDisciplinares, which groups the
' records by AppItem and fills class and year names from that application's own Turma table
' through GetTurmas. The measure date DataPena travels as a string, formatted on the way out and
' parsed again by GravaRegistoDisciplinar on the way in.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico

Namespace GLOBAL_
Public Class AccoesDisciplinaresService


    ''' <summary>
    ''' Builds an export table with fixed headers, and the column order below is the order of the
    ''' output. Columns added by name only are string columns, so each value is stored as text. Ano
    ''' and Turma come from TurmaAno and Turma, which stay empty unless the records were passed
    ''' through UpdateTurmasNasAccoesDisciplinares. GetRegistosDisciplinares_Matriculas does not do
    ''' this.
    ''' </summary>
    Public Function RegistosToDataTable(registos As IEnumerable(Of DTOAcaoDisciplinar)) As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("Ano")
        dt.Columns.Add("Turma")
        dt.Columns.Add("Nome")
        dt.Columns.Add("Processo")

        dt.Columns.Add("Data ocorrência")
        dt.Columns.Add("Motivo")
        dt.Columns.Add("Observações")

        dt.Columns.Add("Relator")
        dt.Columns.Add("Data medida")
        dt.Columns.Add("Medida")
        dt.Columns.Add("Obsv. Medida")

        dt.Columns.Add("Nº proc. disciplinar")

        For Each r In registos
            Dim idr As DataRow = dt.NewRow()
            idr("Ano") = r.TurmaAno
            idr("Turma") = r.Turma
            idr("Nome") = r.AlunoNome
            idr("Processo") = r.AlunoProcesso

            ' DataOcorrencia is a Date and is formatted here. DataPena on the next lines is
            ' already a formatted string.
            idr("Data ocorrência") = r.DataOcorrencia.To_ddmmyyyy_ZeroPadded()
            idr("Motivo") = r.DescricaoMotivo
            idr("Observações") = r.ObservacoesOcorrencia

            idr("Relator") = r.NomeRelator
            idr("Data medida") = r.DataPena
            idr("Medida") = r.DescricaoPena
            idr("Obsv. Medida") = r.ObservacoesPena

            idr("Nº proc. disciplinar") = r.NumProcessoDisciplinar
            dt.Rows.Add(idr)
        Next


        Return dt
    End Function

    ''' <summary>
    ''' Replaces the set of behaviours linked to a record. All existing links are cleared first,
    ''' then only the given ids are pointed at the record. Without the clearing step, behaviours the
    ''' user deselected would stay linked.
    ''' </summary>
    Public Sub UpdateComportamentosRegistoDisciplinar(ByVal idsComportamentos As IEnumerable(Of Integer), ByVal pkRegistoDisciplinar As Integer)
        ' Must run before the update below. Otherwise the new links would be reset to 0 along with
        ' the old ones.
        EliminarComportamentosRegistoDisciplinar(pkRegistoDisciplinar)
        'Por os novos com os idseleccionados
        DALIDENT.DB.Update(Of DALIDENT.MatriculaComportamentoAluno)().
            SetExpression(DALIDENT.MatriculaComportamentoAluno.Columns.Fk_RegistoDisciplinar).EqualTo(pkRegistoDisciplinar).
            Where(DALIDENT.MatriculaComportamentoAluno.Columns.Pk_MatriculaComportamentoAluno).In(idsComportamentos).
            Execute()
    End Sub
    ''' <summary>
    ''' Unlinks every behaviour row that points at this record by writing 0 into its
    ''' Fk_RegistoDisciplinar, so 0 is the "no record" value. It is also used when a record is
    ''' deleted.
    ''' </summary>
    Public Sub EliminarComportamentosRegistoDisciplinar(ByVal pkRegistoDisciplinar As Integer)
        'Apagar ligação à ficha de aluno
        Dim sqlresult As Integer = (DALIDENT.DB.Update(Of DALIDENT.MatriculaComportamentoAluno)().
                         SetExpression(DALIDENT.MatriculaComportamentoAluno.Columns.Fk_RegistoDisciplinar).EqualTo(0).
                         Where(DALIDENT.MatriculaComportamentoAluno.Columns.Fk_RegistoDisciplinar).In(New Object() {pkRegistoDisciplinar}).
                         Execute())

    End Sub

    ''' <summary>
    ''' Returns each student id at most once (DISTINCT), restricted to one class, one source
    ''' application and the given students. Only records whose measure date falls on a day from
    ''' inicio to fim count. StartOfDay and EndOfDay widen the bounds to whole days, so inicio = fim
    ''' covers that entire day. Records with a null DataPena never match the BETWEEN condition.
    ''' ColumnAsList reads the single selected column as integers.
    ''' </summary>
    Public Function GetIdsAlunosComRegistosDisciplinaresDataMedida(idTurma As Integer, app As MilaLia.Core.Shared.AppItem, idsAlunos As List(Of Integer), inicio As Date, fim As Date) As List(Of Integer)
        Return (
            DALIDENT.DB.Select("Distinct " & DALIDENT.RegistoDisciplinar.Columns.Fk_Aluno).
                From(DALIDENT.RegistoDisciplinar.Schema).
                Where(DALIDENT.RegistoDisciplinar.Columns.Fk_Turma).IsEqualTo(idTurma).
                And(DALIDENT.RegistoDisciplinar.Columns.AplicacaoOrigem).IsEqualTo(CInt(app)).
                And(DALIDENT.RegistoDisciplinar.Columns.Fk_Aluno).In(idsAlunos).
                And(DALIDENT.RegistoDisciplinar.Columns.DataPena).IsBetweenAnd(inicio.StartOfDay, fim.EndOfDay).
                ExecuteDataSet).Tables(0).ColumnAsList(Of Integer)()
    End Function

    ''' <summary>
    ''' Lists one school year's records whose occurrence date falls within the whole days
    ''' inicio..fim, newest first. Class names are filled in afterwards.
    ''' </summary>
    Public Function GetRegistosDisciplinares(anolectivo As Integer, ByVal inicio As Date, ByVal fim As Date, Optional ByVal pkProfessor As Integer = 0) As List(Of DTOAcaoDisciplinar)
        Dim retorno As New List(Of DTOAcaoDisciplinar)

        Dim q As SubSonic.SqlQuery = GetRegistosMainQuery()
        q.Where(DALIDENT.RegistoDisciplinar.Columns.AnoLetivo).IsEqualTo(anolectivo).
            And(DALIDENT.RegistoDisciplinar.Columns.DataOcorrencia).IsBetweenAnd(inicio.StartOfDay, fim.EndOfDay)
        ' 0 (the default) or any negative value means no filter by reporter. A positive id keeps
        ' only that reporter's records.
        If (pkProfessor > 0) Then q.And(DALIDENT.RegistoDisciplinar.Columns.Fk_Relator).IsEqualTo(pkProfessor)
        q.OrderDesc(DALIDENT.RegistoDisciplinar.Columns.DataOcorrencia)
        Dim lresults As DataTable = q.ExecuteDataSet().Tables(0)

        Dim utb As New UtilService()

        For Each r As DataRow In lresults.Rows
            Dim dtoRegisto As DTOAcaoDisciplinar = RegistoFromDataRow(r)
            retorno.Add(dtoRegisto)
        Next

        ' Fills Turma, TurmaAno and IDAno. Records whose application has no turma lookup keep the
        ' empty strings set by RegistoFromDataRow.
        UpdateTurmasNasAccoesDisciplinares(retorno)

        Return retorno
    End Function

    ''' <summary>
    ''' Returns all records of one student across every year and application, newest first, with
    ''' class names filled in.
    ''' </summary>
    Public Function GetRegistosDisciplinares_Aluno(ByVal idAluno As Integer) As List(Of DTOAcaoDisciplinar)
        Dim retorno As New List(Of DTOAcaoDisciplinar)

        Dim q As SubSonic.SqlQuery = GetRegistosMainQuery()
        Dim lresults As DataTable = q.Where(DALIDENT.RegistoDisciplinar.Columns.Fk_Aluno).IsEqualTo(idAluno).
            OrderDesc(DALIDENT.RegistoDisciplinar.Columns.DataOcorrencia).ExecuteDataSet().Tables(0)


        Dim utb As New UtilService()

        For Each r As DataRow In lresults.Rows
            Dim dtorError As DTOAcaoDisciplinar = RegistoFromDataRow(r)
            retorno.Add(dtorError)
        Next

        UpdateTurmasNasAccoesDisciplinares(retorno)

        Return retorno
    End Function

    ''' <summary>
    ''' Runs one query per enrolment and concatenates the results in the order of pkmatriculas. Each
    ''' enrolment's block is sorted by date on its own, so the combined list is not sorted by date
    ''' overall. An empty input gives an empty list.
    ''' </summary>
    Public Function GetRegistosDisciplinares_Matriculas(ByVal pkmatriculas As IEnumerable(Of Integer), ByVal app As MilaLia.Core.Shared.AppItem) As List(Of DTOAcaoDisciplinar)

        Dim retorno As New List(Of DTOAcaoDisciplinar)

        For Each pk As Integer In pkmatriculas
            retorno.AddRange(GetRegistosDisciplinares_Matriculas(pk, app))
        Next

        Return retorno
    End Function

    ''' <summary>
    ''' Returns one enrolment's records for one application, oldest first. This reader does not call
    ''' UpdateTurmasNasAccoesDisciplinares, so Turma and TurmaAno stay empty strings.
    ''' </summary>
    Public Function GetRegistosDisciplinares_Matriculas(ByVal pkmatricula As Integer, ByVal app As MilaLia.Core.Shared.AppItem) As List(Of DTOAcaoDisciplinar)
        Dim retorno As New List(Of DTOAcaoDisciplinar)


        Dim q As SubSonic.SqlQuery = GetRegistosMainQuery()
        Dim lresults As DataTable = q.Where(DALIDENT.RegistoDisciplinar.Columns.Fk_Matricula).IsEqualTo(pkmatricula).
            And(DALIDENT.RegistoDisciplinar.Columns.AplicacaoOrigem).IsEqualTo(CInt(app)).
            OrderAsc(DALIDENT.RegistoDisciplinar.Columns.DataOcorrencia).ExecuteDataSet().Tables(0)

        For Each r As DataRow In lresults.Rows
            Dim dtoRegisto As DTOAcaoDisciplinar = RegistoFromDataRow(r)
            retorno.Add(dtoRegisto)
        Next
        Return retorno
    End Function


    ''' <summary>
    ''' Returns the records of the given classes and application whose ModifiedOn falls within the
    ''' whole days dataInicio..dataFim. The query is built as SQL text instead of through the
    ''' SubSonic builder.
    ''' </summary>
    Friend Function GetRegistosDisciplinares_ActualizadosEntreDatas(pksTurmas As IEnumerable(Of Integer), app As MilaLia.Core.Shared.AppItem, dataInicio As Date, dataFim As Date) As IEnumerable(Of DTOAcaoDisciplinar)
        Dim utb As New UtilService()
        Dim lRegistos = New List(Of DTOAcaoDisciplinar)()

        ' With no classes, or with a start after the end, it returns an empty list without
        ' touching the database.
        If (IsNothing(pksTurmas) OrElse Not pksTurmas.Any() OrElse dataInicio > dataFim) Then Return lRegistos

        ' The main query has no WHERE of its own, so the literal " WHERE " can be appended here.
        ' If a condition is ever added to GetRegistosMainQuery, this concatenation stops being
        ' valid SQL.
        Dim SQuery As String = GetRegistosMainQuery.BuildSqlStatement
        SQuery &= " WHERE " & utb.SQLIsBetweenParam(DALIDENT.RegistoDisciplinar.ModifiedOnColumn.QualifiedName,
                                                      "dataInicio", "dataFim") &
                   vbCrLf & " AND " & DALIDENT.RegistoDisciplinar.Columns.Fk_Turma & " IN " & UtilService.BuildIN(pksTurmas, "") &
                   vbCrLf & " AND " & DALIDENT.RegistoDisciplinar.Columns.AplicacaoOrigem & " = @p1"
        ' Dates and the application are sent as parameters. The class ids are already part of the
        ' text through BuildIN.
        Dim lresults As DataTable = SQL.Q(BdItem.IDENT, SQuery, SQL.Parameter("p1", CInt(app)),
                                          SQL.Parameter("dataInicio", TalroZoExtensions.StartOfDay(dataInicio).Date),
                                          SQL.Parameter("dataFim", TalroZoExtensions.EndOfDay(dataFim)))

        For Each r As DataRow In lresults.Rows
            lRegistos.Add(RegistoFromDataRow(r))
        Next

        UpdateTurmasNasAccoesDisciplinares(lRegistos)

        Return lRegistos

    End Function


    ''' <summary>
    ''' Loads one record by key into a DTO for editing. The reporter's name is looked up only when
    ''' Fk_Relator is positive and is otherwise left empty. Student and class names are not filled
    ''' here.
    ''' </summary>
    Public Function GetRegistoDisciplinar(pkRegistoDisciplinar As Integer) As DTOAcaoDisciplinar
        Dim registo As New DALIDENT.RegistoDisciplinar(pkRegistoDisciplinar)

        Dim relator As String = String.Empty
        If (registo.Fk_Relator > 0) Then relator = (New ProfessorServiceNovoLayout).DaNomeProfessor(registo.Fk_Relator)

        ' DataPena is turned into text with CStr, which follows the current culture.
        ' RegistoFromDataRow uses To_ddmmyyyy_ZeroPadded instead.
        Dim dto As New DTOAcaoDisciplinar() With {.PK_RegistoDisciplinar = registo.Pk_RegistoDisciplinar, _
                                                .DataOcorrencia = registo.DataOcorrencia, _
                                                .DataPena = CStr(registo.DataPena), _
                                                .FK_MotivoDisciplinar = registo.Fk_MotivoDisciplinar, _
                                                .FK_PenaDisciplinar = registo.Fk_PenaDisciplinar, _
                                                .ObservacoesOcorrencia = registo.Observacoes, _
                                                .NumProcessoDisciplinar = registo.NumProcessoDisciplinar, _
                                                .FK_Matricula = registo.Fk_Matricula, _
                                                .ObservacoesPena = registo.ObservacoesMedidas, _
                                                .FK_Relator = registo.Fk_Relator, _
                                                .NomeRelator = relator, _
                                                .FK_Aluno = registo.Fk_Aluno, _
                                                .FK_Turma = registo.Fk_Turma, _
                                                .AnoLetivo = registo.AnoLetivo,
                                                .AppItem = CType(registo.AplicacaoOrigem, AppItem)}

        Return dto
    End Function

    ''' <summary>
    ''' Copies every editable field from the DTO onto the active record loaded by
    ''' PK_RegistoDisciplinar. Save then writes it, and the record's key after saving is returned so
    ''' callers can link behaviours or files to it.
    ''' </summary>
    Public Function GravaRegistoDisciplinar(registo As DTOAcaoDisciplinar) As Integer
        Dim Dregisto As New DALIDENT.RegistoDisciplinar(registo.PK_RegistoDisciplinar)
        Dim utb As New UtilService()

        Dregisto.Fk_Aluno = registo.FK_Aluno
        Dregisto.AplicacaoOrigem = CInt(registo.AppItem)
        Dregisto.AnoLetivo = registo.AnoLetivo
        Dregisto.Fk_Turma = registo.FK_Turma
        Dregisto.Fk_Matricula = registo.FK_Matricula
        Dregisto.DataOcorrencia = registo.DataOcorrencia
        Dregisto.Fk_MotivoDisciplinar = registo.FK_MotivoDisciplinar
        Dregisto.NumProcessoDisciplinar = registo.NumProcessoDisciplinar
        Dregisto.Fk_PenaDisciplinar = registo.FK_PenaDisciplinar
        Dregisto.Observacoes = registo.ObservacoesOcorrencia
        Dregisto.ObservacoesMedidas = registo.ObservacoesPena
        ' DataPena arrives as a string. When EData accepts it, it is parsed with CDate, which uses
        ' the current culture. Otherwise the column is explicitly marked as having no value, so a
        ' blank or unparseable date clears any stored measure date.
        If (utb.EData(registo.DataPena)) Then Dregisto.DataPena = CDate(registo.DataPena) Else Dregisto.DataPenaHasValue = False
        Dregisto.Fk_Relator = registo.FK_Relator

        Dregisto.Save()

        Return Dregisto.Pk_RegistoDisciplinar
    End Function

    ''' <summary>
    ''' Deletes the record, then unlinks its behaviours so none keep pointing at a key that no
    ''' longer exists. Attached files are not touched here.
    ''' </summary>
    Public Sub ApagaRegistoDisciplinar(pkRegisto As Integer, ip As String, user As String)
        DALIDENT.RegistoDisciplinar.Delete(pkRegisto)
        EliminarComportamentosRegistoDisciplinar(pkRegisto)
    End Sub

    ''' <summary>
    ''' Shared SELECT for all record readers. The AS aliases (PenaDescricao, MotivoCodigo,
    ''' AlunoNome, AlunoProc, NomeRelator and so on) are the exact names RegistoFromDataRow reads,
    ''' so renaming one here means renaming it there too. The student join is INNER, so records
    ''' without a matching IdentAluno row are never returned. Motive, measure and reporter are LEFT
    ''' joins, so records lacking them still appear, with those aliases null.
    ''' </summary>
    Private Function GetRegistosMainQuery() As SubSonic.SqlQuery
        Dim q = DALIDENT.DB.Select(DALIDENT.RegistoDisciplinar.Columns.AplicacaoOrigem,
                 DALIDENT.RegistoDisciplinar.Columns.Pk_RegistoDisciplinar,
                 DALIDENT.RegistoDisciplinar.Columns.Fk_Matricula,
                 DALIDENT.RegistoDisciplinar.Columns.Fk_MotivoDisciplinar,
                 DALIDENT.RegistoDisciplinar.Columns.Fk_PenaDisciplinar,
                 DALIDENT.RegistoDisciplinar.Columns.Fk_Relator,
                 DALIDENT.RegistoDisciplinar.Columns.NumProcessoDisciplinar,
                 DALIDENT.RegistoDisciplinar.Columns.DataOcorrencia,
                 DALIDENT.RegistoDisciplinar.Columns.Observacoes,
                 DALIDENT.RegistoDisciplinar.Columns.DataPena,
                 DALIDENT.RegistoDisciplinar.Columns.ObservacoesMedidas,
                 DALIDENT.RegistoDisciplinar.Columns.Fk_Turma,
                 DALIDENT.RegistoDisciplinar.Columns.AnoLetivo,
                 DALIDENT.RegistoDisciplinar.Columns.Fk_Aluno,
                 DALIDENT.PenaDisciplinar.DescricaoColumn.QualifiedName & " AS PenaDescricao",
                 DALIDENT.PenaDisciplinar.CodigoColumn.QualifiedName & " AS PenaCodigo",
                 DALIDENT.MotivoDisciplinar.DescricaoColumn.QualifiedName & " AS MotivoDescricao",
                 DALIDENT.MotivoDisciplinar.CodigoColumn.QualifiedName & " AS MotivoCodigo",
                 DALIDENT.IdentAluno.NomeColumn.QualifiedName & " AS AlunoNome",
                 DALIDENT.IdentAluno.NumeroProcessoColumn.QualifiedName & " AS AlunoProc",
                 DALIDENT.Professor.NomeReduzidoColumn.QualifiedName & " AS NomeRelator").
            From(DALIDENT.RegistoDisciplinar.Schema).
            InnerJoin(DALIDENT.IdentAluno.Pk_IdentAlunoColumn, DALIDENT.RegistoDisciplinar.Fk_AlunoColumn).
            LeftOuterJoin(DALIDENT.PenaDisciplinar.Pk_PenaDisciplinarColumn, DALIDENT.RegistoDisciplinar.Fk_PenaDisciplinarColumn).
            LeftOuterJoin(DALIDENT.MotivoDisciplinar.Pk_MotivoDisciplinarColumn, DALIDENT.RegistoDisciplinar.Fk_MotivoDisciplinarColumn).
            LeftOuterJoin(DALIDENT.Professor.Pk_ProfessorColumn, DALIDENT.RegistoDisciplinar.Fk_RelatorColumn)

        Return q
    End Function

    ''' <summary>
    ''' Maps one row of the main query to a DTO. DataRows.Try supplies a default wherever a value is
    ''' missing or null: 0 for keys, "" for text, and a fixed placeholder date for a missing
    ''' occurrence date. Turma and TurmaAno are left empty for UpdateTurmasNasAccoesDisciplinares to
    ''' fill.
    ''' </summary>
    Private Function RegistoFromDataRow(r As DataRow) As DTOAcaoDisciplinar

        ' A missing AplicacaoOrigem becomes AppItem value 0. GetTurmas then returns no classes for
        ' it unless 0 is one of the two handled applications.
        Dim app As AppItem = CType(DataRows.Try(r, DALIDENT.RegistoDisciplinar.Columns.AplicacaoOrigem, 0), AppItem)

        ' The measure date is nullable. A null date becomes "", and any other date becomes
        ' zero-padded day/month/year text, which is what GravaRegistoDisciplinar later parses
        ' back.
        Dim dataPena As Date? = DataRows.Try(Of Date?)(r, DALIDENT.RegistoDisciplinar.Columns.DataPena, Nothing)
        Dim DataPenadd_MM_yyyy As String
        If (dataPena.HasValue) Then
            DataPenadd_MM_yyyy = dataPena.Value.To_ddmmyyyy_ZeroPadded()
        Else
            DataPenadd_MM_yyyy = String.Empty
        End If


        Dim dto As New DTOAcaoDisciplinar() With {
                                             .PK_RegistoDisciplinar = DataRows.Try(r, DALIDENT.RegistoDisciplinar.Columns.Pk_RegistoDisciplinar, 0),
                                             .FK_Matricula = DataRows.Try(r, DALIDENT.RegistoDisciplinar.Columns.Fk_Matricula, 0),
                                             .AlunoNome = DataRows.Try(Of String)(r, "AlunoNome", ""),
                                             .AlunoProcesso = DataRows.Try(r, "AlunoProc", 0),
                                             .DataOcorrencia = DataRows.Try(Of Date)(r, DALIDENT.RegistoDisciplinar.Columns.DataOcorrencia, New Date(1900, 1, 1)),
                                             .FK_MotivoDisciplinar = DataRows.Try(r, DALIDENT.RegistoDisciplinar.Columns.Fk_MotivoDisciplinar, 0),
                                             .DescricaoMotivo = DataRows.Try(Of String)(r, "MotivoDescricao", ""),
                                             .CodigoMotivo = DataRows.Try(Of String)(r, "MotivoCodigo", ""),
                                             .FK_PenaDisciplinar = DataRows.Try(r, DALIDENT.RegistoDisciplinar.Columns.Fk_PenaDisciplinar, 0),
                                             .DescricaoPena = DataRows.Try(Of String)(r, "PenaDescricao", ""),
                                             .CodigoPena = DataRows.Try(Of String)(r, "PenaCodigo", ""),
                                             .DataPena = DataPenadd_MM_yyyy,
                                             .FK_Turma = DataRows.Try(r, "FK_Turma", 0),
                                             .Turma = "",
                                             .FK_Relator = DataRows.Try(r, DALIDENT.RegistoDisciplinar.Columns.Fk_Relator, 0),
                                             .NomeRelator = DataRows.Try(Of String)(r, "NomeRelator", ""),
                                             .TurmaAno = "",
                                             .NumProcessoDisciplinar = DataRows.Try(Of String)(r, DALIDENT.RegistoDisciplinar.Columns.NumProcessoDisciplinar, ""),
                                             .ObservacoesOcorrencia = DataRows.Try(Of String)(r, DALIDENT.RegistoDisciplinar.Columns.Observacoes, ""),
                                             .ObservacoesPena = DataRows.Try(Of String)(r, DALIDENT.RegistoDisciplinar.Columns.ObservacoesMedidas, ""),
                                             .AppItem = app,
                                             .AnoLetivo = DataRows.Try(r, "AnoLetivo", 0),
                                             .FK_Aluno = DataRows.Try(r, "FK_Aluno", 0)
                                             }


        Return dto
    End Function

#Region "Ficheiros"

    ''' <summary>
    ''' Saves the link between a record and a file, then saves the file itself through FilesService.
    ''' The link row stores d.IDFile as it is when this method starts, before SaveFile runs.
    ''' </summary>
    Public Sub Ficheiros_Save(d As DTOFicheiroAcaoDisciplinar, user As String, ip As String)
        Dim ficheiroregistodisciplinar As New DALIDENT.FicheiroRegistoDisciplinar(d.ID)

        ficheiroregistodisciplinar.Fk_Ficheiro = d.IDFile
        ficheiroregistodisciplinar.Fk_RegistoDisciplinar = d.IDLigacao
        ficheiroregistodisciplinar.Save(TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))

        FilesService.SaveFile(New Ficheiro() With {.File = d.File, .Nome = d.FileNAme, .ID = d.IDFile, .Legenda = d.Description})
    End Sub

    ''' <summary>
    ''' Reads every file link of one record, then fetches each file with its own
    ''' FilesService.GetFile call, so a record with n files costs n + 1 lookups. The link key is
    ''' returned as a string in ID.
    ''' </summary>
    Public Function Ficheiros_Get(idRegistoDisciplinar As Integer) As List(Of DTOFicheiroAcaoDisciplinar)
        Dim retorno As New List(Of DTOFicheiroAcaoDisciplinar)
        Dim lficheirosregistosdisciplinares As DALIDENT.FicheiroRegistoDisciplinarCollection = DALIDENT.DB.Select().From(DALIDENT.FicheiroRegistoDisciplinar.Schema).
            Where(DALIDENT.FicheiroRegistoDisciplinar.Columns.Fk_RegistoDisciplinar).IsEqualTo(idRegistoDisciplinar).ExecuteAsCollection(Of DALIDENT.FicheiroRegistoDisciplinarCollection)()

        For Each fr As DALIDENT.FicheiroRegistoDisciplinar In lficheirosregistosdisciplinares
            Dim f As Ficheiro = FilesService.GetFile(fr.Fk_Ficheiro)
            retorno.Add(New DTOFicheiroAcaoDisciplinar With {.ID = fr.Pk_FicheiroRegistoDisciplinar.ToString, .IDLigacao = fr.Fk_RegistoDisciplinar, .Description = f.Legenda, .FileNAme = f.Nome, .IDFile = f.ID, .File = f.File})
        Next
        Return retorno

    End Function

    ''' <summary>
    ''' Removes the link row first, then the stored file.
    ''' </summary>
    Public Sub Ficheiros_Delete(d As DTOFicheiroAcaoDisciplinar)
        DALIDENT.FicheiroRegistoDisciplinar.Delete(d.ID)
        FilesService.DelFile(d.IDFile)
    End Sub

#End Region


    ''' <summary>
    ''' Returns one school's motives ordered by code. ExecuteTypedList fills the DTO properties
    ''' whose names match the selected columns.
    ''' </summary>
    Public Function GetMotivosDisciplinares(pkEscola As Integer) As List(Of DTOMotivoDisciplinar)
        Dim lmotivos As List(Of DTOMotivoDisciplinar) = DALIDENT.DB.Select().From(DALIDENT.MotivoDisciplinar.Schema).
            Where(DALIDENT.MotivoDisciplinar.Columns.Fk_Escola).IsEqualTo(pkEscola).
            OrderAsc(DALIDENT.MotivoDisciplinar.Columns.Codigo).ExecuteTypedList(Of DTOMotivoDisciplinar)()
        Return lmotivos
    End Function

    ''' <summary>
    ''' Deletes without checking references. VerificaPodeApagarMotivoDisciplinar is the check that
    ''' tells whether any record still uses this motive.
    ''' </summary>
    Public Sub ApagaMotivoDisciplinar(pkmotivo As Integer)
        DALIDENT.MotivoDisciplinar.Delete(pkmotivo)
    End Sub

    ''' <summary>
    ''' Each DTO is loaded by its key and then overwritten, and all are written in one BatchSave.
    ''' The school key is forced to pkescola, so a list always ends up under the school it is saved
    ''' for.
    ''' </summary>
    Public Sub GravaMotivoDisciplinar(lmotivos As List(Of DTOMotivoDisciplinar), pkescola As Integer)
        Dim toSave As New DALIDENT.MotivoDisciplinarCollection()
        For Each m As DTOMotivoDisciplinar In lmotivos
            Dim motivo As New DALIDENT.MotivoDisciplinar(m.PK_MotivoDisciplinar)
            motivo.Fk_Escola = pkescola
            motivo.Codigo = m.Codigo
            motivo.Descricao = m.Descricao
            toSave.Add(motivo)
        Next

        toSave.BatchSave()
    End Sub

    ''' <summary>
    ''' Loads the first record whose motive column equals pkMotivo. IsNew is True when none was
    ''' found, so True means the motive is unused and may be deleted.
    ''' </summary>
    Public Function VerificaPodeApagarMotivoDisciplinar(pkMotivo As Integer) As Boolean
        Return (New DALIDENT.RegistoDisciplinar(DALIDENT.RegistoDisciplinar.Columns.Fk_MotivoDisciplinar, pkMotivo)).IsNew
    End Function

    ''' <summary>
    ''' Returns one school's measures ordered by code, mapped by column name like the motives.
    ''' </summary>
    Public Function GetPenasDisciplinares(pkEscola As Integer) As List(Of DTOPenaDisciplinar)
        Dim lpenas As List(Of DTOPenaDisciplinar) = DALIDENT.DB.Select().From(DALIDENT.PenaDisciplinar.Schema).
            Where(DALIDENT.PenaDisciplinar.Columns.Fk_Escola).IsEqualTo(pkEscola).
            OrderAsc(DALIDENT.PenaDisciplinar.Columns.Codigo).ExecuteTypedList(Of DTOPenaDisciplinar)()
        Return lpenas
    End Function

    ''' <summary>
    ''' True when no disciplinary record references this measure, using the same IsNew test as for
    ''' motives.
    ''' </summary>
    Public Function VerificaPodeApagarMedidaDisciplinar(pkMedida As Integer) As Boolean
        Return (New DALIDENT.RegistoDisciplinar(DALIDENT.RegistoDisciplinar.Columns.Fk_PenaDisciplinar, pkMedida)).IsNew
    End Function

    Public Sub ApagaMedidaDisciplinar(pkmedida As Integer)
        DALIDENT.PenaDisciplinar.Delete(pkmedida)
    End Sub

    ''' <summary>
    ''' Same load, overwrite and BatchSave pattern as GravaMotivoDisciplinar, for measures.
    ''' </summary>
    Public Sub GravaPenaDisciplinar(lpena As List(Of DTOPenaDisciplinar), pkescola As Integer)
        Dim toSave As New DALIDENT.PenaDisciplinarCollection
        For Each p As DTOPenaDisciplinar In lpena
            Dim pena As New DALIDENT.PenaDisciplinar(p.PK_PenaDisciplinar)
            pena.Fk_Escola = pkescola
            pena.Codigo = p.Codigo
            pena.Descricao = p.Descricao
            toSave.Add(pena)

        Next

        toSave.BatchSave()
    End Sub

    ''' <summary>
    ''' Class keys belong to different databases depending on the application, so the records are
    ''' grouped by AppItem and each group gets one GetTurmas call with its distinct class keys. For
    ''' example, five records from one application in two classes cost one query for two classes.
    ''' </summary>
    Private Sub UpdateTurmasNasAccoesDisciplinares(accoes As List(Of DTOAcaoDisciplinar))
        Dim accoesGroupedByApp = accoes.GroupBy(Function(x) x.AppItem)
        For Each ag In accoesGroupedByApp
            Dim totasAppTurmas As Dictionary(Of Integer, DTOTurmas) = GetTurmas(ag.Key, ag.Distinct(Function(z) z.FK_Turma))
            UpdateTurmasNasAccoesDisciplinares(ag.ToList(), totasAppTurmas)
        Next
    End Sub

    ''' <summary>
    ''' Copies the class name, year name and year key onto each record whose FK_Turma was found.
    ''' Records with no match keep their previous values.
    ''' </summary>
    Private Sub UpdateTurmasNasAccoesDisciplinares(ByRef accoes As List(Of DTOAcaoDisciplinar), turmas As Dictionary(Of Integer, DTOTurmas))
        For Each accao In accoes
            If turmas.ContainsKey(accao.FK_Turma) Then
                Dim turma As DTOTurmas = turmas(accao.FK_Turma)
                accao.Turma = turma.NomeTurma
                accao.TurmaAno = turma.NomeAnoEscolarFinal
                accao.IDAno = turma.FK_Ano
            End If
        Next
    End Sub

    ''' <summary>
    ''' Picks the Turma table by application. Any application other than the two handled here gets
    ''' an empty dictionary, so its records keep empty class names. nomeAnoSimples only affects
    ''' InovarAlunos.
    ''' </summary>
    Public Function GetTurmas(appItem As AppItem, pksTurma As IEnumerable(Of Integer), Optional nomeAnoSimples As Boolean = False) As Dictionary(Of Integer, DTOTurmas)
        If appItem = AppItem.InovarAlunos Then
            Return GetTurmas_InovarAlunos(pksTurma, nomeAnoSimples)
        ElseIf appItem = AppItem.InovarProfissional Then
            Return GetTurmas_InovarProfissional(pksTurma)
        Else
            Return New Dictionary(Of Integer, DTOTurmas)()
        End If
    End Function
    ''' <summary>
    ''' Builds a dictionary keyed by class key from this application's Turma table. The ORDER BY has
    ''' no effect on lookups.
    ''' </summary>
    Private Function GetTurmas_InovarProfissional(pksTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, DTOTurmas)
        Dim turmas = New Dictionary(Of Integer, DTOTurmas)

        Dim q As SubSonic.SqlQuery = BriteRix.DAL.DB.
            Select(
                    BriteRix.DAL.Turma.Columns.Pk_Turma,
                    BriteRix.DAL.Turma.Columns.Fk_Ano,
                    BriteRix.DAL.Turma.Columns.Designacao).From(BriteRix.DAL.Turma.Schema).
            Where(BriteRix.DAL.Turma.Columns.Pk_Turma).In(pksTurma).
            OrderAsc(BriteRix.DAL.Turma.Columns.Fk_Ano).
            OrderAsc(BriteRix.DAL.Turma.Columns.Designacao)


        Dim results = (From r As DataRow In q.ExecuteDataSet().Tables(0).Rows
                     Select
                         New With {.Pk_Turma = DataRows.Try(r, BriteRix.DAL.Turma.Columns.Pk_Turma, 0),
                                   .Fk_Ano = DataRows.Try(r, BriteRix.DAL.Turma.Columns.Fk_Ano, 0),
                                   .Designacao = DataRows.Try(Of String)(r, BriteRix.DAL.Turma.Columns.Designacao, "")}).ToList()

        ' Nothing to describe when none of the keys matched, so the year lookups below are
        ' skipped.
        If (results.Count = 0) Then Return turmas

        ' Year descriptions are prebuilt only for Fk_Ano 14, 15 and 16. A class with any other
        ' Fk_Ano makes the lookup below throw KeyNotFoundException.
        Dim descricaoAnos As New Dictionary(Of Integer, String)
        descricaoAnos.Add(14, BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(14, False))
        descricaoAnos.Add(15, BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(15, False))
        descricaoAnos.Add(16, BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(16, False))

        For Each result In results
            Dim anodesc = descricaoAnos(result.Fk_Ano)
            Dim t As New DTOTurmas(result.Pk_Turma, result.Fk_Ano, 0, result.Designacao, anodesc, anodesc, "", False, 0, "", 0, 0, 0, "", "", 0)
            ' Assigning by index overwrites instead of throwing, so a repeated key cannot fail
            ' here.
            turmas(result.Pk_Turma) = t
        Next

        Return turmas
    End Function
    ''' <summary>
    ''' Same shape as the other lookup, but the year names come from HashNomeAnoEscolar, built once
    ''' from the Fk_Ano values found, and the short name can be simplified.
    ''' </summary>
    Private Function GetTurmas_InovarAlunos(pksTurma As IEnumerable(Of Integer), Optional nomeAnoSimples As Boolean = False) As Dictionary(Of Integer, DTOTurmas)
        Dim turmas = New Dictionary(Of Integer, DTOTurmas)

        Dim q As SubSonic.SqlQuery = InovarDal.DALENSINOBASICO.DB.
            Select(
                    InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma,
                    InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano,
                    InovarDal.DALENSINOBASICO.Turma.Columns.Designacao).From(InovarDal.DALENSINOBASICO.Turma.Schema).
            Where(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma).In(pksTurma).
            OrderAsc(InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano).
            OrderAsc(InovarDal.DALENSINOBASICO.Turma.Columns.Designacao)


        Dim results = (From r As DataRow In q.ExecuteDataSet().Tables(0).Rows
                     Select
                         New With {.Pk_Turma = DataRows.Try(r, InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma, 0),
                                   .Fk_Ano = DataRows.Try(r, InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano, 0),
                                   .Designacao = DataRows.Try(Of String)(r, InovarDal.DALENSINOBASICO.Turma.Columns.Designacao, "")}).ToList()

        If (results.Count = 0) Then Return turmas

        Dim anoescolar = TalroZo.EnsinoBasico.UtilService.HashNomeAnoEscolar(results.Select(Function(x) x.Fk_Ano))
        For Each result In results
            Dim anoescolardalid = anoescolar(result.Fk_Ano)
            ' With nomeAnoSimples set, every lowercase "ano" is removed from the short name, so
            ' "7ºano" would give "7º". Replace is case-sensitive, so "Ano" is kept.
            Dim anodesc = If(nomeAnoSimples, anoescolardalid.NomeAbreviadoParaTurma.Replace("ano", ""), anoescolardalid.NomeAbreviadoParaTurma)
            Dim t As New DTOTurmas(result.Pk_Turma, result.Fk_Ano, 0, result.Designacao, anoescolardalid.Designacao, anodesc, "", False, 0, "", 0, 0, 0, "", "", 0)
            turmas(result.Pk_Turma) = t
        Next

        Return turmas
    End Function
End Class
End Namespace
