' Runs fixed data checks against the Pessoal and Desktop databases and adds a report line for each
' mismatch. The report is emailed only when it is not empty. Run builds the text and calls Send,
' which wraps it in HTML with the school's name, its NIF and the application's revision.
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports MilaLia.Core
Imports MilaLia.Core.Extensions

Namespace Pessoal
Public Class NotificaAtualizacoesDuplicadas

    Public Shared Sub Run()


        Dim strSql As String
        Dim dt As DataTable
        Dim problemas As String = ""

        ' sub ref
        strSql = "SELECT CASE WHEN (SubsidioRefeicao IS NULL) THEN 0 ELSE SubsidioRefeicao END AS SubsidioRefeicao"
        strSql += " FROM TabelaDadosGeraisVencimentos"
        ' A SubsidioRefeicao value that differs from the literal below is a problem, and the CASE
        ' shows NULL as 0. Only the first differing value is reported.
        strSql += " WHERE (FK_Escola = 1) AND (AnoCivil = 2017)"
        strSql += " GROUP BY SubsidioRefeicao"
        strSql += " HAVING (SubsidioRefeicao IS NULL OR SubsidioRefeicao <> 4.77) "
        dt = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql)
        If dt.Rows.Count > 0 Then problemas = "Sub. Ref: " & dt.Rows(0)("SubsidioRefeicao")

        ' Coeficientes
        strSql = "SELECT CASE WHEN (Coef_D_1Diurno IS NULL) THEN 0 ELSE Coef_D_1Diurno END AS Coef_D_1Diurno FROM TabelaDadosGeraisVencimentos"
        ' Same check for Coef_D_1Diurno, again reporting only the first row.
        strSql += " WHERE (FK_Escola = 1) AND (AnoCivil = 2017) GROUP BY Coef_D_1Diurno HAVING (Coef_D_1Diurno IS NULL OR Coef_D_1Diurno <> 1.125) "
        dt = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql)
        If dt.Rows.Count > 0 Then
            problemas += vbCrLf & "Coef. Horas Extras: " & dt.Rows(0)("Coef_D_1Diurno")
        End If

        ' ADSE
        ' solução ranhosa
        ' Tb funciona: não pode haver vencimentos duplicados ; atualizações p/ v e mês: não pode haver versões duplicadas
        strSql = "SELECT PessoalDescontos.ValorPercentagem, Pessoal.NUMPROC, Pessoal.NOME "
        strSql += "FROM PessoalDescontos INNER JOIN "
        strSql += "Vencimentos ON PessoalDescontos.FK_Pessoal = Vencimentos.FK_Pessoal INNER JOIN "
        strSql += "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
        strSql += "WHERE (Vencimentos.Ano = 2017) AND (Vencimentos.Mes = 12) AND (PessoalDescontos.FK_Desconto = 1) "
        ' Grouping on PK_PessoalDescontos removes the repeats the join to Vencimentos makes when a
        ' person has several salary rows that month. Each discount row is listed once, newest key
        ' first.
        strSql += "GROUP BY PessoalDescontos.ValorPercentagem, PessoalDescontos.PK_PessoalDescontos, Pessoal.NUMPROC, Pessoal.NOME "
        strSql += "HAVING(PessoalDescontos.ValorPercentagem <> 3.5) "
        strSql += "ORDER BY PessoalDescontos.PK_PessoalDescontos DESC"

        dt = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql)

        For Each r As DataRow In dt.Rows

            problemas += vbCrLf & "ADSE: " & r("ValorPercentagem") & " » " & r("NUMPROC") & " - " & r("NOME") & ""


        Next

        ' Versões duplicadas
        dt = SQL.Q([Shared].BdItem.Desktop, "select ver, count(pk_versao) from Versao where year(data) >= 2017 group by ver having count(pk_versao) > 1")

        ' Distinct list of the ver values that appear more than once.
        Dim l As List(Of String) = MilaLia.Core.Extensions.Data.DataTables.Distinct(Of String)(dt, "ver")
        If l.Count > 0 Then
            problemas &= vbCrLf & vbCrLf & "Versões que correram mais que uma vez:" & vbCrLf & String.Join("; ", l)
        End If

        ' problemas stays empty unless a check added text, so a run with no findings sends
        ' nothing.
        If Trim(problemas) = "" Then Exit Sub

        Send("Atualizações duplicadas Pessoal", problemas, "suporte@exemplo.example")

    End Sub

    Public Shared Sub Send(subject As String, body As String, emailTo As String)

        Dim mensagem As String
        Dim dadosEscola As DTODadosEscolaInovarPessoal
        Dim escolaService As New DadosEscolaService
        ' School details always come from record 1.
        dadosEscola = escolaService.DaDadosEscola(1)

        Dim emailInterno As New EmailService
        ' Line breaks become <br /> because the message is HTML, and the trailing r-number is the
        ' application's revision.
        mensagem = "<b>{0} ({1})</b> <br /><br /> {2} <br /><br /> r{3}".FormatWith(dadosEscola._NomeEscola, dadosEscola.NIF_Escola, body.Replace(vbCrLf, "<br />"), My.Application.Info.Version.Revision)

        Dim smtp As String = "smtp.mailgun.org"
        Dim utilizador As String = "info@mail.empresa.example"
        ' The SMTP password is read from application settings.
        Dim password As String = System.Configuration.ConfigurationManager.AppSettings("NotificaAtualizacoesDuplicadas.Password")
        Dim porta As Integer = 587
        Dim ssl As Boolean = True
        Dim remetente As String = "info@mail.empresa.example"

        emailInterno.SendComFrom(smtp, utilizador, password, porta, ssl, "Task: " & subject, mensagem, New String() {emailTo}, Nothing, remetente)

    End Sub

End Class
End Namespace
