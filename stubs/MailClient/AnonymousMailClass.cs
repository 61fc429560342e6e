// Stand-in for the mail client behind AnonymousMail.AnonymousMailClass: instead of opening a new
// message in the user's mail program, SendMail writes the message with its attachments as an .eml
// file into the outbox folder AnonymousMail/Outbox under the local application data folder, where
// a person can open it.
using System;
using System.Collections;
using System.IO;
using System.Text;

namespace AnonymousMail
{
    public class AnonymousMailClass
    {
        private readonly string to;
        private readonly string[] cc;
        private readonly string[] bcc;
        private readonly string subject;
        private readonly ArrayList attachments;
        private readonly string body;

        public AnonymousMailClass(string to, string[] cc, string[] bcc, string[] replyTo, string subject,
            ArrayList attachments, string from, string body)
        {
            this.to = to;
            this.cc = cc;
            this.bcc = bcc;
            this.subject = subject;
            this.attachments = attachments;
            this.body = body;
        }

        public static string OutboxFolder
        {
            get
            {
                return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                    Path.Combine("AnonymousMail", "Outbox"));
            }
        }

        /// <summary>
        /// Writes the message; false when an attachment is missing or the file cannot be written.
        /// </summary>
        public bool SendMail()
        {
            try
            {
                const string boundary = "=_attachments_";
                StringBuilder mail = new StringBuilder();
                mail.AppendFormat("To: {0}\r\n", to);
                if (cc.Length > 0) mail.AppendFormat("Cc: {0}\r\n", string.Join(", ", cc));
                if (bcc.Length > 0) mail.AppendFormat("Bcc: {0}\r\n", string.Join(", ", bcc));
                mail.AppendFormat("Subject: {0}\r\nDate: {1:r}\r\nX-Unsent: 1\r\nMIME-Version: 1.0\r\n", subject, DateTime.UtcNow);
                mail.AppendFormat("Content-Type: multipart/mixed; boundary=\"{0}\"\r\n\r\n", boundary);
                mail.AppendFormat("--{0}\r\nContent-Type: text/plain; charset=utf-8\r\n\r\n{1}\r\n", boundary, body);
                foreach (string attachment in attachments)
                {
                    mail.AppendFormat("--{0}\r\nContent-Type: application/octet-stream; name=\"{1}\"\r\n", boundary, Path.GetFileName(attachment));
                    mail.AppendFormat("Content-Transfer-Encoding: base64\r\nContent-Disposition: attachment; filename=\"{0}\"\r\n\r\n", Path.GetFileName(attachment));
                    mail.Append(Convert.ToBase64String(File.ReadAllBytes(attachment), Base64FormattingOptions.InsertLineBreaks)).Append("\r\n");
                }
                mail.AppendFormat("--{0}--\r\n", boundary);
                Directory.CreateDirectory(OutboxFolder);
                File.WriteAllText(Path.Combine(OutboxFolder, DateTime.Now.ToString("yyyyMMdd_HHmmss_fff") + ".eml"), mail.ToString());
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
