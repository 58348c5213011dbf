' Records sent emails and their attachments, and lists, counts, fetches and deletes them, moving
' attachment content out of an older shared-blob table into FileManagerService. Each
' EmailEnviadoAnexoPorEmail link row either holds FK_FileRelation > 0, meaning the content is a
' stored file, or a non-zero FK_EmailEnviadoAnexo pointing at a blob that several emails may
' share. GetAnexo moves a blob to stored files the first time it is read, and
' MigrateAnexosToNewStructure does the same for many blobs in the background. Deleting emails
' writes EmailApagado copies first, then removes the attachments, then the EmailEnviado rows.
' Large id lists are handled in batches of 2000.
Imports InovarDal.DALIDENT
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports InovarDal
Imports InovarDal.ImagensOrmModel
Imports ServiceStack.OrmLite
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.SQL

Namespace EMAIL
Partial Public Class EmailEnviadoService

#Region " GetTotalAnexosETamanho "

    ''' <summary>
    ''' Soma todos os anexos guardados para os emails especificados.
    ''' </summary>
    ''' <param name="pksEmailEnviado">PKs dos emails a somar os anexos.</param>
    ''' <returns>Tuple com (Total Anexos, Tamanho Total em KB)</returns>
    Public Shared Function GetTotalAnexosETamanho(pksEmailEnviado As List(Of Integer)) As Tuple(Of Integer, Double)
        ' A null or empty list returns (0, 0.0) without opening a connection, so callers can pass
        ' empty batches.
        If pksEmailEnviado Is Nothing OrElse Not pksEmailEnviado.Any() Then
            Return Tuple.Create(0, 0.0)
        End If

        Dim ids = pksEmailEnviado.ToCsv()

        ' Counts and sizes only old-style blobs, which are rows with no FK_FileRelation. Bytes are
        ' divided by 1024.0 to give KB. Because of the join, a blob shared by two emails in the
        ' list is counted twice. Example: blobs of 2048 and 1024 bytes give (2, 3.0).
        Dim sql = "SELECT COUNT(a.Pk_EmailEnviadoAnexo) NAnexos, ISNULL(CAST(SUM(DATALENGTH(a.FicheiroAnexo)) / 1024.0 AS float), 0.0) TamanhoKB FROM EmailEnviadoAnexosComuns a JOIN EmailEnviadoAnexoPorEmail b ON a.PK_EmailEnviadoAnexo = b.FK_EmailEnviadoAnexo WHERE b.FK_EmailEnviado IN ({0}) AND (b.FK_FileRelation IS NULL OR b.FK_FileRelation = 0);"
        sql = String.Format(sql, ids)

        ' Collects the file ids of new-style attachments so their count and size can be asked of
        ' FileManagerService.
        Dim sqlRel = "SELECT b.FK_FileRelation FROM EmailEnviadoAnexoPorEmail b WHERE b.FK_EmailEnviado IN ({0}) AND b.FK_FileRelation > 0;"
        sqlRel = String.Format(sqlRel, ids)

        Using db = ImagensDataConnection.DBFactory.OpenDbConnection
            ' The aggregate query returns one row, read as a dictionary whose key is the count and
            ' whose value is the KB size.
            Dim fromOld = db.Dictionary(Of Integer, Double)(sql)
            Dim fkFile = db.SqlList(Of Integer)(sqlRel)
            ' The Any guard falls back to 0 if no row comes back.
            Dim anexosOld = If(fromOld.Any, fromOld.First.Key, 0)
            Dim tamOld = If(fromOld.Any, fromOld.First.Value, 0)
            ' The file count and size are added to the old-blob totals. A mixed list therefore
            ' returns one combined tuple.
            Dim totalFiles = FileManagerService.GetTotalCountAndSize(fkFile)
            Return Tuple.Create(anexosOld + totalFiles.Item1, tamOld + totalFiles.Item2)
        End Using
    End Function

#End Region

#Region " DaListaAnexosEmailEnviado "

    ''' <summary>
    ''' The column aliases match the DTOAnexoEmail property names, so SqlList can map the rows. The
    ''' trailing space lets callers append a WHERE clause directly.
    ''' </summary>
    Private Shared Function GetQueryBaseListaAnexos() As String
        Return "SELECT Pk_EmailEnviadoAnexoPorEmail PK_AnexoEmail, FK_EmailEnviado, NomeAnexo Nome_Anexo FROM EmailEnviadoAnexoPorEmail "
    End Function

    ''' <summary>
    ''' Retorna a lista de anexos associados aos emails com os PKs especificados.
    ''' </summary>
    ''' <param name="pksEmailEnviado">PKs dos emails a listar os anexos.</param>
    ''' <returns>Lista de DTOs DTOAnexoEmail</returns>
    Public Shared Function DaListaAnexosEmailEnviado(pksEmailEnviado As List(Of Integer)) As List(Of DTOAnexoEmail)
        If pksEmailEnviado Is Nothing OrElse Not pksEmailEnviado.Any() Then
            Return New List(Of DTOAnexoEmail)
        End If

        ' An empty list returns early, so an empty IN () is never sent.
        Dim sqlAnexos As String = GetQueryBaseListaAnexos() & "WHERE FK_EmailEnviado IN ({0});"
        sqlAnexos = String.Format(sqlAnexos, pksEmailEnviado.ToCsv())

        Return ImagensDataConnection.DBFactory.SqlList(Of DTOAnexoEmail)(sqlAnexos)
    End Function

    Public Shared Function DaListaAnexosEmailEnviado(pkEmailEnviado As Integer) As List(Of DTOAnexoEmail)
        Dim sqlAnexos As String = GetQueryBaseListaAnexos() & "WHERE FK_EmailEnviado = @pIdEmail;"
        Return ImagensDataConnection.DBFactory.SqlList(Of DTOAnexoEmail)(sqlAnexos, New With {.pIdEmail = pkEmailEnviado})
    End Function


    Public Shared Function DaNomesAnexosEmailEnviado(pkEmailEnviado As Integer) As List(Of String)
        Dim nomes As List(Of String)
        Using db = ImagensDataConnection.DBFactory.OpenDbConnection()
            ' Reads only NomeAnexo from every link row of the email, whether it is old-style or
            ' new-style.
            Dim q = db.CreateExpression(Of EmailEnviadoAnexoPorEmail) _
                .Select(Function(x) x.NomeAnexo) _
                .Where(Function(x) x.FK_EmailEnviado = pkEmailEnviado) _
                .ToSelectStatement()
            nomes = db.SqlList(Of String)(q)
        End Using
        Return nomes
    End Function

