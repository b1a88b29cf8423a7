/*
 * Carries summary data for one mailbox message: sender, subject, received value and size as
 * strings, plus a numeric UID, all through plain get/set properties.
 */
namespace ValreRa.NetzFrame.Notification
{
    public class EmailMessageHeaderItem
    {
        private string from = null;
        private string subject = null;
        private string received = null;
        /// <summary>
        /// Size is held as a string, so no arithmetic or unit is implied by this class.
        /// </summary>
        private string size = null;
        /// <summary>
        /// Defaults to 0 until set, so a 0 here cannot be told apart from an unset UID.
        /// </summary>
        private long uid = 0;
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

        public string Received
        {
            set { received = value; }
            get { return received; }
        }

        public string Size
        {
            set { size = value; }
            get { return size; }
        }

        public long Uid
        {
            set { uid = value; }
            get { return uid; }
        }
    }
}
