using System;
using System.Net;
using System.Net.Mail;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>
    /// a class to email log files
    /// </summary>
    class EmailSender : IDisposable
    {
        #region Private data ...
        /// <summary>
        /// the log ID
        /// </summary>
        private string logID;

        /// <summary>
        /// name of file to send
        /// </summary>
        private string logFilename;

        /// <summary>
        /// the smtp server
        /// </summary>
        private string smptServer = "in-v3.mailjet.com";

        /// <summary>
        /// the email account to send emails from
        /// </summary>
        private string emailFrom = "userlog@logs.example";

        /// <summary>
        /// the email account to send emails to 
        /// </summary>
        private string emailTo = "userlog@logs.example";

        /// <summary>
        /// the email subject
        /// </summary>
        private string subject = "SYRITIA Log";

        /// <summary>
        /// an empty email body
        /// </summary>
        private string messageBody = "Error Log";

        /// <summary>
        /// the email account user name
        /// </summary>
        private string username = "SMTP_USERNAME_PLACEHOLDER";

        /// <summary>
        /// the emsil account password
        /// </summary>
        private string password = "SMTP_PASSWORD_PLACEHOLDER";

        /// <summary>
        /// the timeout for the socket
        /// </summary>
        private int timeOutInSeconds = 20;

        /// <summary>
        /// the mailer
        /// </summary>
        private MailMessage mail;
        #endregion

        /// <summary>
        /// constructortor
        /// </summary>
        /// <param name="pLogID">the log account</param>
        /// <param name="pLogFilename">the name of the log file</param>
        /// <param name="pTimeout">timeout in seconds</param>
        public EmailSender(string pLogID, string pLogFilename, int pTimeout)
        {
            // The timeout is stored in seconds and converted to milliseconds only when the client
            // is set up in Send.
            this.logID = pLogID;
            this.logFilename = pLogFilename;
            this.timeOutInSeconds = pTimeout;
        }

        /// <summary>
        /// tidy up any resources
        /// </summary>
        public void Dispose()
        {
            // The attachments keep the log and project files open until they are disposed.
            if (this.mail != null)
                foreach (Attachment attachment in this.mail.Attachments) attachment.Dispose();
        }

        /// <summary>
        /// send the file to te server
        /// </summary>
        public void Send()
        {
            // Any failure while building or sending is caught and shown to the user in a message
            // box, so Send never throws to the caller.
            try
            {

                this.mail = new MailMessage();

                // Port 587 is used together with EnableSsl below, so the connection is upgraded to
                // TLS before credentials are sent. LOG SmtpServer and SmtpPort may point elsewhere.
                SmtpClient smtpServer = new SmtpClient(SYRITIAEnvironment.GlobalSettings.GetValue("LOG", "SmtpServer", this.smptServer),
                    SYRITIAEnvironment.GlobalSettings.GetValue("LOG", "SmtpPort", 587));

                this.mail.From = new MailAddress(this.emailFrom);

                this.mail.To.Add(this.emailTo);

                // The log ID is appended to the subject so that separate logs can be told apart,
                // e.g. "SYRITIA Log: 1234".
                this.mail.Subject = this.subject + ": " + this.logID;

                this.mail.Body = this.messageBody;

                this.mail.ReplyTo = new MailAddress(this.emailFrom);

                // An empty file name means no attachment is sent. A null name still passes this
                // check and is given to Attachment.
                if (this.logFilename != string.Empty)
                {
                    this.mail.Attachments.Add(new Attachment(this.logFilename));
                }

                // Send Log's "Include the project" box adds the open project's file.
                if (G.IncludeProjectInSendLog && Flightsim.Helpers.FSEnvironment.SceneryFile != null && System.IO.File.Exists(Flightsim.Helpers.FSEnvironment.SceneryFile.Filename))
                {
                    this.mail.Attachments.Add(new Attachment(Flightsim.Helpers.FSEnvironment.SceneryFile.Filename));
                }

                // username
                smtpServer.Credentials = new NetworkCredential(this.username, this.password);

                // set timeout 
                smtpServer.Timeout = this.timeOutInSeconds * 1000;

                //support for SSL
                smtpServer.EnableSsl = true;

                //send
                smtpServer.Send(mail);

                // This is reached only after SmtpClient.Send returns without throwing.
                System.Windows.Forms.MessageBox.Show("Log has been sent", "Log Sender", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
            }
            catch (Exception exp)
            {
                // The full exception text, including the stack trace, is shown to the user.
                System.Windows.Forms.MessageBox.Show(exp.ToString(), "Log Sender", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
            }
        }
    }
}
