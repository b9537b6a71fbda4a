/*
 * Sends one mail message through System.Web.Mail. Send fills the wrapped MailMessage from its
 * arguments and substitutes defaults for a missing subject and body. When
 * Module1.SMTPAuthenticated is set, it also adds authentication fields before handing the message
 * to SmtpMail. Failures do not propagate: success and any exception are mapped to the integer
 * codes 0 and 2.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace HM_Plugin.CheckSmtp
{
	// Nuovo CheckSmtp emailer per .Net 2
	public class CSmtp
	{
		/// <summary>
		/// Each CSmtp instance holds one MailMessage, and Send writes into it, so repeated sends on
		/// one instance reuse the same message object.
		/// </summary>
		private System.Web.Mail.MailMessage _mailMsg;
		private const int SEND_SUCCESSFULL = 0;
		private const int SEND_ERROR = 2;

		public CSmtp(System.Web.Mail.MailMessage mailMsg)
		{
			_mailMsg = mailMsg;
		}

		public CSmtp()
		{
			_mailMsg = new System.Web.Mail.MailMessage();
		}

		private void finalize()
		{
			_mailMsg = null;

		}

        public int Send(string EmailTo, string EmailFrom, string EmailSubject, string EmailBody, string SmtpServer, System.Web.Mail.MailFormat EmailFormat = System.Web.Mail.MailFormat.Text, string EmailCc = null)
        {
            _mailMsg.From = EmailFrom;
            _mailMsg.To = EmailTo;
            // StrCmp treats null as an empty string, so Cc is set only when EmailCc is neither
            // null nor empty. The bool passes through a string round trip before it is tested.
            if (Conversions.ToBoolean(Strings.Trim(Conversions.ToString(!(StringType.StrCmp(EmailCc, null, false) == 0)))))
            {
                _mailMsg.Cc = EmailCc;
            }
            // A null or empty subject gets the default first, and an empty body then copies that
            // subject, so this order matters: an empty subject and body both end up as the default
            // text.
            if (StringType.StrCmp(EmailSubject, null, false) == 0)
            {
                EmailSubject = "HealCheckSmtp";
            }
            _mailMsg.Subject = EmailSubject;
            _mailMsg.BodyFormat = EmailFormat;
            if (StringType.StrCmp(EmailBody, null, false) == 0)
            {
                EmailBody = EmailSubject;
            }
            _mailMsg.Body = EmailBody;

            if (Module1.SMTPAuthenticated)
            {
                // These CDO configuration fields switch on SMTP authentication and supply the
                // username and password read from Module1.
                _mailMsg.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate", "1");
                _mailMsg.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendusername", Module1.SMTPAuthUsername);
                _mailMsg.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendpassword", Module1.SMTPAuthPassword);
            }

            // SmtpServer is a static property of SmtpMail, so this setting applies to every send
            // made through SmtpMail in the process.
            System.Web.Mail.SmtpMail.SmtpServer = SmtpServer;
            try
            {
                // invio messaggio
                System.Web.Mail.SmtpMail.Send(_mailMsg);
                return SEND_SUCCESSFULL;
            }
            catch (Exception ex)
            {
                // The exception is swallowed after the VB error state is set and cleared, and
                // callers see only SEND_ERROR.
                ProjectData.SetProjectError(ex);
                Exception Err = ex;
                ProjectData.ClearProjectError();
                return SEND_ERROR;
            }

        }
    }
}
