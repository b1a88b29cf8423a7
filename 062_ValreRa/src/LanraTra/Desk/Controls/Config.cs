/*
 * Exposes the email attachments folder, read from the options stored on disk.
 */
using ValreRa.NetzFrame.Security;
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.LanraTra.Desk.Controls
{
	public static class Config
	{
        public static string EmailAttachmentsFolder
        {
            get { return Store.Disk.Get<string>("Options1", "boxedTextBox13Folder", false); }
        }
	}
}