#End Region

#Region " GravarAnexos "

    ''' <summary>
    ''' Returns the SHA-1 of the bytes as lowercase hex, two characters per byte, so 40 characters
    ''' for the 20-byte digest.
    ''' </summary>
    Private Shared Function GetHashFromFile(file As Byte()) As String
        Using alg As New System.Security.Cryptography.SHA1Managed
            Dim hashClient As Byte() = alg.ComputeHash(file)
            Dim sb As New System.Text.StringBuilder()
            For i As Integer = 0 To hashClient.Length - 1
                sb.Append(hashClient(i).ToString("x2"))
            Next i
            Return sb.ToString
        End Using
    End Function

    Public Shared Sub GravarAnexos(idEmailEnviado As Integer, anexos As List(Of DTOAnexoEmail), userAndIp As String)
        ' Wraps the id in a one-item list and uses the multi-email path.
        GravarAnexosVariosEmails(New List(Of Integer) From {idEmailEnviado}, anexos, userAndIp)
    End Sub

    Public Shared Sub GravarAnexosVariosEmails(idsEmails As List(Of Integer), anexos As List(Of DTOAnexoEmail), userAndIp As String)
        Using db = ImagensDataConnection.DBFactory.OpenDbConnection()
            For Each anexo In anexos
                ' Attachments with no content are skipped entirely, so no file and no link row are
                ' created for them.
                If anexo.Ficheiro_Anexo Is Nothing OrElse anexo.Ficheiro_Anexo.Length = 0 Then Continue For

                For Each idEmail In idsEmails
                    ' SaveFile runs inside the email loop, so each email gets its own stored copy.
                    ' Example: 3 emails and 2 attachments give 6 files and 6 link rows.
                    Dim fileId As Integer = FileManagerService.SaveFile(anexo.Nome_Anexo, anexo.Ficheiro_Anexo)
                    Dim row As New EmailEnviadoAnexoPorEmail
                    row.FK_EmailEnviado = idEmail
                    row.FK_EmailEnviadoAnexo = 0 '- Anexo antigo antes de file manager service
                    row.NomeAnexo = anexo.Nome_Anexo
                    ' A positive FK_FileRelation is what GetAnexo and the totals queries use to
                    ' treat the row as new-style.
                    row.FK_FileRelation = fileId
                    db.Insert(Of EmailEnviadoAnexoPorEmail)(row)
                Next

            Next
        End Using

    End Sub

#End Region

#Region " ApagarAnexos "

    Public Shared Sub ApagarAnexos(idEmail As Integer)
        ApagarAnexos(New List(Of Integer) From {idEmail})
    End Sub

#End Region

