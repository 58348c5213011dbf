' Validates and cleans up secondary-level student qualification records (HabilitacoesSecundario
' rows and their grade rows in HabilitacoesSecundarioNota). SendEmail gathers per-class anomalies
' from ValidacoesTurma for the classes of a school year, renders them as HTML and mails the
' report. Validacao checks each enrolled student's active qualification through AlunoService and
' EnsinoSecundario.ValidacaoService. The remaining routines are maintenance steps on the
' Secundario database: fixing active flags, blanking '0' grades, and deleting grade-less or
' childless qualifications. Every delete here removes grade rows before their parent qualification
' rows.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.[Shared]
Imports TalroZo.DALDTOs
Imports System.Data.SqlClient
Imports TalroZo.ValidacaoTurma
Imports TalroZo.GLOBAL_
Imports TalroZo.EMAIL
Imports MilaLia.Core.SQL
Imports SubSonic

Namespace ValidacaoTurma
    Partial Public Class ValidacaoTurmaService

        ''' <summary>
        ''' Shared helper whose BuildIN turns id lists into the SQL IN lists used by
        ''' ApagaHabilitacoesAlunosSecundarioNo10Ano and ApagarFormacaoCivicaHabilitacoes.
        ''' </summary>
        Dim su As New GLOBAL_.UtilService

        Dim listaHabilitacoes As List(Of HabilitacoesSecundario)
        Dim listaHabilitacoesDisc As List(Of HabilitacoesSecundarioNota)

