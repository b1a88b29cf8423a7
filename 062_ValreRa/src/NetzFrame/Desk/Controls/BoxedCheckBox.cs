using System;
using System.Drawing;
using System.Windows.Forms;
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Desk.Controls
{
    /// <summary>
    /// A check box in a captioned group box, the check sibling of BoxedTextBox: Caption is the
    /// group's text and Texxt the box's own.
    /// </summary>
    [Serializable]
    public class BoxedCheckBox : UserControlZ, IKey, IChecked
    {
        private readonly GroupBox groupBox1 = new GroupBox();
        private readonly CheckBox checkBox1 = new CheckBox();

        public BoxedCheckBox()
        {
            groupBox1.Dock = DockStyle.Fill;
            checkBox1.Location = new Point(8, 18);
            checkBox1.AutoSize = true;
            groupBox1.Controls.Add(checkBox1);
            Controls.Add(groupBox1);
        }

        public string Caption { get => groupBox1.Text; set => groupBox1.Text = value; }

        public Color CaptionColor { get => groupBox1.ForeColor; set => groupBox1.ForeColor = value; }

        public string Texxt { get => checkBox1.Text; set => checkBox1.Text = value; }

        public bool Checked { get => checkBox1.Checked; set => checkBox1.Checked = value; }

        public Appearance Appearance { get => checkBox1.Appearance; set => checkBox1.Appearance = value; }

        /// <summary>
        /// A read-only box shows its state but does not change on a click.
        /// </summary>
        public bool ReadOnly { get => !checkBox1.AutoCheck; set => checkBox1.AutoCheck = !value; }

        /// <summary>
        /// Set by the designer of DbLogon (false); nothing here reads it.
        /// </summary>
        public bool ChangeTextOnCheck { get; set; }
    }
}