#Region " GetAnexo "

    Public Shared Function GetAnexo(idAnexoPorEmail As Integer) As Byte()
        Using db = ImagensDataConnection.DBFactory.OpenDbConnection
            ' Looks up the link row by its own id, not by the email id. A missing row returns
            ' Nothing.
            Dim row = db.FirstOrDefault(Of EmailEnviadoAnexoPorEmail)(Function(x) x.Id = idAnexoPorEmail)
            If row Is Nothing Then
                Return Nothing
            Else
                ' FK_FileRelation is nullable, so both HasValue and a value > 0 are needed to
                ' treat the row as new-style.
                If row.FK_FileRelation.HasValue AndAlso row.FK_FileRelation.Value > 0 Then
                    Return FileManagerService.GetFile(row.FK_FileRelation.Value)
                Else
                    ' Old-style rows are migrated as a side effect of reading them.
                    Return GetAnexoFromOldAndMigrate(row, db)
                End If
            End If
        End Using
    End Function

    Private Shared Function GetAnexoFromOldAndMigrate(row As EmailEnviadoAnexoPorEmail, db As IDbConnection) As Byte()
        ' A row with neither a file nor a blob reference has no content, so Nothing is returned.
        If row.FK_EmailEnviadoAnexo = 0 Then Return Nothing

        Dim anexo = db.FirstOrDefault(Of EmailEnviadoAnexo)(Function(x) x.Id = row.FK_EmailEnviadoAnexo)
        ' A missing or empty blob returns Nothing and leaves every row unchanged.
        If anexo Is Nothing OrElse anexo.FicheiroAnexo Is Nothing OrElse anexo.FicheiroAnexo.Length = 0 Then Return Nothing

        Dim file = anexo.FicheiroAnexo
        ' The blob id is kept in a local because the loop below clears FK_EmailEnviadoAnexo on the
        ' rows, and the later delete still needs it.
        Dim fkAnexos = row.FK_EmailEnviadoAnexo
        ' Every link row sharing the blob is migrated together, not only the requested one. This
        ' is what lets the blob be deleted afterwards.
        Dim rows = db.Select(Of EmailEnviadoAnexoPorEmail)(Function(x) x.FK_EmailEnviadoAnexo = fkAnexos)
        For Each r In rows
            ' Each row gets its own stored file under its own name. Example: a blob shared by 3
            ' rows gives 3 SaveFile calls, 3 updates and 1 delete.
            Dim fileId = FileManagerService.SaveFile(r.NomeAnexo, file)
            r.FK_FileRelation = fileId
            r.FK_EmailEnviadoAnexo = 0
            db.Update(Of EmailEnviadoAnexoPorEmail)(r)
        Next
        ' The blob is deleted only after all rows point to files. Deleting it earlier would leave
        ' rows with no content.
        db.DeleteById(Of EmailEnviadoAnexo)(fkAnexos)
        Return file
    End Function

#End Region

