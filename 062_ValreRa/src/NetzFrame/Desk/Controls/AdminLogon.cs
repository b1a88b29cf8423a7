using System;
using System.Windows.Forms;

namespace ValreRa.NetzFrame.Desk.Controls
{
    /// <summary>
    /// Logon panel for the administrator: user name and password, which the caller of
    /// IFrame.ShowAdminLogonForm reads from the window's AL.
    /// </summary>
    [Serializable]
    public class AdminLogon : UserControlZ
    {
        private readonly BoxedTextBox boxedTextBox1 = new BoxedTextBox { Caption = "User Name", Dock = DockStyle.Top, TabIndex = 0 };
        private readonly BoxedTextBox boxedTextBox2 = new BoxedTextBox { Caption = "Password", PasswordChar = '*', Dock = DockStyle.Top, TabIndex = 1 };

        public AdminLogon()
        {
            Controls.Add(boxedTextBox2);
            Controls.Add(boxedTextBox1);
        }
    }
}
