/*
 * Extends TextBox with identity values (Id, Guid, Mapped) and a tooltip that each TextChanged
 * resets to the box's current text. Key joins name, Id and tag into one string, and the explicit
 * IName and ITag members forward to the inherited Name and Tag.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Desk.Controls
{
    [Serializable]
    public class TextBoxZ : TextBox, IKey, IId, IName, ITag, IUnique, IText
    {
        private string mGuid = String.Empty;
        private bool mMapped;
        private uint muId;
        private ToolTip toolTip1;

        /// <summary>
        /// The tooltip is created inside this container, so Dispose releases it along with the
        /// container.
        /// </summary>
        private IContainer components = null;

        public TextBoxZ()
        {
            InitializeComponent();
            TextChanged += TextBoxZTextChanged;
        }

        /// <summary>
        /// The sender's text becomes its tooltip, so a value cut off by the box width can still be
        /// read by hovering over it.
        /// </summary>
        private void TextBoxZTextChanged(object sender, EventArgs e)
        {
            Control text = C.Typ<Control>(sender);
            toolTip1.SetToolTip(text, text.Text);
        }

        public uint Id
        {
            get { return muId; }
            set { muId = value; }
        }

        /// <summary>
        /// Joins the parts with no separator: Name "txtCity", Id 7 and Tag "A" give "txtCity7A",
        /// and a null Tag gives "txtCity7".
        /// </summary>
        public string Key
        {
            get { return Name + muId + (Tag != null ? Tag.ToString() : ""); }
        }

        public string Guid
        {
            get { return mGuid; }

            set { mGuid = value; }
        }

        public bool Mapped
        {
            get { return mMapped; }

            set { mMapped = value; }
        }

        #region Component Designer generated code

        /// <summary>
        ///     Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        ///     Required method for Designer support - do not modify
        ///     the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            toolTip1 = new ToolTip(components);
            SuspendLayout();
            Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Regular,
                System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            ResumeLayout(false);
        }

        string IName.Name { get { return Name; } set { Name = value; } }

        object ITag.Tag { get { return Tag; } set { Tag = value; } }
        #endregion
    }
}