#Region " ApagarEmail "

    Public Shared Sub ApagarEmail(pkEmailEnviado As Integer, pkUtilizador As Integer, tipoUtilizador As String, ip As String)
        ' The names must be read before ApagarAnexos runs, because that call removes the rows they
        ' come from.
        Dim nomesAnexos = DaNomesAnexosEmailEnviado(pkEmailEnviado)
        Dim anexos As String = String.Join(" | ", nomesAnexos)

        ' Loads the email by its key so its columns can be copied into the deletion record.
        Dim enviado As New EmailEnviado(pkEmailEnviado)
        Dim apagado As New EmailApagado
        apagado.Fk_EmailEnviado = pkEmailEnviado
        apagado.Programa = enviado.Programa
        apagado.Fk_Turma = enviado.Fk_Turma
        apagado.Fk_Professor = enviado.Fk_Professor
        apagado.NIFProfessor = enviado.NIFProfessor
        apagado.DataEnvio = enviado.DataEnvio
        apagado.EmailDe = enviado.EmailDe
        apagado.EmailPara = enviado.EmailPara
        apagado.Assunto = enviado.Assunto
        apagado.TextoEmail = enviado.TextoEmail
        apagado.NomeDestinatario = enviado.NomeDestinatario
        apagado.EnvioComSucesso = enviado.EnvioComSucesso
        ' Names are joined with " | " and cut to 255 characters. Left keeps shorter strings whole.
        apagado.Anexos = Left(anexos, 255)
        apagado.Fk_Utilizador = enviado.Fk_Utilizador
        apagado.TipoUtilizador = enviado.TipoUtilizador
        apagado.EnderecoIP = enviado.EnderecoIP

        apagado.Fk_UtilizadorApagou = pkUtilizador
        apagado.TipoUtilizadorApagou = tipoUtilizador
        apagado.EnderecoIPApagou = ip
        ' The audit copy is saved before anything is deleted, then the attachments are removed,
        ' then the email itself.
        apagado.Save()
        ApagarAnexos(pkEmailEnviado)
        EmailEnviado.Delete(pkEmailEnviado)
    End Sub

    Public Shared Function ApagarEmails(pksEmailEnviado As IEnumerable(Of Integer), pkUtilizador As Integer, tipoUtilizador As String, ip As String) As Integer
        ' Returns 0 at once for an empty sequence.
        If Not pksEmailEnviado.HasItems Then Return 0

        Dim util As New UtilService
        Dim list As List(Of Integer) = pksEmailEnviado.ToList
        Dim apagados As New EmailApagadoCollection

        ' Works in batches of 2000 ids so each IN list stays bounded. Each batch is read from
        ' EmailEnviado and gets its own attachment list.
        For Each subBatchIds In util.GetSplittedList(Of Integer)(list, 2000)
            Dim dt = DB.Select( _
                EmailEnviado.Columns.Pk_EmailEnviado, _
                EmailEnviado.Columns.Programa, _
                EmailEnviado.Columns.Fk_Turma, _
                EmailEnviado.Columns.Fk_Professor, _
                EmailEnviado.Columns.NIFProfessor, _
                EmailEnviado.Columns.DataEnvio, _
                EmailEnviado.Columns.EmailDe, _
                EmailEnviado.Columns.EmailPara, _
                EmailEnviado.Columns.Assunto, _
                EmailEnviado.Columns.TextoEmail, _
                EmailEnviado.Columns.NomeDestinatario, _
                EmailEnviado.Columns.EnvioComSucesso, _
                EmailEnviado.Columns.Fk_Utilizador, _
                EmailEnviado.Columns.TipoUtilizador, _
                EmailEnviado.Columns.EnderecoIP _
                ).From(EmailEnviado.Schema) _
                 .Where(EmailEnviado.Columns.Pk_EmailEnviado).In(subBatchIds) _
                 .ExecuteDataSet.Tables(0)

            Dim anexos As List(Of DTOAnexoEmail) = DaListaAnexosEmailEnviado(subBatchIds)
            ' Groups attachment names by email and joins them with "|", with no spaces. Example:
            ' email 5 with a.pdf and b.doc maps to "a.pdf|b.doc".
            Dim anexosNomes = anexos.Select(Function(r) New With {.fkEmail = r.FK_EmailEnviado, .nomeAnexo = r.Nome_Anexo}) _
                                .GroupBy(Function(a) a.fkEmail, Function(a) a.nomeAnexo, Function(fkEmail, a) New With {.fkEmail = fkEmail, .gAnexos = a}) _
                                .Select(Function(a) New With {.fkEmail = a.fkEmail, .nomeAnexos = String.Join("|", a.gAnexos)}) _
                                .ToDictionary(Function(k) k.fkEmail, Function(v) v.nomeAnexos)

            For Each row As DataRow In dt.Rows
                Dim email As New EmailApagado()
                ' Null columns fall back to the defaults given. Missing dates become 1 January
                ' 1900.
                email.Fk_EmailEnviado = DataRows.Try(row, EmailEnviado.Columns.Pk_EmailEnviado, 0)
                email.Programa = DataRows.Try(row, EmailEnviado.Columns.Programa, "")
                email.Fk_Turma = DataRows.Try(row, EmailEnviado.Columns.Fk_Turma, 0)
                email.Fk_Professor = DataRows.Try(row, EmailEnviado.Columns.Fk_Professor, 0)
                email.NIFProfessor = DataRows.Try(row, EmailEnviado.Columns.NIFProfessor, 0)
                email.DataEnvio = DataRows.Try(row, EmailEnviado.Columns.DataEnvio, New Date(1900, 1, 1))
                email.EmailDe = DataRows.Try(row, EmailEnviado.Columns.EmailDe, "")
                email.EmailPara = DataRows.Try(row, EmailEnviado.Columns.EmailPara, "")
                email.Assunto = DataRows.Try(row, EmailEnviado.Columns.Assunto, "")
                email.TextoEmail = DataRows.Try(row, EmailEnviado.Columns.TextoEmail, "")
                email.NomeDestinatario = DataRows.Try(row, EmailEnviado.Columns.NomeDestinatario, "")
                ' A null EnvioComSucesso defaults to True here, unlike the False used in
                ' ConverteDTParaDTOEmailEnviado.
                email.EnvioComSucesso = DataRows.Try(row, EmailEnviado.Columns.EnvioComSucesso, True)
                ' Emails with no attachments are absent from the dictionary, so Dictionaries.Try
                ' yields "". The text is cut to the column's MaxLength.
                email.Anexos = Left(Dictionaries.Try(anexosNomes, email.Fk_EmailEnviado, ""), EmailApagado.AnexosColumn.MaxLength)
                email.Fk_Utilizador = DataRows.Try(row, EmailEnviado.Columns.Fk_Utilizador, 0)
                email.TipoUtilizador = DataRows.Try(row, EmailEnviado.Columns.TipoUtilizador, "")
                email.EnderecoIP = DataRows.Try(row, EmailEnviado.Columns.EnderecoIP, "")
                email.Fk_UtilizadorApagou = pkUtilizador
                email.TipoUtilizadorApagou = tipoUtilizador
                email.EnderecoIPApagou = ip
                apagados.Add(email)
            Next
        Next
        ' All audit rows from all batches are saved in one call, before the first deletion.
        apagados.BatchSave()

        Dim deleted As Integer = 0
        ' A second batched pass deletes attachments before their emails, in the same order
        ' ApagarEmail uses.
        For Each batch In util.GetSplittedList(Of Integer)(list, 2000)
            ApagarAnexos(batch)
            ' Adds the number of rows the delete reports, so ids with no matching email add
            ' nothing.
            deleted += DB.Delete _
                         .From(EmailEnviado.Schema) _
                         .Where(EmailEnviado.Pk_EmailEnviadoColumn).In(batch) _
                         .Execute
        Next

        ' The result counts emails actually deleted, which may be fewer than the ids passed.
        Return deleted
    End Function

