' Sends SMS messages through whichever provider is currently active and records each attempt in
' the SMSEnviado table. It also reads those records back for a professor, for a date range, for a
' lesson summary, or by primary key. The long EnviaSMS overload calls the line-packing overload,
' which calls the single-message overload. It then builds a DTOSMSEnviado and persists it with
' GravaSMSEnviado. SaveSumarioSMSEnviado links a saved SMS to a summary, and
' GetSMSsEnviadosSumarios and CheckTemSMSEnviados_Sumarios read that link back.
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports InovarDal
Imports Ident = InovarDal.DALIDENT
Imports DALPROF = BriteRix.DAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace SMSs

Public Class SMSService

    ''' <summary>
    ''' Packs the lines into as few messages as possible, each starting with the header, and flushes
    ''' a message when the next line would push it past 160 characters. For example, a 20-char
    ''' header with lines of 100, 50 and 30 gives 120, then 170 &gt; 160 flushes the 120, then
    ''' 20+50+30 = 100 is sent as the last message. Sending stops at the first failure and returns
    ''' it, so messages already sent stay sent.
    ''' </summary>
    Public Function EnviaSMS(ByVal destinatario As String,
                             ByVal cabecalho As String,
                             ByVal linhas As List(Of String)) As RequestResult

        Dim sms = cabecalho

        ' With no lines the header is sent on its own and the loop below does nothing.
        If linhas.Count = 0 Then
            Dim result As RequestResult = EnviaSMS(destinatario, sms)
            If Not result.Success Then Return result
        End If

        For i As Int32 = 0 To linhas.Count - 1
            ' The second test stops a flush while the buffer still holds only the header. A line
            ' too long to fit even after a bare header is therefore appended anyway, and that
            ' message exceeds 160 characters.
            If sms.Length + linhas(i).Length > 160 AndAlso sms.Length > cabecalho.Length Then
                Dim result As RequestResult = EnviaSMS(destinatario, sms)
                If Not result.Success Then Return result

                sms = cabecalho
            End If

            sms += linhas(i)

            ' The last line never triggers the overflow flush by itself, so the remaining buffer
            ' is sent here.
            If i = linhas.Count - 1 Then
                Dim result As RequestResult = EnviaSMS(destinatario, sms)
                If Not result.Success Then Return result
            End If
        Next

        Return RequestResult.SuccessReport()
    End Function

    Public Function EnviaSMS(ByVal destinatario As String,
                             ByVal sms As String) As RequestResult

        ' The provider is looked up on every call, so a provider change takes effect on the next
        ' message.
        Dim service = TalroZo.Sms.Factory.GetActiveProvider()

        If service Is Nothing Then
            Return RequestResult.FailureReport("Não é possivel enviar SMS's pois não tem um fornecedor do serviço ativo!")
        End If

        Try
            Dim name = service.ServiceName
            Dim result As Boolean = service.Send(destinatario, sms)

            ' A False from Send becomes a failure naming the number, while an exception becomes a
            ' failure carrying the exception text. Neither case writes to RequestLog.
            If Not result Then
                Return RequestResult.FailureReport("Não foi possivel enviar a mensagem para o numero {0}.".FormatWith(destinatario))
            End If

            ' Only successful sends are logged, as provider name, number and text on separate
            ' lines.
            RequestLog.Log("SMS", String.Join(vbCrLf, {name, destinatario, sms}))

            Return RequestResult.SuccessReport()
        Catch ex As Exception
            Return RequestResult.FailureReport(ex.Message)
        End Try

    End Function


    'Enviar SMS e gravar log do envio
    Public Function EnviaSMS(ByVal TipoPrograma As String, ByVal IDAluno As Integer, ByVal NomeAluno As String, ByVal IDEncEdu As Integer, ByVal IDTurma As Integer, ByVal nifProfessor As Integer, ByVal FKProfessor As Integer, ByVal TelemovelDestinatario As String, ByVal nomeDestinatario As String, ByVal cabecalho As String, ByVal items As List(Of String), ByVal IDUtilizador As Integer, ByVal NomeTipoUtilizador As String, ByVal EnderecoIP As String) As System.Tuple(Of Boolean, Integer, String)
        ' The provider is fetched here only to record its account name. When none is active, the
        ' name stays empty and the send below fails with the no-provider message.
        Dim provider = TalroZo.Sms.Factory.GetActiveProvider()
        ' The send happens before anything is stored, and the record is saved whether it succeeded
        ' or not.
        Dim resultSMS As RequestResult = EnviaSMS(TelemovelDestinatario, cabecalho, items)
        Dim ErrosEnvio = ""
        Dim accountName As String = ""
        If (provider IsNot Nothing) Then
            accountName = provider.ServiceName
        End If

        ' The stored text joins header and items with spaces, while the sent messages concatenate
        ' lines directly and may be split. GravaSMSEnviado stamps DataEnvio with the current time
        ' itself, so the date passed here does not reach the row.
        Dim dtoSms = New DTOSMSEnviado(0, TipoPrograma, IDTurma, IDAluno, NomeAluno, IDEncEdu, FKProfessor, nifProfessor, Date.Now.Date, TelemovelDestinatario, cabecalho & String.Join(" ", items), nomeDestinatario, resultSMS.Success, accountName)
        Dim idSMSEnviado As Integer = GravaSMSEnviado(dtoSms, IDUtilizador, NomeTipoUtilizador, EnderecoIP)

        If resultSMS.Success = False Then
            ErrosEnvio = resultSMS.Details
        End If

        ' The tuple holds success, the new SMSEnviado primary key and the failure details, which
        ' stay empty on success.
        Return System.Tuple.Create(resultSMS.Success, idSMSEnviado, ErrosEnvio)
    End Function


    ''' <summary>
    ''' A zero professor or blank program returns an empty list without querying. The inner join on
    ''' the student drops SMS rows whose Fk_Aluno matches no student. Results come back newest
    ''' first.
    ''' </summary>
    Public Function DaSMSsEnviados(ByVal IDProfessor As Integer, ByVal TipoPrograma As String) As List(Of DTOSMSEnviado)
        If (IDProfessor = 0) OrElse (String.IsNullOrWhiteSpace(TipoPrograma)) Then
            Return New List(Of DTOSMSEnviado)
        Else
            Dim dt As DataTable = DALIDENT.DB.Select(
            DALIDENT.SMSEnviado.Columns.Pk_SMSEnviado,
            DALIDENT.SMSEnviado.Columns.Fk_Turma,
            DALIDENT.SMSEnviado.Columns.Fk_Aluno,
            DALIDENT.SMSEnviado.Columns.Fk_EncarregadoEducacao,
            DALIDENT.SMSEnviado.Columns.Fk_ProfessorEnviou,
            DALIDENT.SMSEnviado.Columns.NIFProfessorEnviou,
            DALIDENT.SMSEnviado.Columns.DataEnvio,
            DALIDENT.SMSEnviado.Columns.NumeroEnvio,
            DALIDENT.SMSEnviado.Columns.Mensagem,
            DALIDENT.SMSEnviado.Columns.NomeDestinatario,
            DALIDENT.SMSEnviado.Columns.EnvioComSucesso,
            DALIDENT.SMSEnviado.Columns.ContaDeEnvio,
            DALIDENT.IdentAluno.Columns.Nome,
            DALIDENT.EmailEnviado.Columns.Programa
            ).From(DALIDENT.SMSEnviado.Schema) _
             .InnerJoin(DALIDENT.IdentAluno.Pk_IdentAlunoColumn, DALIDENT.SMSEnviado.Fk_AlunoColumn) _
             .Where(DALIDENT.SMSEnviado.Columns.Fk_ProfessorEnviou).IsEqualTo(IDProfessor) _
             .And(DALIDENT.EmailEnviado.Columns.Programa).IsEqualTo(TipoPrograma) _
             .OrderDesc(DALIDENT.SMSEnviado.Columns.DataEnvio) _
             .ExecuteDataSet().Tables(0)

            Return ConverteDTParaDTOSMSEnviado(dt)
        End If
    End Function


    'intervalo de datas para pesquisa
    Public Function GetSMSsEnviadosEscola(ByVal inicio As Date, ByVal termo As Date) As List(Of DTOSMSEnviadoAgrupado)
        ' Groups sends by calendar day and message text, so COUNT(*) is the number of rows,
        ' meaning recipients, that got the same text on the same day.
        Dim query As String = "SELECT CAST(" & DALIDENT.SMSEnviado.Columns.DataEnvio & " AS DATE) AS DataEnvio, " &
                            DALIDENT.SMSEnviado.Columns.Mensagem & ", COUNT(*) AS NumDestinatarios FROM " &
                            DALIDENT.Tables.SMSEnviado & " WHERE " & DALIDENT.SMSEnviado.Columns.DataEnvio &
                            " BETWEEN @inicio AND @fim GROUP BY CAST(" & DALIDENT.SMSEnviado.Columns.DataEnvio &
                            " AS DATE), " & DALIDENT.SMSEnviado.Columns.Mensagem & " ORDER BY CAST(" & DALIDENT.SMSEnviado.Columns.DataEnvio & " AS DATE) DESC"

        ' The end bound is midnight after termo's date, so the whole last day is included. For
        ' instance, termo at 15:30 becomes the next midnight. Because BETWEEN is inclusive, rows
        ' stamped exactly at that midnight are also counted.
        Dim dtResults As DataTable = SQL.Q(9, query, SQL.Parameter("inicio", inicio.Date),
                                           SQL.Parameter("fim", termo.Date.AddDays(1)))

        Dim SMSEnviados As New List(Of DTOSMSEnviadoAgrupado)
        For Each row As DataRow In dtResults.Rows
            ' Null columns fall back to 1900-01-01, an empty message and zero.
            SMSEnviados.Add(New DTOSMSEnviadoAgrupado With {
                .Data = DataRows.Try(row, "DataEnvio", New DateTime(1900, 1, 1)),
                .Mensagem = DataRows.Try(row, "Mensagem", ""),
                .NumDestinatarios = DataRows.Try(row, "NumDestinatarios", 0)
            })
        Next

        Return SMSEnviados
    End Function


    ''' <summary>
    ''' Returns the SMS linked to one summary from one application, newest link first, and an empty
    ''' list for summary 0. The left joins keep link rows even when the SMS or student row is gone,
    ''' leaving those fields at their defaults.
    ''' </summary>
    Public Function GetSMSsEnviadosSumarios(ByVal IDSumario As Integer, ByVal TipoPrograma As [Shared].AppItem) As List(Of DTOSMSEnviado)
        Dim result As New List(Of DTOSMSEnviado)
        If IDSumario = 0 Then Return result

        Dim query As String = "select " & Ident.SMSEnviado.Pk_SMSEnviadoColumn.QualifiedName & ", " & Ident.SMSEnviado.NumeroEnvioColumn.QualifiedName & ", " & Ident.SumarioSMSEnviado.ResultEnvioColumn.QualifiedName & ", "
        query &= Ident.SMSEnviado.MensagemColumn.QualifiedName & ", " & Ident.IdentAluno.NumeroProcessoColumn.QualifiedName & ", " & Ident.SumarioSMSEnviado.CreatedOnColumn.QualifiedName & ", "
        query &= Ident.SMSEnviado.EnvioComSucessoColumn.QualifiedName & ", " & Ident.SMSEnviado.Fk_EncarregadoEducacaoColumn.QualifiedName & ", "
        query &= Ident.SMSEnviado.ProgramaColumn.QualifiedName & ", " & Ident.IdentAluno.NomeColumn.QualifiedName & ", " & Ident.SMSEnviado.Fk_ProfessorEnviouColumn.QualifiedName & ", "
        query &= Ident.SMSEnviado.NIFProfessorEnviouColumn.QualifiedName & ", " & Ident.SMSEnviado.ContaDeEnvioColumn.QualifiedName & ", " & Ident.SMSEnviado.Fk_AlunoColumn.QualifiedName & " "
        query &= "from " & Ident.Tables.SumarioSMSEnviado & " left outer join "
        query &= Ident.Tables.SMSEnviado & " on " & Ident.SumarioSMSEnviado.Fk_SmsEnviadoColumn.QualifiedName & " = " & Ident.SMSEnviado.Pk_SMSEnviadoColumn.QualifiedName & " LEFT OUTER JOIN "
        query &= Ident.Tables.IdentAluno & " ON " & Ident.SMSEnviado.Fk_AlunoColumn.QualifiedName & " = " & Ident.IdentAluno.Pk_IdentAlunoColumn.QualifiedName & " "
        query &= "where (" & Ident.SumarioSMSEnviado.AplicacaoOrigemColumn.QualifiedName & " = @TipoPrograma) and (" & Ident.SumarioSMSEnviado.Fk_SumarioColumn.QualifiedName & " = @IDSumario) "
        query &= "ORDER BY " & Ident.SumarioSMSEnviado.CreatedOnColumn.QualifiedName & " DESC "

        Dim dtSMSEnviados As DataTable = SQL.Q(9, query, SQL.Parameter("TipoPrograma", CInt(TipoPrograma)), SQL.Parameter("IDSumario", IDSumario))

        For Each row As DataRow In dtSMSEnviados.Rows
            Dim idEncEdu As Integer = DataRows.Try(row, "FK_EncarregadoEducacao", 0)
            Dim numEnvio As String = "--"
            ' Only the last five characters of the number are shown. For example, "123456789"
            ' becomes "xxxx56789", and a blank number stays "--".
            Dim numEnvio_ult5digts As String = Right(DataRows.Try(row, "NumeroEnvio", ""), 5)
            If Trim(numEnvio_ult5digts) <> "" Then
                numEnvio = "xxxx" & numEnvio_ult5digts
            End If
            ' Older links store the body in ResultEnvio, which is used unless the SMS row carries
            ' a non-blank message.
            Dim resultCorpoSMS As String = DataRows.Try(row, "ResultEnvio", "")
            Dim mensagem = DataRows.Try(row, "Mensagem", "")
            If Trim(mensagem) <> "" Then 'versões novas a mensagem é guardada em cada registo
                resultCorpoSMS = mensagem
            End If

            Dim nomeEncEdu As String = "--"
            If (idEncEdu <> 0) Then
                ' Each row with a guardian loads that guardian from the DAL of its application.
                ' AppItem values other than Profissional and Ident leave the name as "--".
                Select Case TipoPrograma
                    Case [Shared].AppItem.Profissional
                        Dim encEdu = New DALPROF.EncarregadoEducacao(idEncEdu)
                        nomeEncEdu = encEdu.Nome
                    Case [Shared].AppItem.Ident
                        Dim encEdu = New DALIDENT.EncarregadoEducacao(idEncEdu)
                        nomeEncEdu = encEdu.Nome
                End Select
            End If

            ' Unlike ConverteDTParaDTOSMSEnviado, the third argument here is the student's process
            ' number, the date is the link's CreatedOn rather than DataEnvio, and the number is
            ' the masked one.
            result.Add(New DTOSMSEnviado(
                DataRows.Try(row, "Pk_SMSEnviado", 0),
                DataRows.Try(row, "Programa", ""),
                DataRows.Try(row, "NumeroProcesso", 0),
                DataRows.Try(row, "FK_Aluno", 0),
                DataRows.Try(row, "Nome", ""),
                idEncEdu,
                DataRows.Try(row, "FK_ProfessorEnviou", 0),
                DataRows.Try(row, "NIFProfessorEnviou", 0),
                DataRows.Try(row, "CreatedOn", New DateTime(1900, 1, 1, 0, 0, 0)),
                numEnvio,
                resultCorpoSMS,
                nomeEncEdu,
                DataRows.Try(row, "EnvioComSucesso", False),
                DataRows.Try(row, "ContaDeEnvio", "")
                ))
        Next

        Return result
    End Function

    ''' <summary>
    ''' Only reports whether at least one link row exists for the summary and application; no SMS
    ''' data is read.
    ''' </summary>
    Public Function CheckTemSMSEnviados_Sumarios(ByVal FKSumario As Integer, ByVal Aplicacao As [Shared].AppItem) As Boolean
        Dim query As String = "select " & Ident.SumarioSMSEnviado.Pk_SumarioSMSEnviadoColumn.QualifiedName & " "
        query &= "from " & Ident.Tables.SumarioSMSEnviado & " "
        query &= "where (" & Ident.SumarioSMSEnviado.AplicacaoOrigemColumn.QualifiedName & " = @Aplicacao) and (" & Ident.SumarioSMSEnviado.Fk_SumarioColumn.QualifiedName & " = @FKSumario) "

        Dim dtSMSEnviados As DataTable = SQL.Q(9, query, SQL.Parameter("Aplicacao", CInt(Aplicacao)), SQL.Parameter("FKSumario", FKSumario))

        Return dtSMSEnviados.Rows.Count > 0
    End Function


    ''' <summary>
    ''' Zero ids are dropped and duplicates removed. The rest are split by GetSplittedList with 2000
    ''' and queried one chunk at a time with IN, and the results are appended in chunk order with no
    ''' sorting.
    ''' </summary>
    Public Function DaEmailsEnviadosPelosPKs(
        ByVal idsSMSEnviados As IEnumerable(Of Integer)
       ) As List(Of DTOSMSEnviado)


        ' Returns an empty list without querying unless HasItems finds a nonzero id.
        If Not idsSMSEnviados.HasItems(Function(x) x <> 0) Then _
            Return New List(Of DTOSMSEnviado)


        Dim utils As New GLOBAL_.UtilService


        Dim lists = utils.GetSplittedList(
            idsSMSEnviados _
                .Where(Function(id) id <> 0) _
                .Select(Function(id) id) _
                .Distinct _
                .ToList(), 2000)


        Dim list As New List(Of DTOSMSEnviado)

        For Each _list In lists

            Dim dt As DataTable = DALIDENT.DB.Select(
                  DALIDENT.SMSEnviado.Columns.Pk_SMSEnviado,
                  DALIDENT.SMSEnviado.Columns.Fk_Turma,
                  DALIDENT.SMSEnviado.Columns.Fk_Aluno,
                  DALIDENT.SMSEnviado.Columns.Fk_EncarregadoEducacao,
                  DALIDENT.SMSEnviado.Columns.Fk_ProfessorEnviou,
                  DALIDENT.SMSEnviado.Columns.NIFProfessorEnviou,
                  DALIDENT.SMSEnviado.Columns.DataEnvio,
                  DALIDENT.SMSEnviado.Columns.NumeroEnvio,
                  DALIDENT.SMSEnviado.Columns.Mensagem,
                  DALIDENT.SMSEnviado.Columns.NomeDestinatario,
                  DALIDENT.SMSEnviado.Columns.EnvioComSucesso,
                  DALIDENT.SMSEnviado.Columns.ContaDeEnvio,
                  DALIDENT.IdentAluno.Columns.Nome,
                  DALIDENT.EmailEnviado.Columns.Programa
                  ).From(DALIDENT.SMSEnviado.Schema) _
                   .InnerJoin(DALIDENT.IdentAluno.Pk_IdentAlunoColumn, DALIDENT.SMSEnviado.Fk_AlunoColumn) _
                   .Where(DALIDENT.SMSEnviado.Columns.Pk_SMSEnviado) _
                       .In(_list) _
                   .ExecuteDataSet().Tables(0)
            ' The same inner join on the student applies, so SMS whose student row is missing are
            ' not returned.
            list.AddRange(ConverteDTParaDTOSMSEnviado(dt))

        Next

        Return list

    End Function


    ''' <summary>
    ''' Maps query rows to DTOs with defaults for null columns. EnvioComSucesso is the exception: it
    ''' goes through CBool directly, so a null there throws instead of defaulting.
    ''' </summary>
    Private Function ConverteDTParaDTOSMSEnviado(ByVal dt As DataTable) As List(Of DTOSMSEnviado)
        Dim list As New List(Of DTOSMSEnviado)
        For Each row As DataRow In dt.Rows
            list.Add(New DTOSMSEnviado(
                DataRows.Try(row, DALIDENT.SMSEnviado.Columns.Pk_SMSEnviado, 0),
                DataRows.Try(row, DALIDENT.EmailEnviado.Columns.Programa, ""),
                DataRows.Try(row, DALIDENT.SMSEnviado.Columns.Fk_Turma, 0),
                DataRows.Try(row, DALIDENT.SMSEnviado.Columns.Fk_Aluno, 0),
                DataRows.Try(row, DALIDENT.IdentAluno.Columns.Nome, ""),
                DataRows.Try(row, DALIDENT.SMSEnviado.Columns.Fk_EncarregadoEducacao, 0),
                DataRows.Try(row, DALIDENT.SMSEnviado.Columns.Fk_ProfessorEnviou, 0),
                DataRows.Try(row, DALIDENT.SMSEnviado.Columns.NIFProfessorEnviou, 0),
                DataRows.Try(row, DALIDENT.SMSEnviado.Columns.DataEnvio, New Date(1900, 1, 1)),
                DataRows.Try(row, DALIDENT.SMSEnviado.Columns.NumeroEnvio, ""),
                DataRows.Try(row, DALIDENT.SMSEnviado.Columns.Mensagem, ""),
                DataRows.Try(row, DALIDENT.SMSEnviado.Columns.NomeDestinatario, ""),
                CBool(row.Item(DALIDENT.SMSEnviado.Columns.EnvioComSucesso)),
                DataRows.Try(row, DALIDENT.SMSEnviado.Columns.ContaDeEnvio, "")
            ))
        Next
        Return list
    End Function

    ''' <summary>
    ''' Always inserts a new row, since it loads id 0, and returns the primary key the row holds
    ''' after Save. DataEnvio comes from the clock, not from the DTO.
    ''' </summary>
    Public Function GravaSMSEnviado(ByVal SMS As DTOSMSEnviado, ByVal IDUtilizador As Integer, ByVal TipoUtilizador As String, ByVal EnderecoIP As String) As Integer

        Dim dalSms As New DALIDENT.SMSEnviado(0)
        dalSms.Programa = SMS.Tipo_Programa
        dalSms.Fk_Turma = SMS.FK_Turma
        dalSms.Fk_Aluno = SMS.FK_Aluno
        dalSms.Fk_EncarregadoEducacao = SMS.FK_EncarregadoEducacao
        dalSms.Fk_ProfessorEnviou = SMS.FK_ProfessorEnviou
        dalSms.NIFProfessorEnviou = CStr(SMS.NIF_ProfessorEnviou)
        dalSms.DataEnvio = Date.Now
        dalSms.NumeroEnvio = SMS.Numero_Telemovel
        dalSms.Mensagem = SMS.Texto_Mensagem
        dalSms.NomeDestinatario = SMS.Nome_Destinatario
        dalSms.EnvioComSucesso = SMS.Envio_Sucesso
        dalSms.ContaDeEnvio = SMS.Nome_ContaSMS
        dalSms.Fk_Utilizador = IDUtilizador
        ' TipoUtilizador is cut to 255 characters for the column, but the full value is still
        ' passed to BuildBySubSonic below.
        dalSms.TipoUtilizador = Left(TipoUtilizador, 255)
        dalSms.EnderecoIP = EnderecoIP
        dalSms.Save(EnsinoBasico.UtilService.BuildBySubSonic(TipoUtilizador, EnderecoIP, 50))

        Return dalSms.Pk_SMSEnviado
    End Function

    ''' <summary>
    ''' Links an already saved SMS to a summary for one application. GetSMSsEnviadosSumarios uses
    ''' ResultEnvio as the body when the SMS row has no message.
    ''' </summary>
    Public Sub SaveSumarioSMSEnviado(ByVal FKSumario As Integer, ByVal FKSmsEnviado As Integer, ByVal Aplicacao As [Shared].AppItem, ByVal ResultEnvio As String, ByVal User As String, ByVal EnderecoIP As String)
        Dim dalSumAula As New DALIDENT.SumarioSMSEnviado(0)

        dalSumAula.Fk_SmsEnviado = FKSmsEnviado
        dalSumAula.Fk_Sumario = FKSumario
        dalSumAula.AplicacaoOrigem = CInt(Aplicacao)
        dalSumAula.ResultEnvio = Left(ResultEnvio, 8000) 'campo varchar(8000)
        dalSumAula.Save(EnsinoBasico.UtilService.BuildBySubSonic(User, EnderecoIP, 50))
    End Sub


End Class

End Namespace
