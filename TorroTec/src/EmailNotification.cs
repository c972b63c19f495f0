using System.Collections.Generic;
using System.Net;
using System.Net.Mail;
using System.Security;

namespace TorroTec
{
    /// <summary>
    /// Stateless helper; each call builds and disposes its own SMTP client and message, so nothing
    /// is shared between sends.
    /// </summary>
    public class EmailNotification
    {
        /// <summary>
        /// Sends an email to an SMTP server using the specified sender address, server name, server port, username, and password.
        /// The 'html' parameter specifies whether the email body is HTML-formatted or not.
        /// The 'useSsl' parameter specifies whether to use SSL encryption for the email.
        /// The 'multipleAttachments' parameter is a list of file names to attach to the email.
        /// If 'attachmentFileName' is provided, it will be attached to the email.
        /// </summary>
        /// <param name="recipients">List of email addresses to send the email to.</param>
        /// <param name="messageSubject">Subject of the email.</param>
        /// <param name="messageBody">Body of the email.</param>
        /// <param name="sendingEmail">Email address of the sender.</param>
        /// <param name="smtpHost">Hostname or IP address of the SMTP server.</param>
        /// <param name="smtpPort">Port number of the SMTP server.</param>
        /// <param name="smtpUsername">Login username to the SMTP server (typically sending email).</param>
        /// <param name="smtpPassword">Password of the SMTP server.</param>
        /// <param name="useSsl">Whether to use SSL encryption for sending the email.</param>
        /// <param name="attachmentFileName">Optional file name to attach to the email.</param>
        /// <param name="multipleAttachments">Optional list of file names to attach to the email.</param>
        /// <param name="html">Whether the email body should be considered as HTML. Default is false</param>
        public static void SendEmail(List<string> recipients, string messageSubject, string messageBody, string sendingEmail, string smtpHost, int smtpPort, string smtpUsername, SecureString smtpPassword, bool useSsl, string attachmentFileName = "", List<string> multipleAttachments = null, bool html = false)
        {
            // Disposing the client closes the SMTP connection once the single send finishes.
            using (SmtpClient smtpClient = new SmtpClient())
            {
                smtpClient.Port = smtpPort;
                smtpClient.DeliveryMethod = SmtpDeliveryMethod.Network;
                smtpClient.UseDefaultCredentials = false;
                smtpClient.Host = smtpHost;
                // The SecureString goes to the credential as is, so callers can build it with
                // GenerateSecureString without a plain copy being kept here.
                smtpClient.Credentials = new NetworkCredential(smtpUsername, smtpPassword);
                smtpClient.EnableSsl = useSsl;

                using (MailMessage mailObject = new MailMessage())
                {

                    mailObject.IsBodyHtml = html;

                    // A null recipients list throws here; a malformed address throws
                    // FormatException before anything is sent.
                    foreach (string recipient in recipients)
                    {
                        mailObject.To.Add(new MailAddress(recipient));
                    }

                    mailObject.From = new MailAddress(sendingEmail);
                    mailObject.Subject = messageSubject;
                    mailObject.Body = messageBody;

                    // The single attachment wins: when it names an existing file,
                    // multipleAttachments is ignored completely.
                    if (!string.IsNullOrEmpty(attachmentFileName) && System.IO.File.Exists(attachmentFileName))
                    {
                        mailObject.Attachments.Add(new Attachment(attachmentFileName));
                    }
                    else if (multipleAttachments != null)
                    {
                        // Blank or missing files in the list are skipped silently, so the mail
                        // still goes out with whatever attachments exist.
                        foreach (string tmpAttachment in multipleAttachments)
                        {
                            if (!string.IsNullOrEmpty(tmpAttachment) && System.IO.File.Exists(tmpAttachment))
                            {
                                mailObject.Attachments.Add(new Attachment(tmpAttachment));
                            }
                        }
                    }

                    // Runs synchronously and throws SmtpException on failure; disposing the
                    // message afterwards releases the attachment file handles.
                    smtpClient.Send(mailObject);
                }
            }
        }

        /// <summary>
        /// Given a normal C# string, returns a SecureString version of it.
        /// </summary>
        /// <param name="insecureString">Insecure C# string that you wish to convert to a SecureString.</param>
        /// <returns>A securely stored version of the insecureString that was passed in.</returns>
        public static SecureString GenerateSecureString(string insecureString)
        {
            // Throws on a null input because it is enumerated directly; an empty input gives an
            // empty, read-only SecureString.
            SecureString secureString = new SecureString();
            foreach (char letter in insecureString)
            {
                secureString.AppendChar(letter);
            }
            // Read-only so that the returned value cannot be appended to after it is handed out.
            secureString.MakeReadOnly();
            return secureString;
        }
    }

}