#End Region

    ''' <summary>
    ''' Stores the email with the current time, then stores its attachments against the new key. The
    ''' key is returned.
    ''' </summary>
    Public Shared Function GravaEmailEnviado(email As DTOEmailEnviado, pkUtilizador As Integer, tipoUtilizador As String, ip As String, user As String) As Integer
        Dim e As New EmailEnviado
        e.Programa = email.Tipo_Programa
        e.Fk_Turma = email.FK_Turma
        e.Fk_Professor = email.FK_Professor
        e.NIFProfessor = email.NIF_Professor
        ' DataEnvio is taken from the server clock, not from the DTO.
        e.DataEnvio = Now
        e.EmailDe = email.Email_De
        e.EmailPara = email.Email_Para
        e.Assunto = email.Assunto_Email
        e.TextoEmail = email.Texto_Email
        e.NomeDestinatario = email.Nome_Destinatario
        e.EnvioComSucesso = email.Envio_Sucesso
        e.Fk_Utilizador = pkUtilizador
        e.TipoUtilizador = tipoUtilizador
        e.EnderecoIP = ip
        e.ErroEnvio = email._ErroEnvio
        e.Fk_Matricula = email.FK_Matricula
        ' The same audit string built here is passed to both Save and GravarAnexos.
        Dim u As String = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)
        e.Save(u)
        ' Uses the Pk_EmailEnviado read after Save, so the attachments must be written after the
        ' email row exists.
        GravarAnexos(e.Pk_EmailEnviado, email.Anexos_Email, u)
        Return e.Pk_EmailEnviado
    End Function

    ''' <summary>
    ''' Builds a two-line summary of emails sent for one program in one school year: emails,
    ''' senders, distinct recipients, attachments and total KB.
    ''' </summary>
    Public Shared Function GetDetalhesComunicacoes(TipoPrograma As String, AnoLectivo As Integer) As String
        ' A blank program or a year of 0 or below returns "".
        If String.IsNullOrWhiteSpace(TipoPrograma) OrElse Not AnoLectivo > 0 Then Return ""
        Dim util As New UtilService

        ' Placeholders {0} to {6} are filled in the same order by the String.Format at the end.
        Dim s As String = String.Join(Environment.NewLine, _
                "Foram enviados {0} emails através do programa {1} no ano letivo de {2}.", _
                "Esses emails foram enviados por {3} professores para um total de {4} destinatários diferentes, contendo {5} anexos com um tamanho total de {6} KB.")
        ' Selects only the key, professor and recipient columns, filtered by program and by the
        ' school-year date range.
        Dim sql As String = _
            DB.Select( _
                EmailEnviado.Columns.Pk_EmailEnviado, _
                EmailEnviado.Columns.Fk_Professor, _
                EmailEnviado.Columns.EmailPara _
                ).From(EmailEnviado.Schema).BuildSqlStatement _
                & "WHERE " & String.Join(" AND ", _
                    EmailEnviado.Columns.Programa & " = @pPrograma" _
                    , util.SQLIsBetweenParam(EmailEnviado.Columns.DataEnvio, "DaDataMinima", "DaDataMaxima")
                    )
        ' The upper bound is one day past the last day of the year, truncated to midnight, so
        ' emails sent at any time on that last day are still counted.
        Dim dt = Q([Shared].BdItem.LETIVO, sql _
                   , New SqlClient.SqlParameter("pPrograma", TipoPrograma) _
                   , New SqlClient.SqlParameter() _
                    {
                        New SqlClient.SqlParameter("DaDataMinima", AnoLetivoService.DaDataMinima(AnoLectivo).Date),
                        New SqlClient.SqlParameter("DaDataMaxima", AnoLetivoService.DaDataMaxima(AnoLectivo).AddDays(1).Date)
                    } _
                  )
        Dim list = (From r As DataRow In dt.Rows Select New With {.PK = DataRows.Try(r, EmailEnviado.Columns.Pk_EmailEnviado, 0), .fkProfessor = DataRows.Try(r, EmailEnviado.Columns.Fk_Professor, 0), .emailPara = DataRows.Try(r, EmailEnviado.Columns.EmailPara, "")}).ToList

        Dim lstIdsEmail As New List(Of Integer)
        Dim lstProfessores As New HashSet(Of Integer)
        Dim lstEmailsPara As New HashSet(Of String)
        Dim nEmails As Integer = 0
        Dim nProfessores As Integer = 0
        Dim nEmailsDest As Integer = 0
        ' The key list keeps every row. The HashSets count distinct professors and distinct
        ' recipient strings. String matching there is case-sensitive, so differently cased
        ' addresses count separately.
        For Each r In list
            lstIdsEmail.Add(r.PK)
            lstProfessores.Add(r.fkProfessor)
            lstEmailsPara.Add(r.emailPara)
        Next
        nEmails = lstIdsEmail.Count
        nProfessores = lstProfessores.Count
        nEmailsDest = lstEmailsPara.Count
        Dim nAnexos As Integer = 0
        Dim tamanhoAnexos As Double = 0
        ' Attachment totals are summed across 2000-id batches, each answered by
        ' GetTotalAnexosETamanho.
        For Each item In util.GetSplittedList(Of Integer)(lstIdsEmail, 2000)
            Dim totais = GetTotalAnexosETamanho(item)
            nAnexos += totais.Item1
            tamanhoAnexos += totais.Item2
        Next

        ' The program name has hyphens turned into spaces and is title-cased. Example: "foo-bar"
        ' becomes "Foo Bar".
        Return String.Format(s, nEmails, _
                             System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(TipoPrograma.Replace("-", " ").ToLower), _
                             AnoLectivo.ToStringAnoLectivo(True, 0), _
                             nProfessores, _
                             nEmailsDest, _
                             nAnexos, _
                             tamanhoAnexos)
    End Function

    ''' <summary>
    ''' Deletes every email of a program in a school year, with their attachments, and returns how
    ''' many keys were found. Unlike ApagarEmails, it writes no EmailApagado rows.
    ''' </summary>
    Public Shared Function AuxilioApagarEmails(TipoPrograma As String, AnoLectivo As Integer, pkUtilizador As Integer, tipoUtilizador As String, ip As String) As Integer
        ' A blank program or a year of 0 or below deletes nothing and returns 0.
        If String.IsNullOrWhiteSpace(TipoPrograma) OrElse Not AnoLectivo > 0 Then Return 0

        Dim util As New UtilService
        Dim sqlEmailsEnviados As String = _
            DB.Select(EmailEnviado.Columns.Pk_EmailEnviado).From(EmailEnviado.Schema).BuildSqlStatement _
            & "WHERE " & String.Join(" AND ", _
                    EmailEnviado.Columns.Programa & " = @pPrograma" _
                    , util.SQLIsBetween(EmailEnviado.Columns.DataEnvio, AnoLetivoService.DaDataMinima(AnoLectivo), AnoLetivoService.DaDataMaxima(AnoLectivo).AddDays(1)) _
                  )
        ' Keys are made distinct before batching, so each email is deleted at most once.
        Dim pksEmails As List(Of Integer) = Q([Shared].BdItem.LETIVO, sqlEmailsEnviados, Parameter("pPrograma", TipoPrograma)).Distinct(Of Integer)(EmailEnviado.Columns.Pk_EmailEnviado)
        If Not pksEmails.HasItems Then Return 0

        ' In each batch of 2000, attachments are removed before their emails.
        For Each batch In util.GetSplittedList(Of Integer)(pksEmails, 2000)
            ApagarAnexos(batch)
            sqlEmailsEnviados = "DELETE FROM " & Tables.EmailEnviado & " WHERE " & EmailEnviado.Columns.Pk_EmailEnviado & " IN " & UtilService.BuildIN(batch, "")
            X([Shared].BdItem.LETIVO, sqlEmailsEnviados, EmptyParam)
        Next

        ' Returns the number of keys selected, not the number of rows the deletes reported.
        Return pksEmails.Count
    End Function

