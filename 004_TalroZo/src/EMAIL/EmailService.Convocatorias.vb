Imports BriteRix.DALDTOs

Namespace EMAIL
Partial Public Class EmailService

    ''' <summary>
    ''' The class council's convocation of a regular class's minute (acta of the basic-education
    ''' database, its class through the meeting calendar): to the class's teachers, the council's
    ''' president and secretary, as the shared EnviaConvocatoriaAosProfsDaTurma writes it for the
    ''' vocational classes, sent from the school's address and recorded among the sent e-mails
    ''' (MenuOrigemEnvio as its programme). Returns "" when sent, else the error text.
    ''' </summary>
    Public Overloads Function EnviaConvocatoriaAosProfsDaTurma(pkActa As Integer, smtp As String, login As String, pass As String, ssl As Boolean, porta As String,
                                                               emailEscola As String, fkUtilizador As Integer, user As String, ip As String, menuOrigemEnvio As String) As String
        Dim acta As New InovarDal.DALENSINOBASICO.EquipaPedagogicaActa(pkActa)
        ' A key with no record leaves the acta new, and the formatted text is returned without
        ' sending; key 7 gives " Ata inválida (ID=7)".
        If acta.IsNew Then Return " Ata inválida (ID={0})".FormatWith(pkActa)
        ' Here the class is reached through the acta's meeting-calendar entry. The vocational
        ' overload reads it straight from the acta.
        Dim turma As New InovarDal.DALENSINOBASICO.Turma(New InovarDal.DALENSINOBASICO.CalendarioReunio(acta.Fk_CalendarioReunioes).Fk_Turma)

        ' Teachers of every curricular offer of the class, joined through the offer's shift, whose
        ' teacher link has Activo not 0; Distinct on Fk_Professor keeps each teacher once.
        Dim idsProfessores = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).
            From(InovarDal.DALENSINOBASICO.OfertaProfessor.Schema).
            InnerJoin(InovarDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, InovarDal.DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn).
            InnerJoin(InovarDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, InovarDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
            Where(InovarDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(turma.Pk_Turma).
            And(InovarDal.DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsNotEqualTo(0).
            ExecuteDataSet().Tables(0).Distinct(Of Integer)(InovarDal.DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).ToList()
        ' The president and the secretary are invited even when they do not teach the class.
        idsProfessores.Add(acta.Fk_Presidente)
        idsProfessores.Add(acta.Fk_Secretario)
        ' A 0 key (no president or secretary set) is dropped, and Distinct means a teacher who is
        ' also president gets one lookup and one address.
        Dim emails = idsProfessores.Where(Function(x) x <> 0).Distinct().Select(Function(x) New InovarDal.DALIDENT.Professor(x).Email).ToList()
        ' Becomes the To address in EnviaConvocatoria when it is a valid address; otherwise the
        ' school's address is used.
        Dim emailDirector = New InovarDal.DALIDENT.Professor(turma.Fk_ProfessorDirectorTurma).Email

        ' Only the agenda items of this acta are loaded; the Select runs when TextoConvocatoria
        ' enumerates it.
        Dim ordem = New InovarDal.DALENSINOBASICO.EquipaPedagogicaActasOrdemTrabalhoCollection().
            Where(InovarDal.DALENSINOBASICO.EquipaPedagogicaActasOrdemTrabalho.Columns.Fk_EquipaPedagogicaActas, acta.Pk_EquipaPedagogicaActas).Load().
            Select(Function(x) x.OrdemTrabalhos)
        Dim texto = TextoConvocatoria(New InovarDal.DALIDENT.NomeAnoEscolar(turma.Fk_Ano).Designacao, turma.Designacao, acta.Data, acta.Hora, ordem)
        ' The class key is recorded as the sent e-mail's class.
        Return EnviaConvocatoria(smtp, login, pass, ssl, porta, emailEscola, emailDirector, emails, texto, turma.Pk_Turma, fkUtilizador, user, ip, menuOrigemEnvio)
    End Function

    ''' <summary>
    ''' The same for a vocational class's minute (the vocational database's acta and class).
    ''' </summary>
    Public Function EnviaConvocatoriaAosProfsDaTurmaProfissional(pkActa As Integer, smtp As String, login As String, pass As String, ssl As Boolean, porta As Integer,
                                                                 emailEscola As String, fkUtilizador As Integer, user As String, ip As String, menuOrigemEnvio As String) As String
        Dim acta As New BriteRix.DAL.EquipaPedagogicaActa(pkActa)
        If acta.IsNew Then Return " Ata inválida (ID={0})".FormatWith(pkActa)
        Dim turma As New BriteRix.DAL.Turma(acta.Fk_Turma)

        ' Addresses come already resolved. Invalid or repeated ones, including those added next,
        ' are filtered by EmailValido and Distinct in EnviaConvocatoria.
        Dim emails = New BriteRix.DAL.ProfessorWebServise().GetListaEmailsProfsDaTurma(acta.Fk_Turma)
        emails.Add(New BriteRix.DALIDENT.Professor(acta.Fk_Presidente).Email)
        emails.Add(New BriteRix.DALIDENT.Professor(acta.Fk_Secretario).Email)
        Dim emailDirector = New BriteRix.DALIDENT.Professor(turma.Fk_ProfessorDirectorTurma).Email

        Dim ordem = New BriteRix.DAL.EquipaPedagogicaActasOrdemTrabalhoCollection().
            Where(BriteRix.DAL.EquipaPedagogicaActasOrdemTrabalho.Columns.Fk_EquipaPedagogicaActas, acta.Pk_EquipaPedagogicaActas).Load().
            Select(Function(x) x.OrdemTrabalhos)
        Dim texto = TextoConvocatoria(New BriteRix.DAL.NomeAnoEscolar(turma.Fk_Ano).Designacao, turma.Designacao, acta.Data, acta.Hora, ordem)
        ' The integer port is turned into text to go through the same sending path as the regular
        ' class.
        Return EnviaConvocatoria(smtp, login, pass, ssl, porta.ToString(), emailEscola, emailDirector, emails, texto, turma.Pk_Turma, fkUtilizador, user, ip, menuOrigemEnvio)
    End Function

    Private Shared Function TextoConvocatoria(ano As String, turma As String, data As Date, hora As String, ordemTrabalhos As IEnumerable(Of String)) As String
        ' For ano "7" and turma "A", the text reads "…Conselho de Turma do 7º A…". The date
        ' follows the current culture's short format.
        Dim texto = "Convocam-se os senhores Professores do Conselho de Turma do " & ano & "º " & turma & " para uma reunião a realizar no dia " &
                    data.ToShortDateString() & ", pelas " & hora & " horas, com a seguinte ordem de trabalhos:" & vbNewLine & vbNewLine
        ' Items are numbered from 1 in enumeration order, e.g. "1 - Avaliação", "2 - Outros". An
        ' empty agenda leaves only the heading.
        Dim num = 1
        For Each item In ordemTrabalhos
            texto &= num & " - " & item & vbNewLine
            num += 1
        Next
        Return texto
    End Function

    ''' <summary>
    ''' Sends the convocation to the class director (the school when the director has no valid
    ''' address) with the teachers in Bcc, from the school's address, and records it.
    ''' </summary>
    Private Function EnviaConvocatoria(smtp As String, login As String, pass As String, ssl As Boolean, porta As String, emailEscola As String,
                                       emailDirector As String, emails As IEnumerable(Of String), texto As String, pkTurma As Integer,
                                       fkUtilizador As Integer, user As String, ip As String, menuOrigemEnvio As String) As String
        Const assunto = "Reunião Conselho de Turma"
        Dim util As New BriteRix.DAL.UtilService
        ' Only valid addresses go to Bcc, each once, so teachers do not see one another's
        ' addresses.
        Dim bcc = emails.Where(Function(x) util.EmailValido(x)).Distinct().ToList()
        Dim para = If(util.EmailValido(emailDirector), emailDirector, emailEscola)
        ' The school's address is passed as both sender and reply-to. The empty display name sends
        ' the sender without a name.
        Dim erro = SendEmail(smtp, login, pass, assunto, emailEscola, para, texto, ssl, porta, "", emailEscola, bcc)

        ' The record is written whether or not the send failed. EmailPara is the To address
        ' followed by the Bcc list joined by ";", and success is an empty error text.
        Dim enviado As New DTOEmailEnviado(0, menuOrigemEnvio, pkTurma, 0, 0, Now.ToString(), emailEscola, String.Join(";", {para}.Concat(bcc)),
                                           assunto, texto, para, erro = "", erro, New List(Of DTOAnexoEmail), 0)
        ' The user type is saved as "".
        GravaEmailEnviado(enviado, fkUtilizador, "", ip, user)
        ' "" means sent; any other value is the SMTP error message.
        Return erro
    End Function

End Class
End Namespace
