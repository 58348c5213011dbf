' Sends birthday emails to students enrolled in the active year, and lists past sends. The send
' routine reads the configuration row with Id 1 and checks the SMTP settings. It then gathers
' active enrollments from the basic database and, when the professional subsystem exists, from the
' professional database, and keeps only students whose birth month and day match today. For each
' student it chooses between the guardian's and the student's own addresses, and writes every
' attempt to D_EmailAniversarioAluno through SaveLog. That same table stops a second successful
' send on the same day and feeds GetEnviosAniversarios.
Imports InovarDal.AlunosDataConnection
Imports InovarDal.AlunosOrmModel
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports TalroZo.EMAIL
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.Profissional
Imports MilaLia.Core
Imports ServiceStack.OrmLite

Namespace Aniversarios

    ''' <summary>
    ''' The class has no fields, so each public method opens its own connections and runs its own
    ''' queries, and instances carry nothing between calls.
    ''' </summary>
    Public Class AniversarioAlunosService

#Region "Private Class"

        ''' <summary>
        ''' One enrollment merged from either database. An FK_Ano of 99 marks a row taken from the
        ''' professional database, which GetEmailDocente and GetDesignacaoTurma use to choose the
        ''' professional lookups; such rows carry FK_EncarregadoEducacao 0.
        ''' </summary>
        Private Class DtoMatricula
            Public Property FK_Aluno As Integer
            Public Property FK_EncarregadoEducacao As Integer
            Public Property FK_Ano As Integer
            Public Property IsCreche As Boolean
            Public Property FK_Turma As Integer
        End Class

        ''' <summary>
        ''' A birthday student as read from I_IdentAluno, with database nulls already turned into
        ''' empty strings.
        ''' </summary>
        Private Class DtoAluno
            Public Property PK_IdentAluno As Integer
            Public Property NOME As String
            Public Property EMAIL As String
            Public Property EmailInstitucional As String
        End Class

        ''' <summary>
        ''' Row shape for SqlList mapping in GetEnviosAniversarios, so the property names must match
        ''' the selected columns.
        ''' </summary>
        Private Class DtoAlunoNome
            Public Property PK_IdentAluno As Integer
            Public Property NOME As String
            Public Property NumeroProcesso As Integer
        End Class

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Returns False with an empty string when no configuration row exists or it has no send
        ''' time. Otherwise it returns the time as four digits, e.g. a send time of 14:05 gives
        ''' "1405".
        ''' </summary>
        Public Function TemHoraEnvioConfigurada() As Tuple(Of Boolean, String)
            Dim config As ConfMsgAniversario = GetConfig()

            If config Is Nothing OrElse Not config.HoraEnvio.HasValue Then
                Return Tuple.Create(False, String.Empty)
            End If

            Return Tuple.Create(True, config.HoraEnvio.Value.ToString("HHmm"))
        End Function

        ''' <summary>
        ''' Every exit before the loop is silent: a missing configuration or message, a blank SMTP
        ''' host, login or password, no active year, no enrollments or no birthdays today all return
        ''' without writing a log. utilizadorLOG is only passed on to SaveLog.
        ''' </summary>
        Public Sub EnviaEmailsAniversariosAlunos(utilizadorLOG As String)
            Dim config As ConfMsgAniversario = GetConfig()

            If config Is Nothing OrElse String.IsNullOrWhiteSpace(config.Mensagem) Then
                Return
            End If

            ' Configuracao and Escola are both loaded by key 1, and their database nulls are
            ' turned into empty strings before use.
            Dim conf As New Configuracao(1)

            If conf.Smtp Is DBNull.Value OrElse conf.Smtp.Trim() = String.Empty Then Return
            If conf.LoginSMTP Is DBNull.Value OrElse conf.LoginSMTP.Trim() = String.Empty Then Return
            If conf.PasswSMTP Is DBNull.Value OrElse conf.PasswSMTP.Trim() = String.Empty Then Return

            Dim escola As New Escola(1)
            Dim emailEscola As String = If(escola.Email Is DBNull.Value, String.Empty, escola.Email)
            Dim nomeEscola As String = If(escola.NomeImpressao Is DBNull.Value, String.Empty, escola.NomeImpressao)
            Dim emailRemetente As String = If(conf.EmailRemetente Is Nothing, String.Empty, conf.EmailRemetente)

            Dim anexos As New List(Of DTOAnexoEmail)()

            ' The attachment is read once and the same list is reused for every email. If the file
            ' cannot be read, the emails go out without it.
            If config.IdAnexo.HasValue Then
                Dim fileBytes() As Byte = FileManagerService.TryGetFile(config.IdAnexo.Value)
                If fileBytes IsNot Nothing Then
                    anexos.Add(New DTOAnexoEmail(0, 0, config.NomeAnexo, fileBytes))
                End If
            End If

            ' A result of 0 means there is no active year, and the method stops.
            Dim anoLectivo As Integer = New AnoLectivoService().GetAnoLectivoActivo(1)
            If anoLectivo = 0 Then Return

            Dim matriculas As New List(Of DtoMatricula)

            ' DISTINCT can still return several rows for one student, for instance in different
            ' classes; later lookups take the first match. IsCreche is 1 when a creche offer row
            ' exists for the enrollment.
            Dim sqlBasico As String = "SELECT DISTINCT MM.FK_Aluno, MM.FK_EncarregadoEducacao, MT.FK_Ano, MM.FK_Turma, CASE WHEN MAOC.PK_OfertaAlunoCreche IS NOT NULL THEN 1 ELSE 0 END AS IsCreche FROM M_Matricula MM INNER JOIN M_Turma MT ON MT.PK_Turma = MM.FK_Turma LEFT JOIN CA_OfertaAlunoCreche MAOC ON MAOC.FK_Matricula = MM.PK_Matricula WHERE MT.AnoLectivo = @anoLetivo AND MM.Fk_SituacaoDaMatricula = 1"
            Dim dtBasico As DataTable = SQL.Q(BdItem.EnsinoBasico, sqlBasico, SQL.Parameter("anoLetivo", anoLectivo))

            For Each rowBas As DataRow In dtBasico.Rows
                matriculas.Add(New DtoMatricula() With {
                .FK_Aluno = CType(rowBas("FK_Aluno"), Integer),
                .FK_EncarregadoEducacao = CType(rowBas("FK_EncarregadoEducacao"), Integer),
                .FK_Ano = CType(rowBas("FK_Ano"), Integer),
                .FK_Turma = CType(rowBas("FK_Turma"), Integer),
                .IsCreche = (CType(rowBas("IsCreche"), Integer) = 1)
            })
            Next

            ' Professional enrollments are added only when that subsystem exists. The NOT EXISTS
            ' clause leaves out a whole enrollment if any of its lines has an excluded situation.
            If SubSistema.TemProfissional(False) Then
                ' The excluded situation ids are joined into the IN list, and the id returned by
                ' DaIDSituacaoMatricula is added only when it is positive.
                Dim fkSituacoesExcluidas As New List(Of Integer) From {2, 3}
                Dim idSituacaoInativa As Integer = New BriteRix.DAL.MatriculaService().DaIDSituacaoMatricula(2, "F")
                If idSituacaoInativa > 0 Then fkSituacoesExcluidas.Add(idSituacaoInativa)

                ' Constant columns give professional rows the same shape as basic ones: FK_Ano 99
                ' marks them, and they have no guardian key.
                Dim sqlProf As String = "SELECT DISTINCT MM.FK_Aluno, 0 AS FK_EncarregadoEducacao, " &
                                        "99 AS FK_Ano, 0 AS IsCreche, OC.FK_Turma " &
                                        "FROM M_Matricula MM " &
                                        "INNER JOIN M_LinhaMatricula LM ON LM.FK_Matricula = MM.PK_Matricula " &
                                        "INNER JOIN M_OfertaTurno OT ON OT.PK_OfertaTurno = LM.FK_OfertaTurno " &
                                        "INNER JOIN M_OfertaCurricular OC ON OC.PK_OfertaCurricular = OT.FK_OfertaCurricular " &
                                        "INNER JOIN M_Turma MT ON MT.PK_Turma = OC.FK_Turma " &
                                        "WHERE MT.AnoLectivo = @anoLetivo " &
                                        "AND MM.MatriculaActiva = 1 " &
                                        "AND NOT EXISTS (SELECT 1 FROM M_LinhaMatricula LM2 WHERE LM2.FK_Matricula = MM.PK_Matricula AND LM2.FK_SituacaoMatricula IN (" & String.Join(",", fkSituacoesExcluidas) & "))"
                Dim dtProf As DataTable = SQL.Q(BdItem.EnsinoProfissional, sqlProf, SQL.Parameter("anoLetivo", anoLectivo))
                ' Students already found in the basic database keep their basic enrollment. The
                ' set also stops one student being added twice when several professional lines
                ' match.
                Dim fkAlunosJaAdicionados As New HashSet(Of Integer)(matriculas.Select(Function(x) x.FK_Aluno))
                For Each rowProf As DataRow In dtProf.Rows
                    Dim fkAluno As Integer = CType(rowProf("FK_Aluno"), Integer)
                    If Not fkAlunosJaAdicionados.Contains(fkAluno) Then
                        matriculas.Add(New DtoMatricula() With {
                            .FK_Aluno = fkAluno,
                            .FK_EncarregadoEducacao = 0,
                            .FK_Ano = 99,
                            .FK_Turma = CType(rowProf("FK_Turma"), Integer),
                            .IsCreche = False
                        })
                        fkAlunosJaAdicionados.Add(fkAluno)
                    End If
                Next
            End If

            If matriculas.Count = 0 Then Return

            Dim listAlunos As New List(Of DtoAluno)
            ' The keys are distinct integers, so the IN list holds only digits and commas, and it
            ' cannot be empty because of the count check above.
            Dim keysAlunos As String = String.Join(",", matriculas.Select(Function(x) x.FK_Aluno.ToString()).Distinct())
            ' Only month and day of birth are compared with today, so the year of birth is
            ' ignored; on 29 February, only students born on that day match.
            Dim sqlAlunos As String = "SELECT PK_IdentAluno, NOME, EMAIL, EmailInstitucional FROM I_IdentAluno WHERE PK_IdentAluno IN (" & keysAlunos & ") AND MONTH(NASCIMENTO) = @mes AND DAY(NASCIMENTO) = @dia"
            Dim dtAlunos As DataTable = SQL.Q(BdItem.Migdados, sqlAlunos,
                                              SQL.Parameter("mes", DateTime.Now.Month),
                                              SQL.Parameter("dia", DateTime.Now.Day))

            For Each rowAln As DataRow In dtAlunos.Rows
                listAlunos.Add(New DtoAluno() With {
                .PK_IdentAluno = CType(rowAln("PK_IdentAluno"), Integer),
                .NOME = If(rowAln("NOME") Is DBNull.Value, String.Empty, CType(rowAln("NOME"), String)),
                .EMAIL = If(rowAln("EMAIL") Is DBNull.Value, String.Empty, CType(rowAln("EMAIL"), String)),
                .EmailInstitucional = If(rowAln("EmailInstitucional") Is DBNull.Value, String.Empty, CType(rowAln("EmailInstitucional"), String))
            })
            Next

            If listAlunos.Count = 0 Then Return

            ' Only successful sends logged today count here. A student whose earlier attempt
            ' failed is tried again if the method runs again the same day, while one who was sent
            ' successfully is not emailed twice.
            Dim sqlJaEnviados As String = "SELECT FK_Aluno FROM D_EmailAniversarioAluno WHERE CAST(Dia AS DATE) = @hoje AND EnvioComSucesso = 1"
            Dim dtJaEnviados As DataTable = SQL.Q(BdItem.EnsinoBasico, sqlJaEnviados, SQL.Parameter("hoje", DateTime.Now.Date))
            Dim fkAlunosJaEnviados As List(Of Integer) = dtJaEnviados.Distinct("FK_Aluno")

            Dim emailService As New EMAIL.EmailService()

            For Each aluno As DtoAluno In listAlunos

                If fkAlunosJaEnviados.Contains(aluno.PK_IdentAluno) Then
                    Continue For
                End If

                ' The student keys came from matriculas, so a match is expected, and the check
                ' just keeps the loop going if none is found.
                Dim mat As DtoMatricula = matriculas.FirstOrDefault(Function(x) x.FK_Aluno = aluno.PK_IdentAluno)
                If mat Is Nothing Then
                    Continue For
                End If
                ' Creche enrollments and years up to 8 always go to the guardian. Other rows,
                ' including professional ones with FK_Ano 99, go to the personal email, then the
                ' institutional one, and fall back to the guardian. foiEnviadoParaEE records which
                ' path was taken, for the log and for the message prefix.
                Dim sendParaEE As Boolean = mat.IsCreche OrElse mat.FK_Ano <= 8
                Dim emailDestino As String = String.Empty
                Dim foiEnviadoParaEE As Boolean = False

                If sendParaEE Then
                    emailDestino = GetEmailEE(mat.FK_EncarregadoEducacao)
                    foiEnviadoParaEE = True
                Else
                    If Not String.IsNullOrWhiteSpace(aluno.EMAIL) Then
                        emailDestino = aluno.EMAIL
                    ElseIf Not String.IsNullOrWhiteSpace(aluno.EmailInstitucional) Then
                        emailDestino = aluno.EmailInstitucional
                    Else
                        emailDestino = GetEmailEE(mat.FK_EncarregadoEducacao)
                        foiEnviadoParaEE = True
                    End If
                End If

                ' With no address, a failure row is written with the reason, so the student still
                ' appears in GetEnviosAniversarios. That row does not count as sent, so a later
                ' run on the same day tries again.
                If String.IsNullOrWhiteSpace(emailDestino) Then
                    SaveLog(aluno.PK_IdentAluno, emailEscola, String.Empty, config.BCC, False, "Email não preenchido", foiEnviadoParaEE, utilizadorLOG)
                    Continue For
                End If

                Dim mensagem As String = config.Mensagem

                ' The guardian text is placed before the general message, with a blank line
                ' between them.
                If foiEnviadoParaEE AndAlso Not String.IsNullOrWhiteSpace(config.MensagemEE) Then
                    mensagem = config.MensagemEE & Environment.NewLine & Environment.NewLine & mensagem
                End If

                Dim nomeTurma As String = GetDesignacaoTurma(mat)

                ' E.g. subject S, student name N and class T give "S (N) - (T)"; without a class
                ' name the class part is dropped.
                Dim assuntoEmail As String
                If String.IsNullOrWhiteSpace(nomeTurma) Then
                    assuntoEmail = $"{config.Assunto} ({aluno.NOME})"
                Else
                    assuntoEmail = $"{config.Assunto} ({aluno.NOME}) - ({nomeTurma})"
                End If

                Dim destinatariosBcc As New List(Of String)

                ' BCC entries may be separated by semicolons or commas; each one is trimmed and
                ' empty pieces are dropped, so "a; ;b" gives a and b.
                If Not String.IsNullOrWhiteSpace(config.BCC) Then
                    destinatariosBcc.AddRange(config.BCC.Split({";"c, ","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(addr) addr.Trim()).Where(Function(addr) Not String.IsNullOrEmpty(addr)))
                End If

                ' When enabled, the class director's email is added as a BCC, and GetEmailDocente
                ' chooses the professional or basic service by FK_Ano.
                If config.BCCDocente Then
                    Dim emailDocente As String = GetEmailDocente(mat)
                    If Not String.IsNullOrWhiteSpace(emailDocente) Then
                        destinatariosBcc.Add(emailDocente)
                    End If
                End If

                ' The joined string is only used for the log. The send call gets the list itself,
                ' or Nothing when the list is empty.
                Dim bccAllEmails As String
                If destinatariosBcc.Count > 0 Then
                    bccAllEmails = String.Join(",", destinatariosBcc)
                Else
                    bccAllEmails = String.Empty
                End If

                ' An empty returned string is treated as success; any other text is stored as the
                ' error in the log.
                Dim erroEnvio As String =
                emailService.SendEmailComAnexos_V2(
                nomeEscola,
                conf.Smtp,
                conf.LoginSMTP,
                conf.PasswSMTP,
                conf.PortaSMTP,
                conf.SMTPEnableSSL,
                assuntoEmail,
                emailEscola,
                emailDestino,
                mensagem,
                anexos,
                emailRemetente,
                emailEscola,
                If(destinatariosBcc.Count > 0, destinatariosBcc, Nothing))

                ' Every attempt is logged, whether or not it succeeded, which feeds both the
                ' same-day check above and GetEnviosAniversarios.
                SaveLog(aluno.PK_IdentAluno, emailEscola, emailDestino, bccAllEmails, erroEnvio = String.Empty, erroEnvio, foiEnviadoParaEE, utilizadorLOG)
            Next
        End Sub

        ''' <summary>
        ''' An ano of 0 returns an empty list. The range runs from the 0901 string of ano to the
        ''' 0831 string of the next year, so ano 2023 compares Dia against '20230901' and
        ''' '20240831'; results are ordered newest CreatedOn first.
        ''' </summary>
        Public Function GetEnviosAniversarios(ano As Integer) As List(Of DtoEmailEnviadoAluno)
            Dim lista As New List(Of DtoEmailEnviadoAluno)

            If ano = 0 Then
                Return lista
            End If

            Dim sqlEnvios As String = String.Format("SELECT * FROM D_EmailAniversarioAluno WHERE Dia BETWEEN '{0}0901' AND '{1}0831' ORDER BY CreatedOn DESC", ano, ano + 1)
            Dim enviados As List(Of EmailAniversarioAluno)

            Using ctx = InovarDal.AlunosDataConnection.DBFactory.OpenDbConnection()
                enviados = ctx.SqlList(Of EmailAniversarioAluno)(sqlEnvios)
            End Using

            If enviados.Count = 0 Then
                Return lista
            End If

            ' Names come from the identity database in a second query. Logs whose student is not
            ' found get process number 0 and an empty name.
            Dim keysAlunos As String = String.Join(",", enviados.Select(Function(x) x.FK_Aluno.ToString()).Distinct())
            Dim sqlAlunos As String = "SELECT PK_IdentAluno, NOME, NumeroProcesso FROM I_IdentAluno WHERE PK_IdentAluno IN (" & keysAlunos & ")"
            Dim alunos As List(Of DtoAlunoNome)

            Using ctx = InovarDal.IdentDataConnection.DBFactory.OpenDbConnection()
                alunos = ctx.SqlList(Of DtoAlunoNome)(sqlAlunos)
            End Using

            For Each log As EmailAniversarioAluno In enviados
                Dim aln = alunos.FirstOrDefault(Function(x) x.PK_IdentAluno = log.FK_Aluno)
                ' Dia in the result is the log's CreatedOn, or the default date when that is null,
                ' not the stored Dia column.
                lista.Add(New DtoEmailEnviadoAluno With {
                    .FK_Aluno = log.FK_Aluno,
                    .NumeroProcesso = If(aln IsNot Nothing, aln.NumeroProcesso, 0),
                    .Nome = If(aln IsNot Nothing, aln.NOME, String.Empty),
                    .EnviadoParaEE = log.EnviadoParaEE,
                    .BCC = If(log.BCC, String.Empty),
                    .Dia = log.CreatedOn.GetValueOrDefault(),
                    .EnvioComSucesso = log.EnvioComSucesso,
                    .ErroEnvio = If(log.ErroEnvio, String.Empty)
                })
            Next

            Return lista
        End Function

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' A row with no class gives an empty string. FK_Ano 99 goes to the professional class
        ''' service, and every other year goes to the basic one.
        ''' </summary>
        Private Function GetEmailDocente(mat As DtoMatricula) As String
            If mat.FK_Turma = 0 Then Return ""

            If mat.FK_Ano = 99 Then
                Dim turmaPSrv = New ProfissionalTurmaService()
                Return turmaPSrv.DaEmailDirectorTurma(mat.FK_Turma)
            Else
                Dim turmaSrv = New TurmaServiceNovoLayout()
                Return turmaSrv.DaEmailDirectorTurma(mat.FK_Turma)
            End If
        End Function

        ''' <summary>
        ''' Professional class names are read directly from M_Turma in the professional database; a
        ''' missing row or a null designation gives an empty string.
        ''' </summary>
        Private Function GetDesignacaoTurma(mat As DtoMatricula) As String
            If mat.FK_Turma = 0 Then Return String.Empty

            If mat.FK_Ano = 99 Then
                Dim sqlTurma As String = "SELECT Designacao FROM M_Turma WHERE PK_Turma = @id"
                Dim dt As DataTable = SQL.Q(BdItem.EnsinoProfissional, sqlTurma, SQL.Parameter("id", mat.FK_Turma))

                If dt.Rows.Count = 0 Then Return String.Empty
                Return If(dt.Rows(0)("Designacao") Is DBNull.Value, String.Empty, CType(dt.Rows(0)("Designacao"), String))
            Else
                Dim turmaSrv As New EnsinoBasico.TurmaService()
                Return turmaSrv.DaNomeTurmaComAnoSimples(mat.FK_Turma)
            End If
        End Function

        ''' <summary>
        ''' Returns the configuration row with Id 1, or Nothing if it does not exist, which both
        ''' public callers treat as nothing to do.
        ''' </summary>
        Private Function GetConfig() As ConfMsgAniversario
            Using db = InovarDal.AlunosDataConnection.DBFactory.OpenDbConnection()
                Return db.FirstOrDefault(Of ConfMsgAniversario)(Function(x) x.Id = 1)
            End Using
        End Function

        ''' <summary>
        ''' Keys of 0 or below, such as the 0 given to professional rows, return an empty string
        ''' without running a query; a missing row or a null email also gives an empty string.
        ''' </summary>
        Private Function GetEmailEE(ByVal fkEE As Integer) As String
            If fkEE <= 0 Then
                Return ""
            End If

            Dim sqlQuery As String =
                    "SELECT Email FROM D_EncarregadoEducacao WHERE PK_EncarregadoEducacao = @id"

            Using db = InovarDal.IdentDataConnection.DBFactory.OpenDbConnection()
                Return If(db.SqlScalar(Of String)(sqlQuery, New With {.id = fkEE}), String.Empty)
            End Using
        End Function

        ''' <summary>
        ''' Writes one log row per attempt, dated today with no time part, which the same-day check
        ''' in EnviaEmailsAniversariosAlunos compares against.
        ''' </summary>
        Private Sub SaveLog(fkAluno As Integer, emailDe As String, emailPara As String, bcc As String,
                            sucesso As Boolean, erro As String, enviadoParaEE As Boolean, utilizadorLOG As String)
            Dim log As New EmailAniversarioAluno()
            log.FK_Aluno = fkAluno
            log.Dia = DateTime.Now.Date
            log.EmailDe = emailDe
            log.EmailPara = emailPara
            log.BCC = If(bcc, String.Empty)
            log.EnvioComSucesso = sucesso
            log.EnviadoParaEE = enviadoParaEE
            ' The error text is cut to at most 5000 characters before saving.
            log.ErroEnvio = If(Left(erro, 5000), String.Empty)

            InovarDal.AlunosDataConnection.Save(log, utilizadorLOG)
        End Sub

#End Region

    End Class

End Namespace