#Region " DaEmailsEnviados "

    ''' <summary>
    ''' Passing 0 as the year means the year filter is not added.
    ''' </summary>
    Public Shared Function DaEmailsEnviados(IDProfessor As Integer, TipoPrograma As String) As List(Of DTOEmailEnviado)
        Return DaEmailsEnviados(IDProfessor, TipoPrograma, 0)
    End Function

    ''' <summary>
    ''' Returns a professor's sent emails for a program, optionally limited to one school year. Each
    ''' DTO comes back with an empty attachment list.
    ''' </summary>
    Public Shared Function DaEmailsEnviados(IDProfessor As Integer, TipoPrograma As String, AnoLectivo As Integer) As List(Of DTOEmailEnviado)
        Dim l As New List(Of DTOEmailEnviado)
        Dim util As New UtilService
        Dim sqlEmails As String = _
            DB.Select(EmailEnviado.Columns.Pk_EmailEnviado, _
                      EmailEnviado.Columns.Fk_Turma, _
                      EmailEnviado.Columns.Fk_Professor, _
                      EmailEnviado.Columns.NIFProfessor, _
                      EmailEnviado.Columns.DataEnvio, _
                      EmailEnviado.Columns.EmailDe, _
                      EmailEnviado.Columns.EmailPara, _
                      EmailEnviado.Columns.Assunto, _
                      EmailEnviado.Columns.TextoEmail, _
                      EmailEnviado.Columns.NomeDestinatario, _
                      EmailEnviado.Columns.EnvioComSucesso, _
                      EmailEnviado.Columns.ErroEnvio, _
                      EmailEnviado.Columns.Programa, _
                      EmailEnviado.Columns.Fk_Matricula).From(EmailEnviado.Schema).BuildSqlStatement _
            & "WHERE " & String.Join(" AND ", EmailEnviado.Columns.Fk_Professor & " = " & IDProfessor _
                                                  , EmailEnviado.Columns.Programa & " = @pPrograma")
        ' The year filter is appended only for a positive year. Its upper bound is the year's last
        ' date itself, with no extra day added.
        If AnoLectivo > 0 Then sqlEmails &= " AND " & util.SQLIsBetween(EmailEnviado.Columns.DataEnvio, AnoLetivoService.DaDataMinima(AnoLectivo), AnoLetivoService.DaDataMaxima(AnoLectivo))

        l = ConverteDTParaDTOEmailEnviado(Q([Shared].BdItem.LETIVO, sqlEmails _
                                               , New SqlClient.SqlParameter("pPrograma", TipoPrograma)
                                           ))

        Return l
    End Function

#End Region

    ''' <summary>
    ''' Returns DTOs for the given keys. Zero keys and duplicates are ignored.
    ''' </summary>
    Public Shared Function DaEmailsEnviadosPelosPKs(idsEmailsEnviados As IEnumerable(Of Integer)) As List(Of DTOEmailEnviado)
        ' Returns an empty list when there is no non-zero id.
        If Not idsEmailsEnviados.HasItems(Function(x) x <> 0) Then Return New List(Of DTOEmailEnviado)
        Dim util As New UtilService
        Dim lista = idsEmailsEnviados.Where(Function(id) id <> 0).Select(Function(id) id).Distinct.ToList

        Dim result As New List(Of DTOEmailEnviado)
        ' Each batch of 2000 is queried separately and the results are appended in batch order.
        ' The query has no ORDER BY, so the input order is not kept.
        For Each subBatchIds In util.GetSplittedList(Of Integer)(lista, 2000)
            Dim dt = DB.Select( _
                                EmailEnviado.Columns.Pk_EmailEnviado, _
                                EmailEnviado.Columns.Fk_Turma, _
                                EmailEnviado.Columns.Fk_Professor, _
                                EmailEnviado.Columns.NIFProfessor, _
                                EmailEnviado.Columns.DataEnvio, _
                                EmailEnviado.Columns.EmailDe, _
                                EmailEnviado.Columns.EmailPara, _
                                EmailEnviado.Columns.Assunto, _
                                EmailEnviado.Columns.TextoEmail, _
                                EmailEnviado.Columns.NomeDestinatario, _
                                EmailEnviado.Columns.EnvioComSucesso, _
                                EmailEnviado.Columns.ErroEnvio, _
                                EmailEnviado.Columns.Programa, _
                                EmailEnviado.Columns.Fk_Matricula _
                                ).From(EmailEnviado.Schema) _
                                .Where(EmailEnviado.Columns.Pk_EmailEnviado).In(subBatchIds) _
                             .ExecuteDataSet.Tables(0)
            result.AddRange(ConverteDTParaDTOEmailEnviado(dt))
        Next

        Return result
    End Function

