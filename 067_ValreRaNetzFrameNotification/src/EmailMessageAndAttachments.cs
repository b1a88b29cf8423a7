/*
 * Groups one email into a single holder: the LumiSoft Mail_Message, its sender, subject, plain and
 * HTML bodies, and an attachment list. Every field starts null and each property only assigns or
 * returns it, so nothing keeps Mime in step with the other values.
 */
using LumiSoft.Net.Mail;
using System.Collections.Generic;

namespace ValreRa.NetzFrame.Notification
{
    [System.CLSCompliant(false)]
    public class EmailMessageAndAttachments
    {
        private Mail_Message mime = null;
        private string from = null;
        private string subject = null;
        private string bodyText = null;
        private string bodyHtmlText = null;
        /// <summary>
        /// The getter returns this same list, so changes to it change this object; it is null until
        /// set, so callers must check before iterating.
        /// </summary>
        private List<EmailAttachment> emailAttachmentList = null;
        public Mail_Message Mime
        {
            set { mime = value; }
            get { return mime; }
        }

        public string From
        {
            set { from = value; }
            get { return from; }
        }

        public string Subject
        {
            set { subject = value; }
            get { return subject; }
        }

        public string BodyText
        {
            set { bodyText = value; }
            get { return bodyText; }
        }

        public string BodyHtmlText
        {
            set { bodyHtmlText = value; }
            get { return bodyHtmlText; }
        }

        public List<EmailAttachment> EmailAttachmentList
        {
            set { emailAttachmentList = value; }
            get { return emailAttachmentList; }
        }
    }
}
