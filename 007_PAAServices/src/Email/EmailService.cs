/*
 * Sends HTML e-mail through SMTP. Both Send overloads hand the work to Send_Implementation on a
 * pool thread and do not wait for it. That method waits 20 seconds, builds the client and the
 * message, picks the sender address from the login and server, and sends the mail. It returns an
 * error message or an empty string.
 */
using System;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Net.Mail;
using System.Net;
using PAAServices.Email;
using System.Threading;

namespace PAAServices.Email
{
    public class EmailService
    {
        /// <summary>
        /// Set on every send, so concurrent sends on one instance overwrite each other's values.
        /// </summary>
        private string tempSMTPServer = "";
        private string tempSMTPLogin = "";
        const string office365 = "smtp.office365.com";

        /// <summary>
        /// Fixed HTML footer, set off by a horizontal rule, that is added after every escaped body.
        /// </summary>
        const string FOOTER = "<br /><br /><br /><hr><br /><p>Esta mensagem foi enviada automaticamente e o endereço de e-mail associado não é válido para resposta, pelo que as mensagens enviadas para este endereço de e-mail não serão processadas.</p>";
        
      
        /// <summary>
        /// The sender address comes from the stored school data, and the single empty attachment
        /// entry means no file is attached.
        /// </summary>
        public async void Send(string smtpServer, string smtpLogin, string smtpPass, int smtpPort, bool smtpSSL, string subject, string body, string[] emailsTo)
        {
            string emailFrom = DadosEscola.DadosEscolaService.Get().Email;
            await Send(smtpServer, smtpLogin, smtpPass, smtpPort, smtpSSL, subject, body, emailFrom, emailsTo, new string[] { "" });
        }
        public async Task Send(string smtpServer, string smtpLogin, string smtpPass, int smtpPort, bool smtpSSL, string subject, string body, string emailFrom, string[] emailsTo, string[] attachements) {

            // The task is started and not awaited, so the returned Task completes before the mail
            // goes out, and the result string is not observed here.
            Task.Run(() => Send_Implementation(smtpServer, smtpLogin, smtpPass, smtpPort, smtpSSL, subject, body, emailFrom, emailsTo, attachements));
            
        }

        public string Send_Implementation(string smtpServer, string smtpLogin, string smtpPass, int smtpPort, bool smtpSSL, string subject, string body, string emailFrom, string[] emailsTo, string[] attachements)
        {
            // the sleep permite o processamento todo do ficheiro pdf e deixa obter o pdf para finalmente o enviar em anexo
            Thread.Sleep(20000);
            
            try
            {
           
                //Guardar em memoria os dados do mail
                tempSMTPServer = smtpServer;
                tempSMTPLogin = smtpLogin;


                SmtpClient client = new SmtpClient(smtpServer);
                client.DeliveryMethod = SmtpDeliveryMethod.Network;
                client.Port = smtpPort;
                client.EnableSsl = smtpSSL;
                // Default credentials are turned off so that the NetworkCredential below is the
                // one used for authentication.
                client.UseDefaultCredentials = false;
                client.DeliveryMethod = SmtpDeliveryMethod.Network;

                client.Credentials = new NetworkCredential(smtpLogin, smtpPass);


                MailMessage mailMessage = new MailMessage();
                mailMessage.Headers["Message-Id"] = string.Format("<{0}.{1}@{2}>", DateTime.Now.Ticks, Guid.NewGuid().ToString("N"), client.Host);
               

                string[] emailparts = smtpLogin.Split('@');
                string domainname = smtpLogin;
                if (emailparts.Length >= 2)
                    domainname = emailparts[1];
                if (string.IsNullOrEmpty(emailFrom))
                    emailFrom = $"no-reply@{domainname}"; // nao é obrigatorio definir um email from

                // When the login is an address, or the server is Office 365 (compared without
                // case), the login itself is the From address and emailFrom goes into Reply-To;
                // otherwise emailFrom is the From address.
                if (smtpLogin.Contains("@") || smtpServer.ToLower() == office365)
                {
                    mailMessage.From = new MailAddress(smtpLogin);
                    mailMessage.ReplyToList.Add(emailFrom);
                }
                else
                {
                    mailMessage.From = new MailAddress(emailFrom);
                }
                
                foreach (string s in emailsTo)
                {
                    // Empty strings are skipped, both here and for attachments, where each
                    // remaining entry is opened as a file path.
                    if (s != "")
                        mailMessage.To.Add(s);
                    
                }

                foreach (string s in attachements)
                {
                    if (s != "")
                        mailMessage.Attachments.Add(new Attachment(s));

                }

                mailMessage.Subject = subject;
                // The body is escaped before the footer is added, and the footer's own markup
                // stays as HTML.
                mailMessage.Body = Extensions.EscapeToHTML(body) + FOOTER;
   
                mailMessage.HeadersEncoding = UTF8Encoding.UTF8;
                mailMessage.BodyEncoding = UTF8Encoding.UTF8;
                mailMessage.IsBodyHtml = true;
                client.Send(mailMessage);
            }
            catch (Exception e)
            {
                // Any failure, whether a bad address, a missing attachment file or an SMTP error,
                // comes back as its message, and an empty string means the mail was sent.
                return e.Message;
            }
            return "";

      

        }
  
    }
}