#Region " MigrateAnexosToNewStructure "

    ''' <summary>
    ''' The property names match the Id and FileSize aliases of the migration query, so SqlList can
    ''' fill them.
    ''' </summary>
    Private Class IdWithSize
        Public Property Id As Integer
        Public Property FileSize As Long
    End Class

    ''' <summary>
    ''' Starts the migration on a separate task and returns at once. The caller neither waits for it
    ''' nor sees its exceptions.
    ''' </summary>
    Public Shared Sub MigrateAnexosToNewStructureAsync()
        Dim tarefa = New Task(Sub() MigrateAnexosToNewStructure())
        tarefa.Start()
    End Sub

    ''' <summary>
    ''' Migrates one batch of old blobs per call. Each migrated blob stops matching the query, so
    ''' repeated calls move on to the next ones.
    ''' </summary>
    Private Shared Sub MigrateAnexosToNewStructure()
        'Size = 50Mb
        Dim maxTotalSize As Long = 50 * 1024 * 1024
        ' Returns one row per still-linked old blob, with its lowest link id and its size, oldest
        ' first, up to 2000 rows.
        Dim sql = "SELECT TOP 2000 MIN(b.Pk_EmailEnviadoAnexoPorEmail) Id, ISNULL(MAX(DATALENGTH(a.FicheiroAnexo)), 0) FileSize FROM EmailEnviadoAnexoPorEmail b JOIN EmailEnviadoAnexosComuns a ON a.PK_EmailEnviadoAnexo = b.FK_EmailEnviadoAnexo WHERE b.FK_EmailEnviadoAnexo > 0 AND (b.FK_FileRelation IS NULL OR b.FK_FileRelation = 0) GROUP BY b.FK_EmailEnviadoAnexo ORDER BY MIN(b.Pk_EmailEnviadoAnexoPorEmail) ASC;"
        Dim lst = ImagensDataConnection.DBFactory.SqlList(Of IdWithSize)(sql)
        Dim ids As New List(Of Integer)
        Dim size As Long = 0
        For Each item In lst
            ' Adds blobs until the running total would pass 50 MB. The first blob is always taken,
            ' even if it is larger on its own. Example: 30, 15 and 10 MB take the first two, since
            ' 45 + 10 > 50.
            If size + item.FileSize > maxTotalSize AndAlso ids.Any() Then Exit For
            ids.Add(item.Id)
            size += item.FileSize
        Next
        Using db = ImagensDataConnection.DBFactory.OpenDbConnection
            For Each id In ids
                ' The row is read again because it may have been migrated or removed since the
                ' list was built. Missing rows are skipped.
                Dim row = db.FirstOrDefault(Of EmailEnviadoAnexoPorEmail)(Function(x) x.Id = id)
                If row Is Nothing Then
                    Continue For
                Else
                    ' Migrating one link row moves every row that shares the blob.
                    GetAnexoFromOldAndMigrate(row, db)
                End If
            Next
        End Using
    End Sub