#Region "Validações a tipologias e disciplinas"

        ''' <summary>
        ''' The report always goes to the fixed reports address, and a second copy goes only when
        ''' emailTarget is non-empty. The email name settings are read before the Try, so an
        ''' exception there reaches the caller, while later failures mail ex.Message in place of the
        ''' report.
        ''' </summary>
        Public Sub SendEmail(anoLectivo As Integer, Optional emailTarget As String = "")
            Dim emailService As New EMAIL.EmailService
            Dim infoEmailConfig = emailService.Get_EmailNomeAmigavel_EmailRespondPara()
            Try
                ' Only classes with Fk_Ano 14, 15 or 16 are loaded, which are the ids the loop
                ' below labels 10º, 11º and 12º.
                Dim turmas = DALENSINOBASICO.DB.Select().From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Turma.Columns.Fk_Ano).In({14, 15, 16}).ExecuteAsCollection(Of TurmaCollection).GetList
                Dim dictErrosTurmas As New Dictionary(Of Integer, Dictionary(Of Anomalias, List(Of RegistoDeValidacao)))
                For Each turmaItem In turmas
                    ' Keys are class primary keys, so each class gets exactly one entry.
                    dictErrosTurmas(turmaItem.Pk_Turma) = ValidacoesTurma(turmaItem.Pk_Turma)
                Next

                ' The school record with id 1 supplies the name used in the header and the
                ' subject.
                Dim escola = New Escola(1)
                Dim txtMail As String = "<b><i>" + escola.NomeEscola + "</i></b><br /><br />"

                For Each par In dictErrosTurmas
                    ' The key came from this same list, so Find always returns a class here.
                    Dim turma = turmas.Find(Function(t) t.Pk_Turma = par.Key)
                    Dim ano = ""
                    Select Case turma.Fk_Ano
                        Case 14
                            ano = "10º "
                        Case 15
                            ano = "11º "
                        Case 16
                            ano = "12º "
                    End Select
                    txtMail += "<b>" + ano + turma.Designacao + "</b><br />"
                    For Each par2 In par.Value
                        ' Each anomaly prints its description, then one "Processo - NomeAluno"
                        ' line per student, e.g. "1234 - Ana".
                        txtMail += par2.Key.GetDescription + "<br>"
                        For Each reg In par2.Value
                            txtMail += reg.Processo & " - " & reg.NomeAluno & "<br>"
                        Next
                    Next
                    ' A class with no anomalies still appears, followed by "Sem erros.".
                    If par.Value.Count = 0 Then
                        txtMail += "Sem erros.<br>"
                    End If
                Next

                ' SMTP server, login, password, SSL flag and port all come from the configuration
                ' record with id 1.
                Dim configEmail = New Configuracao(1)
                Dim subject = ""

                Dim se As New EMAIL.EmailService
                se.SendEmail(configEmail.Smtp, configEmail.LoginSMTP, configEmail.PasswSMTP, "Relatorio erros secundário - " & escola.NomeEscola, subject,
                             "relatorios@mail.example", txtMail, configEmail.SMTPEnableSSL, configEmail.PortaSMTP, infoEmailConfig.Item1, infoEmailConfig.Item2, Nothing)

                If emailTarget <> "" Then
                    ' The extra copy reuses the same HTML body and sender name settings as the
                    ' main report.
                    se.SendEmail("", "", "", "Relatorio erros secundário - " & escola.NomeEscola, subject,
                         emailTarget, txtMail, True, "", infoEmailConfig.Item1, infoEmailConfig.Item2, Nothing)
                End If

            Catch ex As Exception
                ' Variables from the Try block are out of scope here, so the configuration and
                ' school are reloaded before mailing the error text.
                Dim configEmail = New Configuracao(1)
                Dim escola = New Escola(1)
                Dim subject = ""

                Dim se As New EMAIL.EmailService
                se.SendEmail(configEmail.Smtp, configEmail.LoginSMTP, configEmail.PasswSMTP, "Relatorio erros secundário - " & escola.NomeEscola, subject,
                             "relatorios@mail.example", ex.Message, configEmail.SMTPEnableSSL, configEmail.PortaSMTP, infoEmailConfig.Item1, infoEmailConfig.Item2, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Finds the student by process number and takes the first qualification whose Activo is
        ''' not 0. It returns Nothing when there is none; otherwise AlunoService builds the DTO for
        ''' that qualification's curriculum.
        ''' </summary>
        Public Function DaHabilitacaoAluno(numeroprocesso As Integer) As DTOHabilitacoesSecundario
            Dim aluno As New IdentAluno(IdentAluno.Columns.NumeroProcesso, numeroprocesso)
            Dim dbHabSec = DALIDENT.DB.Select.From(HabilitacoesSecundario.Schema).Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno).And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteAsCollection(Of HabilitacoesSecundarioCollection). _
                FirstOrDefault()

            If dbHabSec Is Nothing Then Return Nothing

            Return New AlunoService().DaHabilitacoesSecundario(aluno.Pk_IdentAluno, dbHabSec.Fk_Curriculo)
        End Function

        ''' <summary>
        ''' Only students with exactly one qualification row are touched, and that row becomes
        ''' active when Activo is 0 or NULL. Students with two or more rows stay as they are, since
        ''' GuardaActivacao decides which one is active.
        ''' </summary>
        Public Sub RectificaActivo()
            Dim qr As String = "UPDATE D_HabilitacoesSecundario SET Activo = 1 WHERE FK_Aluno IN (SELECT FK_Aluno FROM D_HabilitacoesSecundario GROUP BY FK_Aluno HAVING COUNT(PK_HabilitacoesSecundario) = 1) AND (Activo = 0 OR Activo IS NULL)"
            SQL.X(BdItem.Secundario, qr, SQL.EmptyParam)
        End Sub

        ''' <summary>
        ''' Gathers the distinct students enrolled in the class's curricular offers with status
        ''' Matriculado or Permanencias. It runs both secondary checks on each student's active
        ''' qualification and returns one ValidacaoHabilitacoes record per failing student.
        ''' </summary>
        Function Validacao(idTurma As Integer, anoLectivo As Integer) As List(Of RegistoDeValidacao)
            Dim [as] As New AlunoService
            Dim es As New EnsinoSecundario.ValidacaoService

            ' The offer-to-turno-to-line-to-matricula join is filtered to this class, so DISTINCT
            ' leaves one row per student.
            Dim tbl = DALENSINOBASICO.DB.Select({"DISTINCT " & Matricula.Columns.Fk_Aluno, Matricula.Fk_TurmaColumn.QualifiedName & " AS IDTurma"}).From(OfertaCurricular.Schema).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).Where(OfertaCurricular.Fk_TurmaColumn.QualifiedName).IsEqualTo(idTurma).And(LinhaMatricula.Columns.Fk_SituacaoMatricula).In({SituacaoMatricula.Matriculado, SituacaoMatricula.Permanencias}).ExecuteDataSet.Tables(0)
            Dim idsAlunos = tbl.Distinct(Of Integer)(Matricula.Columns.Fk_Aluno)

            Dim alunos = New IdentAlunoCollection().Where(IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, idsAlunos).Load.GetList

            ' Only active qualifications are loaded, so students without one are skipped below
            ' without being reported.
            Dim tblHabilitacoes = DALIDENT.DB.Select(HabilitacoesSecundario.Columns.Fk_Aluno, HabilitacoesSecundario.Columns.Fk_Curriculo).From(HabilitacoesSecundario.Schema).Where(HabilitacoesSecundario.Columns.Fk_Aluno).In(idsAlunos).And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet.Tables(0)

            Dim errosEncontrados As New List(Of RegistoDeValidacao)

            Dim turmaObj = New Turma(idTurma)
            Dim anoCurricular = turmaObj.Fk_Ano
            For Each registo As DataRow In tbl.Rows
                Dim idAluno = registo.Try(Matricula.Columns.Fk_Aluno, 0)
                Dim idTurmaReg = registo.Try("IDTurma", 0)
                Dim aluno = alunos.Find(Function(o) o.Pk_IdentAluno = idAluno)

                ' If a student has several active qualifications, only the first matching row's
                ' curriculum is checked.
                Dim datalines = tblHabilitacoes.Select(HabilitacoesSecundario.Columns.Fk_Aluno & " = " & idAluno)
                If datalines Is Nothing OrElse datalines.Length = 0 Then
                Else
                    Dim idCurriculo = datalines(0).Try(HabilitacoesSecundario.Columns.Fk_Curriculo, 0)
                    ' A zero or missing curriculum id skips the student, since no DTO can be built
                    ' for it.
                    If idCurriculo = 0 Then Continue For
                    Dim hab = [as].DaHabilitacoesSecundario(idAluno, idCurriculo)

                    ' Both checks run on the same hab in this order, and either one returning
                    ' False flags the student.
                    Dim tudoCorretoRemoveNotas = es.RemoveNotasInferioresA8EApagaNegativasSeguidas(hab)
                    Dim tudoCorretoCalculos = es.CalculaOsCalculos(hab)

                    If Not tudoCorretoRemoveNotas Or Not tudoCorretoCalculos Then
                        errosEncontrados.Add(New RegistoDeValidacao(aluno.Nome, aluno.NumeroProcesso, turmaObj.Designacao, turmaObj.Fk_Ano, turmaObj.AnoLectivo, Anomalias.ValidacaoHabilitacoes))
                    End If

                End If

            Next

            Return errosEncontrados
        End Function

        'se a turma for de secundario e for 10 ano, apaga todas as habilitacoes.
        Public Sub ApagaHabilitacoesAlunosSecundarioNo10Ano(anoLectivo As Integer)
            ' Distinct students enrolled in any class of that school year whose Fk_Ano is 14.
            Dim idsAlunos = DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Aluno).From(Turma.Schema).InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Turma.Columns.Fk_Ano).IsEqualTo(14).ExecuteDataSet.Tables(0).Distinct(Of Integer)(Matricula.Columns.Fk_Aluno)

            ' The inner join means qualifications without grade rows never appear here.
            ' ApagaHabilitacoesSemDisciplinas removes those instead.
            Dim qr = "select PK_HabilitacoesSecundario, FK_Aluno, NomeCurriculo, PK_HabilitacoesSecundarioNotas, FK_Disciplina, FK_GrupoOpcaoDisciplinar, FK_TipoDisciplina, NomeDisciplina, Nota10Ano, Nota11Ano, Nota12Ano, NotaExame, NotaFinal" & " " &
                    "FROM D_HabilitacoesSecundario JOIN D_HabilitacoesSecundarioNotas ON PK_HabilitacoesSecundario = FK_HabilitacoesSecundario" & " " &
                    "WHERE FK_Aluno IN " & su.BuildIN(idsAlunos, "") & "ORDER BY FK_Aluno, FK_Disciplina, FK_GrupoOpcaoDisciplinar, FK_TipoDisciplina"

            Dim tbl = SQL.Q(BdItem.Secundario, qr, SQL.EmptyParam)
            Dim ToDeleteListHabSecs As New List(Of Integer)
            ' The decision is per student, not per qualification, so all of a student's
            ' qualifications are deleted together or none are.
            For Each idAluno In tbl.Distinct(Matricula.Columns.Fk_Aluno)
                Dim allrows = tbl.Select("FK_Aluno = " & idAluno)
                ' This stays True only if every grade row has blank Nota10Ano, Nota11Ano,
                ' Nota12Ano and NotaFinal and a NotaExame of 0 or missing. For example, a single
                ' row with Nota11Ano "14" keeps all of that student's qualifications.
                Dim semNotasTodo = True

                For Each dr In allrows
                    If Trim(dr.Try(Of String)("Nota10Ano", "")) <> "" Then semNotasTodo = False
                    If Trim(dr.Try(Of String)("Nota11Ano", "")) <> "" Then semNotasTodo = False
                    If Trim(dr.Try(Of String)("Nota12Ano", "")) <> "" Then semNotasTodo = False
                    ' NotaExame is compared as a number, so a missing value counts as 0, while the
                    ' other grades are compared as trimmed text.
                    If dr.Try("NotaExame", 0) <> 0 Then semNotasTodo = False
                    If Trim(dr.Try(Of String)("NotaFinal", "")) <> "" Then semNotasTodo = False
                Next

                If semNotasTodo Then
                    ToDeleteListHabSecs.AddRange(allrows.Distinct("PK_HabilitacoesSecundario"))
                End If
            Next

            ' Grade rows go first so no grade row is left pointing at a deleted qualification.
            DALIDENT.DB.Delete.From(HabilitacoesSecundarioNota.Schema).Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).In(ToDeleteListHabSecs).Execute
            DALIDENT.DB.Delete.From(HabilitacoesSecundario.Schema).Where(HabilitacoesSecundario.Columns.Pk_HabilitacoesSecundario).In(ToDeleteListHabSecs).Execute
        End Sub
        'colocar notas '0' em ''
        Public Sub ApagaZerosDasHabilitacoes()
            ' Five updates run in one batch, each turning a grade stored exactly as '0' into ''.
            ' Values such as '00' or ' 0' are untouched. Running this first lets the ''
            ' comparisons in ApagarFormacaoCivicaHabilitacoes also match rows that held '0'.
            Dim qr = "UPDATE " & DALIDENT.Tables.HabilitacoesSecundarioNota & " SET " & HabilitacoesSecundarioNota.Columns.Nota10Ano & " = '' WHERE " & HabilitacoesSecundarioNota.Columns.Nota10Ano & " = '0'; "
            qr += "UPDATE " & DALIDENT.Tables.HabilitacoesSecundarioNota & " SET " & HabilitacoesSecundarioNota.Columns.Nota11Ano & " = '' WHERE " & HabilitacoesSecundarioNota.Columns.Nota11Ano & " = '0'; "
            qr += "UPDATE " & DALIDENT.Tables.HabilitacoesSecundarioNota & " SET " & HabilitacoesSecundarioNota.Columns.Nota12Ano & " = '' WHERE " & HabilitacoesSecundarioNota.Columns.Nota12Ano & " = '0'; "
            qr += "UPDATE " & DALIDENT.Tables.HabilitacoesSecundarioNota & " SET " & HabilitacoesSecundarioNota.Columns.NotaFinal & " = '' WHERE " & HabilitacoesSecundarioNota.Columns.NotaFinal & " = '0'; "
            qr += "UPDATE " & DALIDENT.Tables.HabilitacoesSecundarioNota & " SET " & HabilitacoesSecundarioNota.Columns.NotaExame & " = '' WHERE " & HabilitacoesSecundarioNota.Columns.NotaExame & " = '0'; "
            SQL.X(BdItem.Secundario, qr, SQL.EmptyParam)
        End Sub
        Public Sub ApagaHabilitacoesSemDisciplinas()
            ' With the LEFT JOIN, the grade key is NULL only for qualifications with no grade rows
            ' at all, and only those are deleted.
            Dim qr = "DELETE " & DALIDENT.Tables.HabilitacoesSecundario & " FROM " & DALIDENT.Tables.HabilitacoesSecundario & _
                " LEFT JOIN " & DALIDENT.Tables.HabilitacoesSecundarioNota & _
                " ON " & HabilitacoesSecundario.Columns.Pk_HabilitacoesSecundario & " = " & HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario & _
                " WHERE " & HabilitacoesSecundarioNota.Columns.Pk_HabilitacoesSecundarioNotas & " IS NULL"
            SQL.X(BdItem.Secundario, qr, SQL.EmptyParam)
        End Sub

        ''' <summary>
        ''' Returns every qualification of the student found by process number, active or not.
        ''' </summary>
        Function DaHabilitacoesBDLike(nProcesso As Integer) As List(Of HabilitacoesSecundario)
            Dim aluno = New IdentAluno(IdentAluno.Columns.NumeroProcesso, nProcesso)
            Return New HabilitacoesSecundarioCollection().Where(HabilitacoesSecundario.Columns.Fk_Aluno, aluno.Pk_IdentAluno).Load.GetList
        End Function
        Function DaCursoHabilitacoesAluno(nProcesso As Integer) As List(Of Curso)
            Dim aluno = New IdentAluno(IdentAluno.Columns.NumeroProcesso, nProcesso)
            Dim habilitacoes = New HabilitacoesSecundarioCollection().Where(HabilitacoesSecundario.Columns.Fk_Aluno, aluno.Pk_IdentAluno).Load.GetList
            ' Curriculum ids are made distinct and matched against Curso.Pk_Curso, so a curriculum
            ' shared by several qualifications yields one course.
            Dim idsCursos = habilitacoes.Distinct(HabilitacoesSecundario.Columns.Fk_Curriculo)
            Return New CursoCollection().Where(Curso.Columns.Pk_Curso, SubSonic.Comparison.In, idsCursos).Load.GetList
        End Function


        ''' <summary>
        ''' Grade rows are deleted before the qualification itself, as in the other delete routines.
        ''' </summary>
        Sub ApagaHabilitacao(idHabilitacao As Integer)
            DALIDENT.DB.Delete.From(HabilitacoesSecundarioNota.Schema).Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(idHabilitacao).Execute
            DALIDENT.DB.Delete.From(HabilitacoesSecundario.Schema).Where(HabilitacoesSecundario.Columns.Pk_HabilitacoesSecundario).IsEqualTo(idHabilitacao).Execute

        End Sub
        ''' <summary>
        ''' Every qualification of the same student is first set inactive and batch-saved. The
        ''' chosen one is then saved with the requested state. Because that save comes last, its
        ''' value wins even though col also contains it, and state False leaves the student with
        ''' none active.
        ''' </summary>
        Sub GuardaActivacao(idHabilitacao As Integer, state As Boolean)
            Dim habilitacao = New HabilitacoesSecundario(idHabilitacao)

            Dim col = New HabilitacoesSecundarioCollection().Where(HabilitacoesSecundario.Columns.Fk_Aluno, habilitacao.Fk_Aluno).Load

            For Each hab In col
                hab.Activo = False
            Next
            col.BatchSave()

            habilitacao.Activo = state
            habilitacao.Save()
        End Sub

        Public Sub ApagarFormacaoCivicaHabilitacoes()
            ' Only official courses whose Codigo_Interno is in the given list are selected.
            Dim cursos = DALENSINOBASICO.DB.Select().From(Curso.Schema).Where(Curso.Columns.CursoOficial).IsNotEqualTo(0).And(Curso.Columns.Codigo_Interno).In({278, 279, 280, 281}).ExecuteAsCollection(Of CursoCollection)

            Dim l = cursos.Distinct(Curso.Columns.Pk_Curso)
            ' Deletes only grade rows of those curricula whose disciplines are 11 or 9 and whose
            ' five grade fields all equal ''. NULL grades do not match ''. Parent qualifications
            ' stay, and any left without grades can then be removed by
            ' ApagaHabilitacoesSemDisciplinas.
            Dim qr = "DELETE " & DALIDENT.Tables.HabilitacoesSecundarioNota & " FROM " & DALIDENT.Tables.HabilitacoesSecundarioNota & " JOIN " & DALIDENT.Tables.HabilitacoesSecundario & " ON " & HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario & " = " & HabilitacoesSecundario.Columns.Pk_HabilitacoesSecundario & " WHERE " & HabilitacoesSecundario.Columns.Fk_Curriculo & " IN " & su.BuildIN(l, "") & " AND " & HabilitacoesSecundarioNota.Columns.Nota10Ano & " = ''  AND " & HabilitacoesSecundarioNota.Columns.Nota11Ano & " = ''  AND " & HabilitacoesSecundarioNota.Columns.Nota12Ano & " = ''  AND " & HabilitacoesSecundarioNota.Columns.NotaExame & " = ''  AND " & HabilitacoesSecundarioNota.Columns.NotaFinal & " = ''  AND " & HabilitacoesSecundarioNota.Columns.Fk_Disciplina & " IN (11, 9)"
            SQL.X(BdItem.Secundario, qr, SQL.EmptyParam)
        End Sub

#End Region

    End Class
End Namespace
