/*
 * Sends the activity-plan mails. Four methods react to one activity being submitted, approved,
 * returned or cancelled, and Run sweeps every plan for work waiting on approval, validation or
 * evaluation. Each path first loads the plan for the school year and stops when that plan has
 * EnviarNotificacoes off. It then reads the SMTP settings from DadosEscolaService and resolves
 * each recipient id through InovarMembership to get an email address. Every mail goes through
 * EmailService.Send with the same host, login, password, port and SSL flag. The four activity
 * methods wrap their work in a catch-all, while Run lets exceptions reach its caller.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Security;
using PAAServices.Atividades;
using PAAServices.Email;
using PAAServices.Estruturas;
using PAAServices.DadosEscola;
using PAAServices.Utilizadores;
using PAAServices.PlanosAnuais;

public static class Extensions
{
    /// <summary>
    /// Turns each Environment.NewLine into an HTML line break so multi-line text keeps its breaks
    /// when rendered as HTML; only newlines are changed.
    /// </summary>
    public static string EscapeToHTML(this string text)
    {
        return text.Replace(Environment.NewLine, "<br />");
    }
}

public class EmailNotifications
{
    /// <summary>
    /// Mails the class director (IdUtilizadorDT) of each class linked to a newly submitted
    /// activity, saying when it takes place. The when-text comes from the first non-empty source:
    /// explicit dates, then months, then the term.
    /// </summary>
    public static void NotificaSubmissao(Atividade at)
    {
        try
        {
            PlanoAnual planoAnual = PlanoAnualService.GetByAnoLetivo(at.AnoLetivo);
            if (!planoAnual.EnviarNotificacoes) return;
            DadosEscola de = DadosEscolaService.Get();
            EmailService es = new EmailService();
            // Maps Periodo() values to labels, where 0 is throughout the year and 1 to 3 are the
            // terms. Any other value throws KeyNotFoundException at the lookup below, and the
            // catch then ends the method.
            var meses = new Dictionary<int, string>
                    {
                        {0, "Ao longo do ano"},
                        {1, "1.º Período"},
                        {2, "2.º Período"},
                        {3, "3.º Período"}
                    };

            // Months in school-year order, starting in September. The code filters this list
            // rather than at.Meses(), so the output follows this order: months {1, 10} give
            // "outubro, janeiro".
            var ListaMeses = new List<Tuple<int, string>>
                    {
                        new Tuple<int, string>(9, "setembro"),
                        new Tuple<int, string>(10, "outubro"),
                        new Tuple<int, string>(11, "novembro"),
                        new Tuple<int, string>(12, "dezembro"),
                        new Tuple<int, string>(1, "janeiro"),
                        new Tuple<int, string>(2, "fevereiro"),
                        new Tuple<int, string>(3, "março"),
                        new Tuple<int, string>(4, "abril"),
                        new Tuple<int, string>(5, "maio"),
                        new Tuple<int, string>(6, "junho"),
                        new Tuple<int, string>(7, "julho"),
                        new Tuple<int, string>(8, "agosto")
                    };


            if (at.Turmas().Any())
                foreach (var t in at.Turmas())
                {
                    // The director id is narrowed to Int16 for the membership lookup. An id
                    // outside the Int16 range throws OverflowException, and the catch then ends
                    // the method.
                    MembershipUser mu = InovarMembership.GetUser(Convert.ToInt16(t.IdUtilizadorDT));
                    if (mu == null) return;

                    string[] recipients = { mu.Email };
                    // Datas is rebuilt for each class, but it depends only on the activity, so
                    // every class mail carries the same when-text.
                    string Datas = "";
                    if (at.Datas().Any())
                        Datas = string.Join(", ", at.Datas());

                    // Months are used only when there are no explicit dates. Both this check and
                    // the next test Datas() again, so exactly one of the three sources fills
                    // Datas.
                    if (!at.Datas().Any() && at.Meses().Any())
                        Datas = string.Join(", ", ListaMeses.Where(x => at.Meses().Contains(x.Item1)).Select(f => f.Item2));


                    if (!at.Datas().Any() && !at.Meses().Any())
                        Datas = meses[at.Periodo()];



                    // The parentheses hold the school-year label, AnoLetivo followed by the next
                    // year: an AnoLetivo of N reads "N/N+1".
                    es.Send(de.SMTP, de.LoginSMTP, de.PasswSMTP, Convert.ToInt32(de.PortaSMTP), de.SMTPEnableSSL,
                        "Plano anual de atividades: proposta submetida",
                        "No âmbito do plano " + planoAnual.Nome + " (" + planoAnual.AnoLetivo.ToString() + "/" + (planoAnual.AnoLetivo + 1).ToString() + ")" + ", foi proposta a atividade '" + at.Nome() +
                        "', para a turma " + t.Ano.NomeReduzido + " " + t.Nome + ", a realizar em " + Datas +  ".", recipients);
                }
        }
        catch (Exception)
        {
        }
    }

    /// <summary>
    /// Sends approval notices in three rounds, each with its own wording: first the proposer
    /// (IDUtilizador), then each dinamizador id, then each linked class's director. Someone who
    /// holds more than one role gets one mail per role.
    /// </summary>
    public static void NotificaAprovacao(Atividade at)
    {
        try
        {
            PlanoAnual planoAnual = PlanoAnualService.GetByAnoLetivo(at.AnoLetivo);
            if (!planoAnual.EnviarNotificacoes) return;
            DadosEscola de = DadosEscolaService.Get();
            MembershipUser mu = InovarMembership.GetUser(Convert.ToInt16(at.IDUtilizador));
            if (mu == null) return;

            string[] recipients = {mu.Email};

            // One EmailService instance is reused for all three rounds.
            EmailService es = new EmailService();
            es.Send(de.SMTP, de.LoginSMTP, de.PasswSMTP, Convert.ToInt32(de.PortaSMTP), de.SMTPEnableSSL,
                "Plano anual de atividades: proposta aprovada",
                "A proposta de atividade '" + at.Nome() + "', do plano " + planoAnual.Nome + " (" + planoAnual.AnoLetivo.ToString() + "/" + (planoAnual.AnoLetivo + 1).ToString() + "), foi aprovada.",
                recipients);

            if (at.ListaIdUtilizadorDinamizador().Any())
                foreach (var ad in at.ListaIdUtilizadorDinamizador())
                {
                    mu = InovarMembership.GetUser(Convert.ToInt16(ad));
                    if (mu == null) return;

                    string[] recipients2 = { mu.Email };

                    es.Send(de.SMTP, de.LoginSMTP, de.PasswSMTP, Convert.ToInt32(de.PortaSMTP), de.SMTPEnableSSL,
                        "Plano anual de atividades: proposta aprovada",
                        "A proposta de atividade '" + at.Nome() + "' do plano " + planoAnual.Nome + " (" + planoAnual.AnoLetivo.ToString() + "/" + (planoAnual.AnoLetivo + 1).ToString() + "), de que é dinamizador, foi aprovada.",
                        recipients2);
                }


            if (at.Turmas().Any())
                foreach (var t in at.Turmas())
                {
                    mu = InovarMembership.GetUser(Convert.ToInt16(t.IdUtilizadorDT));
                    if (mu == null) return;

                    string[] recipients3 = { mu.Email };

                    es.Send(de.SMTP, de.LoginSMTP, de.PasswSMTP, Convert.ToInt32(de.PortaSMTP), de.SMTPEnableSSL,
                        "Plano anual de atividades: proposta aprovada",
                        "A proposta de atividade '" + at.Nome() + "' do plano " + planoAnual.Nome + " (" + planoAnual.AnoLetivo.ToString() + "/" + (planoAnual.AnoLetivo + 1).ToString() + ") para a turma " + t.Ano.NomeReduzido + " " + t.Nome + " foi aprovada.",
                        recipients3);
                }
        }
        catch (Exception)
        {
        }
    }

    /// <summary>
    /// Follows the same three rounds as NotificaAprovacao for a returned proposal, and every mail
    /// quotes MotivoDevolucaoText.
    /// </summary>
    public static void NotificaDevolocao(Atividade at)
    {
        try
        {
            PlanoAnual planoAnual = PlanoAnualService.GetByAnoLetivo(at.AnoLetivo);
            if (!planoAnual.EnviarNotificacoes) return;
            var ListaPerfisUtilizador = PerfisUtilizadores.Get();
            DadosEscola de = DadosEscolaService.Get();
            MembershipUser mu = InovarMembership.GetUser(Convert.ToInt16(at.IDUtilizador));
            if (mu == null) return;

            string[] recipients = { mu.Email };
            EmailService es = new EmailService();
            // The proposer's message puts the reason between blank lines and adds instructions to
            // edit and resubmit in the Dossier de Propostas. Dinamizadores and class directors get
            // a one-line version with the reason in quotes.
            es.Send(de.SMTP, de.LoginSMTP, de.PasswSMTP, Convert.ToInt32(de.PortaSMTP), de.SMTPEnableSSL,
                "Plano anual de atividades: proposta devolvida",
                "A proposta de atividade '" + at.Nome()  + "', do plano " + planoAnual.Nome + " (" + planoAnual.AnoLetivo.ToString() + "/" + (planoAnual.AnoLetivo + 1).ToString() + "), foi devolvida pelo seguinte motivo: " + Environment.NewLine + Environment.NewLine + at.MotivoDevolucaoText +
                Environment.NewLine + Environment.NewLine + ("Se for caso, para reformular a proposta apresentada, basta aceder ao programa, editar o formulário no Dossier de Propostas e voltar a submetê-lo."),
                recipients);

            if (at.ListaIdUtilizadorDinamizador().Any())
                foreach (var ad in at.ListaIdUtilizadorDinamizador())
                {
                    mu = InovarMembership.GetUser(Convert.ToInt16(ad));
                    if (mu == null) return;

                    string[] recipients2 = { mu.Email };

                    es.Send(de.SMTP, de.LoginSMTP, de.PasswSMTP, Convert.ToInt32(de.PortaSMTP), de.SMTPEnableSSL,
                     "Plano anual de atividades: proposta devolvida",
                     "A proposta de atividade '" + at.Nome() + "' do plano " + planoAnual.Nome + " (" + planoAnual.AnoLetivo.ToString() + "/" + (planoAnual.AnoLetivo + 1).ToString() + "), de que é dinamizador, foi devolvida, pelo seguinte motivo: '" + at.MotivoDevolucaoText + "'.",
                     recipients2);
                }


            if (at.Turmas().Any())
                foreach (var t in at.Turmas())
                {
                    mu = InovarMembership.GetUser(Convert.ToInt16(t.IdUtilizadorDT));
                    if (mu == null) return;

                    string[] recipients3 = { mu.Email };

                    es.Send(de.SMTP, de.LoginSMTP, de.PasswSMTP, Convert.ToInt32(de.PortaSMTP), de.SMTPEnableSSL,
                     "Plano anual de atividades: proposta devolvida",
"A proposta de atividade '" + at.Nome() + "' do plano " + planoAnual.Nome + " (" + planoAnual.AnoLetivo.ToString() + "/" + (planoAnual.AnoLetivo + 1).ToString() + ") para a turma " + t.Ano.NomeReduzido + " " + t.Nome + " foi devolvida, pelo seguinte motivo: '" + at.MotivoDevolucaoText + "'.",
                     recipients3);
                }
        }
        catch (Exception)
        {
        }
    }

    /// <summary>
    /// A cancellation goes through the same three rounds and quotes MotivoCacelamentoText. These
    /// loops have no Any() guard, which changes nothing because foreach over an empty sequence does
    /// nothing.
    /// </summary>
    public static void NotificaCancelar(Atividade at)
    {
        try
        {
            PlanoAnual planoAnual = PlanoAnualService.GetByAnoLetivo(at.AnoLetivo);
            if (!planoAnual.EnviarNotificacoes) return;
            var ListaPerfisUtilizador = PerfisUtilizadores.Get();
            DadosEscola de = DadosEscolaService.Get();
            MembershipUser mu = InovarMembership.GetUser(Convert.ToInt16(at.IDUtilizador));
            if (mu == null) return;

            string[] recipients = { mu.Email };
            EmailService es = new EmailService();
            es.Send(de.SMTP, de.LoginSMTP, de.PasswSMTP, Convert.ToInt32(de.PortaSMTP), de.SMTPEnableSSL,
                "Plano anual de atividades: proposta cancelada",
                "A proposta de atividade '" + at.Nome() + "', do plano " + planoAnual.Nome + " (" + planoAnual.AnoLetivo.ToString() + "/" + (planoAnual.AnoLetivo + 1).ToString() + "), foi cancelada pelo seguinte motivo: '" + at.MotivoCacelamentoText + "'.",
                recipients);

            foreach (var ad in at.ListaIdUtilizadorDinamizador())
            {
                mu = InovarMembership.GetUser(Convert.ToInt16(ad));
                if (mu == null) return;

                string[] recipients2 = { mu.Email };

                es.Send(de.SMTP, de.LoginSMTP, de.PasswSMTP, Convert.ToInt32(de.PortaSMTP), de.SMTPEnableSSL,
                    "Plano anual de atividades: proposta cancelada",
                   "A proposta de atividade '" + at.Nome() + "' do plano " + planoAnual.Nome + " (" + planoAnual.AnoLetivo.ToString() + "/" + (planoAnual.AnoLetivo + 1).ToString() + "), de que é dinamizador, foi cancelada, pelo seguinte motivo: '" + at.MotivoCacelamentoText + "'.",
                    recipients2);
            }


            foreach (var t in at.Turmas())
            {
                mu = InovarMembership.GetUser(Convert.ToInt16(t.IdUtilizadorDT));
                if (mu == null) return;

                string[] recipients3 = { mu.Email };

                es.Send(de.SMTP, de.LoginSMTP, de.PasswSMTP, Convert.ToInt32(de.PortaSMTP), de.SMTPEnableSSL,
                    "Plano anual de atividades: proposta cancelada",
                 "A proposta de atividade '" + at.Nome() + "' do plano " + planoAnual.Nome + " (" + planoAnual.AnoLetivo.ToString() + "/" + (planoAnual.AnoLetivo + 1).ToString() + ") para a turma " + t.Ano.NomeReduzido + " " + t.Nome + " foi cancelada, pelo seguinte motivo: '" + at.MotivoCacelamentoText + "'.",
                    recipients3);
            }
        }
        catch (Exception)
        {
        }
    }

    /// <summary>
    /// Sweeps all plans from PlanoAnualService.Get and skips those with notifications off. A plan
    /// can produce three kinds of reminder: one shared mail to all approvers when proposals await
    /// approval, one mail to each structure owner with proposals to validate, and one mail per user
    /// listing the activities they must evaluate.
    /// </summary>
    public static void Run()
    {
        // Keeps only profiles that hold the Aprovador profile ID. The Where is deferred, so the
        // filter runs again over the fetched profiles each time the approver loop enumerates it.
        var ListaPerfisUtilizador = PerfisUtilizadores.Get().Where(x => x.Perfis.Select(f => f.ID).Contains(Perfil.Aprovador.ID));
        var planosActivos = PlanoAnualService.Get();
        DadosEscola de = DadosEscolaService.Get();
        //por cada plano activo
        foreach (var plano in planosActivos)
        {
            if (!plano.EnviarNotificacoes) continue;

            // Only the count is used, because approvers get a single summary mail and not a list
            // of proposals.
            int count = AtividadeService.CheckDataToBeAproved(plano.AnoLetivo);

            if (count > 0)
            {
                // All approver addresses go into one Send call, so they receive a single shared
                // mail. Users missing from membership are left out, and if none remain no mail is
                // sent.
                List<string> ListaEmails = new List<string>();

                foreach (PerfilUtilizador pu in ListaPerfisUtilizador)
                {
                    MembershipUser mu = InovarMembership.GetUser(Convert.ToInt16(pu.IDUtilizador));
                    if (mu == null) continue;
                    ListaEmails.Add(mu.Email);
                }

                if (ListaEmails.Count > 0)
                {
                    EmailService es = new EmailService();

                    es.Send(de.SMTP, de.LoginSMTP, de.PasswSMTP, Convert.ToInt32(de.PortaSMTP), de.SMTPEnableSSL,
                     "Plano anual de atividades: propostas por aprovar",
                     "Tem propostas do PAA " + plano.Nome + "(" + plano.AnoLetivo.ToString() + "/" + (plano.AnoLetivo + 1).ToString() + ") para aprovar.",
                     ListaEmails.ToArray());
                }
            }

            //validar

            var estruturas = EstruturaService.Get(plano.AnoLetivo);

            foreach (Estrutura estrutura in estruturas)
            {
                // Proposals to validate are counted per structure owner, so each owner is mailed
                // only about their own pending proposals.
                int countValidar = AtividadeService.CheckDataToBeValidated(plano.AnoLetivo, estrutura.IDUtilizador);

                if (countValidar <= 0) continue;

                MembershipUser mu = InovarMembership.GetUser(estrutura.IDUtilizador);
                if (mu == null) continue;

                List<string> ListaEmails = new List<string>();

                ListaEmails.Add(mu.Email);

                EmailService es = new EmailService();
                es.Send(de.SMTP, de.LoginSMTP, de.PasswSMTP, Convert.ToInt32(de.PortaSMTP), de.SMTPEnableSSL,
                        "Plano anual de atividades: propostas por validar",
                        "Tem propostas do plano " + plano.Nome + "(" + plano.AnoLetivo.ToString() + "/" + (plano.AnoLetivo + 1).ToString() + ") para validar.",
                        ListaEmails.ToArray());
            }


            //avaliar

            var countAvaliar = AtividadeService.CheckDataToBeEvaluated(plano.AnoLetivo);

            // When nothing awaits evaluation, this continue moves to the next plan. The evaluation
            // block is the last step of the loop, so nothing else is skipped.
            if (countAvaliar.Count() <= 0) continue;

            // Distinct gives each user one mail even when they own several activities. The body is
            // a header line followed by one activity name per line, so a user with two pending
            // activities gets three lines.
            foreach (int IDU in countAvaliar.Select(x => x.IDUtilizador).Distinct())
            {
                MembershipUser mu = InovarMembership.GetUser(Convert.ToInt16(IDU));
                if (mu == null) continue;

                string[] recipients = { mu.Email };
                List<string> ListaNomeAt = new List<string>();
                ListaNomeAt.Add("Tem atividades do PAA " + plano.Nome + "(" + plano.AnoLetivo.ToString() + "/" + (plano.AnoLetivo + 1).ToString() + ") para avaliar.");
                var lsAtividadesUtilizador = countAvaliar.FindAll(x => x.IDUtilizador == IDU);
                ListaNomeAt.AddRange(lsAtividadesUtilizador.Select(x => x.Nome()));

                EmailService es = new EmailService();
                es.Send(de.SMTP, de.LoginSMTP, de.PasswSMTP, Convert.ToInt32(de.PortaSMTP), de.SMTPEnableSSL,
                        "Plano anual de atividades: atividades por avaliar", string.Join(Environment.NewLine, ListaNomeAt), recipients);
            }
        }
    }


}