#End Region

    ''' <summary>
    ''' Turns each DataTable row into a DTOEmailEnviado. Null columns become the defaults shown and
    ''' the attachment list is always empty. The arguments must follow the constructor's order,
    ''' which differs from the column order in the SELECTs.
    ''' </summary>
    Private Shared Function ConverteDTParaDTOEmailEnviado(dt As DataTable) As List(Of DTOEmailEnviado)
        Dim l As New List(Of DTOEmailEnviado)
        For Each row As DataRow In dt.Rows
            l.Add(New DTOEmailEnviado( _
                    DataRows.Try(row, EmailEnviado.Columns.Pk_EmailEnviado, 0), _
                    DataRows.Try(row, EmailEnviado.Columns.Programa, ""), _
                    DataRows.Try(row, EmailEnviado.Columns.Fk_Turma, 0), _
                    DataRows.Try(row, EmailEnviado.Columns.Fk_Professor, 0), _
                    DataRows.Try(row, EmailEnviado.Columns.NIFProfessor, 0), _
                    DataRows.Try(row, EmailEnviado.Columns.DataEnvio, New Date(1900, 1, 1)), _
                    DataRows.Try(row, EmailEnviado.Columns.EmailDe, ""), _
                    DataRows.Try(row, EmailEnviado.Columns.EmailPara, ""), _
                    DataRows.Try(row, EmailEnviado.Columns.Assunto, ""), _
                    DataRows.Try(row, EmailEnviado.Columns.TextoEmail, ""), _
                    DataRows.Try(row, EmailEnviado.Columns.NomeDestinatario, ""), _
                    DataRows.Try(row, EmailEnviado.Columns.EnvioComSucesso, False), _
                    DataRows.Try(row, EmailEnviado.Columns.ErroEnvio, ""), _
                    New List(Of DTOAnexoEmail), _
                    DataRows.Try(row, EmailEnviado.Columns.Fk_Matricula, 0)))
        Next
        Return l
    End Function



End Class
End Namespace
