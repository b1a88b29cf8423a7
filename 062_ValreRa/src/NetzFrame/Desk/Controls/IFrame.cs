/*
 * Contract for the main window. It reports the active MDI child and whether it hosts MDI children,
 * and it shows child forms with a showOnce flag. It also shows message forms with an Icon or a
 * byte icon code, and the database and administration logon forms. ShowAdminLogonForm returns a
 * form through its out parameter, and the window raises FormClosing.
 */
using System.Drawing;
using System.Windows.Forms;

namespace ValreRa.NetzFrame.Desk.Controls
{
    public interface IFrame : 
        IControl
    {
        Form ActiveMdiChild { get; }
        bool IsMdiContainer { get; }

        void ShowChildForm(Form form, bool showOnce = false);
        void ShowChildForm(Form form, string caption, bool showOnce = false);
        void ShowMesageForm(string caption, string message, Icon icon = null);
        void ShowMesageForm(string caption, string message, byte icon);
        void ShowDbLogonForm(string caption = "SQL Server", string message = "");
        void ShowAdminLogonForm(out Form sender, string caption = "Administration", string message = "");
        event FormClosingEventHandler FormClosing;
    }
}
