/*
 * Stores one email attachment as a LumiSoft MIME entity plus a text string, both starting null and
 * exposed through plain get/set properties.
 */
using LumiSoft.Net.MIME;

namespace ValreRa.NetzFrame.Notification
{
    [System.CLSCompliant(false)]
    public abstract class EmailAttachment
    {
        private string text = null;
        private MIME_Entity mimeEntity = null;

        public string Text
        {
            set { text = value; }
            get { return text; }
        }

        public MIME_Entity MimeEntity
        {
            set { mimeEntity = value; }
            get { return mimeEntity; }
        }
    }
}
