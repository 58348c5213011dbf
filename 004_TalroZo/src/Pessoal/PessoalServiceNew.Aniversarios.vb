' Sends birthday emails to active staff, records every attempt in E_EmailAniversario and also
' gathers several unrelated staff-data queries and updates. EnviaEmailsAniversarios reads the mail
' settings, selects today's birthdays, skips anyone already logged as sent today, and sends each
' email. It writes one record per attempt through SaveEmailEnviadoAniversario and can send a
' summary afterwards. GetEmailsEnviadosAniversarios reads those records back by year, and
' CheckEnvioEmailAniversarioComHoraConfig exposes the scheduling settings. The remaining members
' cover a salary lookup by index, a name-existence check, school-material records kept as
' soft-deleted versions, a bulk salary change that logs before each update, and a group code
' lookup.
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonicHelper.ConnString

Namespace Pessoal
Partial Public Class PessoalServiceNew


    ''' <summary>
    ''' Can run more than once on the same day: a person is skipped only when a successful send for
    ''' today is already on record, so failed or unattempted recipients are retried on the next run.
    ''' </summary>
    Public Sub EnviaEmailsAniversarios(UtilizadorLOG As String)
        Dim EmailService As New TalroZo.EMAIL.EmailService
        Dim _config As New Config(1)
        Dim _escola As New Escola(1)
        ' Each of the five required settings (SMTP host, login, password, subject, body) is
        ' checked in turn; if any is DBNull or empty, the routine ends silently before querying
        ' anything or writing any record.
        If _config.Smtp Is DBNull.Value OrElse _config.Smtp = "" Then
            Exit Sub
        End If
        If _config.LoginContaMail Is DBNull.Value OrElse _config.LoginContaMail = "" Then
            Exit Sub
        End If
        If _config.PasswContaMail Is DBNull.Value OrElse _config.PasswContaMail = "" Then
            Exit Sub
        End If
        If _config.Aniversario_Assunto Is DBNull.Value OrElse _config.Aniversario_Assunto = "" Then
            Exit Sub
        End If
        If _config.Aniversario_Texto Is DBNull.Value OrElse _config.Aniversario_Texto = "" Then
            Exit Sub
        End If
        Dim LAnexos As New List(Of BriteRix.DALDTOs.DTOAnexoEmail)
        ' The attachment is added only when GetDadosAnexoEmail returns a non-empty name. Otherwise
        ' the list stays empty and the emails go out without attachments.
        Dim Anexo As BriteRix.DALDTOs.DTOAnexoEmail = (New ConfiguracoesService).GetDadosAnexoEmail
        If Anexo.Nome_Anexo <> "" Then
            LAnexos.Add(Anexo)
        End If
        Dim EmailDe As String = _escola.Email
        Dim EmailCC As String = ""
        ' The alternative sender goes to the mail service as the CC address. The records saved
        ' later store Aniversario_EmailCC in their CC column instead.
        If Not _config.RemetenteAlternativoEmail Is Nothing Then
            EmailCC = _config.RemetenteAlternativoEmail
        End If
        Dim SQLCmd As String
        SQLCmd = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Data_NasColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName & ", "
        SQLCmd += DALPESSOAL.Pessoal.EmailColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
        SQLCmd += "FROM  " & Tables.Pessoal & " "
        ' Inactive and deleted staff are excluded, with NULL counted as inactive or not deleted. A
        ' birth date matches only when both its month and its day equal today's, so a 29 February
        ' birth date is picked up only in leap years.
        SQLCmd += "WHERE (ISNULL(" & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & ",0) <> 0) And (ISNULL(" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & ",0) = 0) And (Month(" & DALPESSOAL.Pessoal.Data_NasColumn.QualifiedName & ") = @Month) And (DAY(" & DALPESSOAL.Pessoal.Data_NasColumn.QualifiedName & ") = @Day) "
        SQLCmd += "ORDER BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName
        Dim DtPessoal As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, SQLCmd, SQL.Parameter(Of Int32)("Month", Today.Month), New SqlClient.SqlParameter() {SQL.Parameter(Of Int32)("Day", Today.Day)})
        ' With no birthdays today, nothing is sent and no records are written.
        If DtPessoal.Rows.Count = 0 Then
            Exit Sub
        End If
        Dim Util As New GLOBAL_.UtilService
        SQLCmd = "SELECT " & E_EmailAniversario.Pk_EmailAniversarioColumn.QualifiedName & ", " & E_EmailAniversario.Fk_PessoalColumn.QualifiedName & " "
        SQLCmd += "FROM " & Tables.E_EmailAniversario & " "
        ' Loads today's successful sends only. Rows with EnvioComSucesso false or NULL are
        ' ignored, which is what allows failed sends to be retried.
        SQLCmd += "WHERE (" & Util.SQLDateEqual(E_EmailAniversario.Columns.Dia, "@Data") & ") And (ISNULL(" & E_EmailAniversario.EnvioComSucessoColumn.QualifiedName & ",0) <> 0) "
        Dim DtEmailsEnviados As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, SQLCmd, SQL.Parameter(Of Date)("Data", Today.Date))

        'PESSOAL A QUEM O EMAIL FOI ENVIADO COM SUCESSO: tuple com NumProc, Nome, DocenteOuNao
        Dim LPessoalEmailNaoEnviado As New List(Of Tuple(Of Int32, String, String))
        For Each DRPessoal As DataRow In DtPessoal.Rows
            Dim FKPessoal As Int32 = DRPessoal.Try("Pk_Pessoal", 0)
            ' Skips a person who already has a successful record for today, so repeated runs don't
            ' send a duplicate email.
            If DtEmailsEnviados.Select("Fk_Pessoal = " & FKPessoal & "").Length > 0 Then
                Continue For
            End If
            ' The institutional address is preferred; the personal one is used only when the
            ' institutional address is blank after trimming.
            Dim EmailPara As String = DRPessoal.Try(Of String)("EmailInstitucional", "")
            If Trim(EmailPara) = "" Then
                EmailPara = DRPessoal.Try(Of String)("Email", "")
            End If
            ' A missing address is still logged as a failed attempt with a reason text. No email
            ' is sent, and the person is tried again on the next run.
            If EmailPara = "" Then
                SaveEmailEnviadoAniversario(FKPessoal, Today.Date, EmailDe, "", _config.Aniversario_EmailCC, False, "Email não preenchido", UtilizadorLOG)
                Continue For
            End If
            ' Only a loose format check: any address containing both "@" and "." passes. Anything
            ' else is logged as invalid without contacting the server.
            If Not EmailPara.Contains("@") OrElse Not EmailPara.Contains(".") Then
                SaveEmailEnviadoAniversario(FKPessoal, Today.Date, EmailDe, EmailPara, _config.Aniversario_EmailCC, False, "Email inválido", UtilizadorLOG)
                Continue For
            End If
            Dim EnvioResult As String = ""
            EnvioResult = EmailService.SendEmailComAnexos_V2(_escola.NomeEscolaImpressao, _config.Smtp, _config.LoginContaMail, _config.PasswContaMail, _config.PortaSMTP, _config.AutenticacaoMail, _config.Aniversario_Assunto, EmailDe, EmailPara, _config.Aniversario_Texto, LAnexos, EmailCC, EmailDe, Nothing)
            ' The mail service's return string decides the outcome: an empty string counts as
            ' success, and any other text is saved as the error message.
            Dim EnvioComSucesso As Boolean = EnvioResult = ""
            If EnvioComSucesso Then
                ' Only people whose send succeeded are added here, as (Numproc, Nome, Docente), to
                ' be listed in the summary email.
                LPessoalEmailNaoEnviado.Add(Tuple.Create(Of Int32, String, String)(DRPessoal.Try("Numproc", 0), DRPessoal.Try(Of String)("Nome", ""), DRPessoal.Try(Of String)("Docente", "")))
            End If
            ' One record is written for every attempt that reaches the server, whether it
            ' succeeded or failed, with the service's text as the error.
            SaveEmailEnviadoAniversario(FKPessoal, Today.Date, EmailDe, EmailPara, _config.Aniversario_EmailCC, EnvioComSucesso, EnvioResult, UtilizadorLOG)
        Next

        ' The summary goes out only if at least one send succeeded in this run and
        ' Aniversario_EmailCC is filled. Its result is not recorded anywhere.
        If LPessoalEmailNaoEnviado.Count > 0 AndAlso _config.Aniversario_EmailCC <> "" Then
            Dim TextoEmailCC As String = "Email de aniversário enviado para o(s) seguinte(s) destinatário(s): " & vbCrLf & vbCrLf
            For Each item In LPessoalEmailNaoEnviado
                ' Each line shows number and name and reads "(Docente)" only when the trimmed
                ' Docente value is exactly "S". Any other value, including empty, reads "(Não
                ' Docente)".
                TextoEmailCC += "  » " & item.Item1 & " - " & item.Item2 & " " & If(Trim(item.Item3) = "S", "(Docente)", "(Não Docente)") & vbCrLf
            Next
            TextoEmailCC += vbCrLf & _config.Aniversario_Texto
            Dim EnvioResult As String = EmailService.SendEmailComAnexos_V2(_escola.NomeEscolaImpressao, _config.Smtp, _config.LoginContaMail, _config.PasswContaMail, _config.PortaSMTP, _config.AutenticacaoMail, _config.Aniversario_Assunto, EmailDe, _config.Aniversario_EmailCC, TextoEmailCC, LAnexos, EmailCC, EmailDe, Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Inserts a new record on every call and never updates an existing one. This means one person
    ''' can accumulate several rows for the same day across retries.
    ''' </summary>
    Public Sub SaveEmailEnviadoAniversario(FKPessoal As Int32, Dia As Date, EmailDe As String, EmailPara As String, EmailCC As String, EnvioSucesso As Boolean, ErroEnvio As String, UtilizadorLOG As String)
        Dim Db As New E_EmailAniversario
        Db.Fk_Pessoal = FKPessoal
        Db.Dia = Dia.Date
        Db.EmailDe = EmailDe
        Db.EmailPara = EmailPara
        Db.EmailCC = EmailCC
        Db.EnvioComSucesso = EnvioSucesso
        ' Truncates the error text to 5000 characters before saving; shorter texts are stored
        ' unchanged.
        Db.ErroEnvio = Left(ErroEnvio, 5000)
        Db.Save(UtilizadorLOG)
    End Sub
    ''' <summary>
    ''' A year of 0 returns an empty list without querying. Otherwise it returns every attempt,
    ''' successful or failed, whose Dia falls in that year, ordered by staff name.
    ''' </summary>
    Public Function GetEmailsEnviadosAniversarios(Ano As Int32) As List(Of BriteRix.DALDTOs.DTOEmailEnviado)
        Dim Lista As New List(Of BriteRix.DALDTOs.DTOEmailEnviado)
        If Ano = 0 Then
            Return Lista
        End If
        Dim SQLCmd As String
        SQLCmd = "SELECT " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & E_EmailAniversario.EmailCCColumn.QualifiedName & ", " & E_EmailAniversario.DiaColumn.QualifiedName & ", "
        SQLCmd += E_EmailAniversario.EnvioComSucessoColumn.QualifiedName & ", " & E_EmailAniversario.ErroEnvioColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & E_EmailAniversario.CreatedOnColumn.QualifiedName & " "
        SQLCmd += "FROM " & Tables.E_EmailAniversario & " INNER JOIN "
        SQLCmd += Tables.Pessoal & " ON " & E_EmailAniversario.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        SQLCmd += "WHERE (Year(" & E_EmailAniversario.DiaColumn.QualifiedName & ") = @Ano) "
        SQLCmd += "ORDER BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "
        Dim Dt As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, SQLCmd, SQL.Parameter(Of Int32)("Ano", Ano))
        For Each Dr As DataRow In Dt.Rows
            ' Missing dates fall back to a fixed default date, and Dia is formatted as a
            ' zero-padded dd/mm/yyyy string. The zeros, empty strings and Nothing passed in are
            ' fixed values, not read from the row.
            Lista.Add(New BriteRix.DALDTOs.DTOEmailEnviado(0, Dr.Try(Of String)("Docente", ""), Dr.Try("NumProc", 0), 0, 0, Dr.Try(Of Date)("CreatedON", #1/1/1900#), Dr.Try(Of Date)("Dia", #1/1/1900#).To_ddmmyyyy_ZeroPadded, Dr.Try(Of String)("EmailCC", ""), "", "", Dr.Try(Of String)("Nome", ""), Dr.Try(Of Boolean)("EnvioComSucesso", False), Dr.Try(Of String)("ErroEnvio", ""), Nothing, 0))
        Next
        Return Lista
    End Function
    ''' <summary>
    ''' Returns (scheduled-send flag, send hour text). While the flag has no stored value the result
    ''' is (False, ""). The hour is filled only when the flag is true and the stored hour is not
    ''' DBNull.
    ''' </summary>
    Public Function CheckEnvioEmailAniversarioComHoraConfig() As Tuple(Of Boolean, String)
        Dim _config As New Config(1)
        Dim EnvioEmailAniversarioComHoraConfig As Boolean = False
        Dim EmailAniversarioHoraEnvio As String = ""
        If _config.EmailAniversarioConfigHoraHasValue Then
            EnvioEmailAniversarioComHoraConfig = _config.EmailAniversarioConfigHora
            If EnvioEmailAniversarioComHoraConfig Then
                If Not _config.EmailAniversarioHoraEnvio Is DBNull.Value Then
                    EmailAniversarioHoraEnvio = _config.EmailAniversarioHoraEnvio
                End If
            End If
        End If
        Return Tuple.Create(Of Boolean, String)(EnvioEmailAniversarioComHoraConfig, EmailAniversarioHoraEnvio)
    End Function

    ''' <summary>
    ''' Reads the salary for an index within the "D" group of category -10, ignoring rows marked as
    ''' additional. Only the first matching row is used.
    ''' </summary>
    Public Function GetVencimentoDoIndice_D(Indice As Int32) As Double
        Dim SQLCmd As String = "SELECT " & Escalo.VencimentoColumn.QualifiedName & " "
        SQLCmd += "FROM " & Tables.Escalo & " INNER JOIN "
        SQLCmd += Tables.GrupoEscalao & " ON " & Escalo.IDGrupoEscalaoColumn.QualifiedName & " = " & GrupoEscalao.Pk_GrupoEscalaoColumn.QualifiedName & " "
        SQLCmd += "WHERE (" & GrupoEscalao.PessoalColumn.QualifiedName & " = 'D') AND (" & GrupoEscalao.IDCategoriaColumn.QualifiedName & " = - 10) AND (" & Escalo.IndiceColumn.QualifiedName & " = @Indice) "
        SQLCmd += "AND (" & Escalo.AdicionalColumn.QualifiedName & " = 0) "
        Dim Dt As DataTable = SQL.Q(BdItem.Dal_Pessoal, SQLCmd, SQL.Parameter(Of Int32)("Indice", Indice))
        ' When no row matches, five specific indices return fixed amounts and any other index
        ' returns 0, so a caller can't tell a missing entry from a zero salary.
        If Dt.Rows.Count = 0 Then
            Select Case Indice
                Case 167
                    Return 1770.69
                Case 151
                    Return 1621.97
                Case 126
                    Return 1389.59
                Case 112
                    Return 1259.46
                Case 89
                    Return 1045.68
            End Select
            Return 0
        End If
        Return Dt.Rows(0).Try(Of Double)("Vencimento", 0)
    End Function

    ''' <summary>
    ''' Returns the names from LNomes that already belong to non-deleted staff. The IN list is built
    ''' as text by BuildIN, not passed as parameters.
    ''' </summary>
    Public Function GetNomesJaExistentes(LNomes As List(Of String)) As List(Of String)
        Dim SQLCmd As String = "SELECT " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "
        SQLCmd += "FROM " & Tables.Pessoal & " "
        SQLCmd += "WHERE (" & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LNomes) & ") "
        SQLCmd += "AND (isnull(" & GALMELIODal.DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & ",0) = 0) "
        Dim Dt As DataTable = SQL.Q(BdItem.Dal_Pessoal, SQLCmd, SQL.EmptyParam)
        If Dt.Rows.Count = 0 Then
            Return New List(Of String)
        End If
        Return Dt.ColumnAsList(Of String)("Nome")
    End Function


    ''' <summary>
    ''' The material record type is compared through its enum description text. The school-year
    ''' filter is applied only when AnoLetivoCivil is not empty, even though the parameter is always
    ''' supplied.
    ''' </summary>
    Public Function GetMaterialEscola(FKPessoal As Int32, AnoLetivoCivil As String, TipoRegisto As DALDTOsPESSOAL.TipoRegistoMaterialEscola) As List(Of DALDTOsPESSOAL.DTOPessoalMaterialEscola)
        Dim Lista As New List(Of DALDTOsPESSOAL.DTOPessoalMaterialEscola)
        Dim SQLCmd As String = "SELECT * FROM " & Tables.PessoalMaterialEscola & " "
        SQLCmd += "WHERE (" & PessoalMaterialEscola.Fk_PessoalColumn.QualifiedName & " = " & FKPessoal & ") AND (" & PessoalMaterialEscola.TipoRegistoColumn.QualifiedName & " = '" & TipoRegisto.GetDescription() & "') "
        SQLCmd += "AND (" & PessoalMaterialEscola.DeletedOnColumn.QualifiedName & " IS NULL) "
        If AnoLetivoCivil <> "" Then
            SQLCmd += "AND (" & PessoalMaterialEscola.AnoLetivoCivilColumn.QualifiedName & " = @AnoLetivoCivil) "
        End If
        Dim Dt As DataTable = SQL.Q(BdItem.Dal_Pessoal, SQLCmd, SQL.Parameter(Of String)("AnoLetivoCivil", AnoLetivoCivil))
        For Each Dr As DataRow In Dt.Rows
            Dim BeneficiaMaterial As DALDTOsPESSOAL.BeneficioMaterialEscola = DALDTOsPESSOAL.BeneficioMaterialEscola.PorPreencher
            ' Stored codes 1, 2 and 3 map to Prescindiu, Sim and Não. Any other value, including
            ' NULL read as 0, leaves PorPreencher.
            Select Case Dr.Try(Of Int32)("BeneficiaMaterial", 0)
                Case 1
                    BeneficiaMaterial = DALDTOsPESSOAL.BeneficioMaterialEscola.Prescindiu
                Case 2
                    BeneficiaMaterial = DALDTOsPESSOAL.BeneficioMaterialEscola.Sim
                Case 3
                    BeneficiaMaterial = DALDTOsPESSOAL.BeneficioMaterialEscola.Não
            End Select
            Dim DataRecebeu As String = ""
            Dim DataDevolveu As String = ""
            ' A date read as year 1900 (the fallback for NULL) is treated as absent and yields an
            ' empty string rather than a formatted date.
            If Dr.Try(Of Date)("DiaRecebeuMaterial", #1/1/1900#).Year <> 1900 Then
                DataRecebeu = Dr.Try(Of Date)("DiaRecebeuMaterial", #1/1/1900#).To_ddmmyyyy_ZeroPadded
            End If
            If Dr.Try(Of Date)("DiaDevolveuMaterial", #1/1/1900#).Year <> 1900 Then
                DataDevolveu = Dr.Try(Of Date)("DiaDevolveuMaterial", #1/1/1900#).To_ddmmyyyy_ZeroPadded
            End If
            ' Each DTO carries the caller's AnoLetivoCivil and TipoRegisto rather than the row's
            ' values, so with an empty year filter every DTO reports an empty year.
            Lista.Add(New DALDTOsPESSOAL.DTOPessoalMaterialEscola(Dr.Try(Of Int32)("PK_PessoalMaterialEscola", 0), TipoRegisto, AnoLetivoCivil, BeneficiaMaterial, DataRecebeu, DataDevolveu))
        Next
        Return Lista
    End Function
    ''' <summary>
    ''' Keeps history by versioning: an existing record whose year, benefit or either date changed
    ''' is soft-deleted and replaced by a new row. An unchanged record is saved again in place, and
    ''' a PK of 0 always creates a new row.
    ''' </summary>
    Public Sub SaveMaterialEscola(FKPessoal As Int32, Ldto As List(Of DALDTOsPESSOAL.DTOPessoalMaterialEscola), UtilizadorLOG As String)
        For Each dto In Ldto
            Dim Db As New PessoalMaterialEscola(dto._PKPessoalMaterialEscola)
            If dto._PKPessoalMaterialEscola <> 0 Then
                Dim DataRecebeuRegistada As String = ""
                If Db.DiaRecebeuMaterialHasValue Then
                    DataRecebeuRegistada = Db.DiaRecebeuMaterial.To_ddmmyyyy_ZeroPadded
                End If
                Dim DataEntregueRegistada As String = ""
                If Db.DiaDevolveuMaterialHasValue Then
                    DataEntregueRegistada = Db.DiaDevolveuMaterial.To_ddmmyyyy_ZeroPadded
                End If
                ' Dates are compared as zero-padded dd/mm/yyyy strings, so the DTO must use that
                ' same format or an unchanged record will be treated as changed and versioned.
                If Db.AnoLetivoCivil <> dto._AnoLetivoCivil OrElse Db.BeneficiaMaterial <> dto._BeneficiaMaterial OrElse DataRecebeuRegistada <> dto._DataRecebeuMaterial OrElse DataEntregueRegistada <> dto._DataEntregouMaterial Then
                    Db.DeletedOn = Date.Now
                    Db.DeletedBy = UtilizadorLOG
                    Db.Save(UtilizadorLOG)
                    ' After the old row is marked deleted, a fresh object with key 0 makes the
                    ' field assignments below insert a new row instead of changing the deleted
                    ' one.
                    Db = New PessoalMaterialEscola(0)
                End If
            End If
            Db.Fk_Pessoal = FKPessoal
            Db.AnoLetivoCivil = dto._AnoLetivoCivil
            Db.TipoRegisto = dto._TipoRegisto.GetDescription
            Db.BeneficiaMaterial = dto._BeneficiaMaterial
            ' A date string shorter than 8 characters, including an empty one, clears the stored
            ' date. Longer strings are parsed by CDateMinha with the time part dropped.
            If Len(dto._DataRecebeuMaterial) >= 8 Then
                Db.DiaRecebeuMaterial = GLOBAL_.UtilService.CDateMinha(dto._DataRecebeuMaterial).Date
            Else
                Db.DiaRecebeuMaterialHasValue = False
            End If
            If Len(dto._DataEntregouMaterial) >= 8 Then
                Db.DiaDevolveuMaterial = GLOBAL_.UtilService.CDateMinha(dto._DataEntregouMaterial).Date
            Else
                Db.DiaDevolveuMaterialHasValue = False
            End If
            Db.Save(UtilizadorLOG)
        Next
    End Sub

    ''' <summary>
    ''' Changes the salary of every scale row matching category, index and level whose current
    ''' salary differs from NovoValor. Rows already at that value aren't selected, so they get
    ''' neither a log entry nor an update.
    ''' </summary>
    Public Sub UpdateValoresTabelaEscaloes(Nivel As String, CategoriaProf As String, Indice As Int32, NovoValor As Double, UtilizadorLOG As String)
        Dim SQLCmd As String = "SELECT Escaloes.PK_Escaloes, Escaloes.Escalao, Escaloes.Indice, Escaloes.Anos, Escaloes.Vencimento "
        SQLCmd += "FROM Escaloes INNER JOIN "
        SQLCmd += "GrupoEscalao ON Escaloes.IDGrupoEscalao = GrupoEscalao.PK_GrupoEscalao INNER JOIN "
        SQLCmd += "CategoriaProfissional ON GrupoEscalao.IDCategoria = CategoriaProfissional.PK_CategoriaProfissional "
        SQLCmd += "WHERE (CategoriaProfissional.CATEGORIA = @CategoriaProf) AND (Escaloes.Indice = @Indice) AND (Escaloes.Escalao = @Nivel) AND (Escaloes.Vencimento <> @NovoValor) "
        ' NovoValor is turned into text with the current culture and any comma is replaced by a
        ' dot. For example, 1045.68 formatted as "1045,68" under a comma-decimal culture is sent
        ' as "1045.68".
        Dim Dt As DataTable = SQL.Q(BdItem.Dal_Pessoal, SQLCmd, SQL.Parameter(Of String)("CategoriaProf", CategoriaProf), New SqlClient.SqlParameter() {SQL.Parameter(Of Int32)("Indice", Indice), SQL.Parameter(Of String)("Nivel", Nivel), SQL.Parameter(Of String)("NovoValor", Replace(NovoValor, ",", "."))})
        If Dt.Rows.Count = 0 Then
            Exit Sub
        End If
        For Each Dr As DataRow In Dt.Rows
            Dim PK As Int32 = Dr.Try(Of Int32)("PK_Escaloes", 0)
            Dim VencimentoRegistado As Double = Dr.Try(Of Double)("Vencimento", 0)
            Dim Texto As String = "Atualizou PK:" & PK & "; Categoria:" & CategoriaProf & "; Nivel:" & Nivel & "; De:" & Replace(VencimentoRegistado, ",", ".") & "; Para:" & Replace(NovoValor, ",", ".")
            ' A D_LOG row with the old and new salary is inserted before each update. If the
            ' update then fails, the log row already exists.
            SQLCmd = "INSERT INTO D_LOG (AnoEconomico, TipoLOG, RegistoLOG, AnexoLOG, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
            SQLCmd += "VALUES (@Year, 'ATUALIZACAO EM MASSA TABELA ESCALOES ND', @Texto, NULL, GETDATE(), @UtilizadorLOG, GETDATE(), @UtilizadorLOG)"
            SQL.X(SubsonicProviderHelpers.Pessoal, SQLCmd, SQL.Parameter(Of Int32)("Year", Today.Year), New SqlClient.SqlParameter() {SQL.Parameter(Of String)("Texto", Texto), SQL.Parameter(Of String)("UtilizadorLOG", UtilizadorLOG)})
            SQLCmd = "UPDATE Escaloes SET Vencimento = @NovoValor WHERE (PK_Escaloes = @PK) "
            SQL.X(SubsonicProviderHelpers.Pessoal, SQLCmd, SQL.Parameter(Of String)("NovoValor", Replace(NovoValor, ",", ".")), New SqlClient.SqlParameter() {SQL.Parameter(Of Int32)("PK", PK)})
        Next
    End Sub


    ''' <summary>
    ''' The dance code takes precedence: its group's Sigla is returned when a record with that
    ''' CodGrupo exists. The music code is tried only after that, and "" is returned when both are
    ''' blank or neither is found.
    ''' </summary>
    Public Function GetCodigoGrupoDanca_Musica(CodigoGrupoDanca As String, CodigoGrupoMusica As String) As String
        If Trim(CodigoGrupoDanca) <> "" Then
            Dim _MeGrupoDancad As New Me_GrupoDocenciaDanca(Me_GrupoDocenciaDanca.Columns.CodGrupo, CodigoGrupoDanca)
            ' IsNew stays true when no record with that code was loaded, so the lookup falls
            ' through to the next check.
            If Not _MeGrupoDancad.IsNew Then
                Return _MeGrupoDancad.Sigla
            End If
        End If
        If Trim(CodigoGrupoMusica) <> "" Then
            Dim _MeGrupoDocenciaMusica As New Me_GrupoDocenciaMusica(Me_GrupoDocenciaMusica.Columns.CodGrupo, CodigoGrupoMusica)
            If Not _MeGrupoDocenciaMusica.IsNew Then
                Return _MeGrupoDocenciaMusica.Sigla
            End If
        End If
        Return ""
    End Function

End Class
End Namespace
