/*
 * A captioned panel pairing a rich text area with a search box below it. Typing in the search box
 * searches the text, and Ctrl+Right or Ctrl+Left in either box steps to the next or previous
 * match. The search box caption shows "( current of total )". Validation events of the text area
 * are re-raised by this control, and after validation the selected text is copied into the search
 * box, which starts a new search for it. Entering the control bolds the group caption and leaving
 * restores regular style.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Diagnostics;
using System.Windows.Forms;
using ValreRa.NetzFrame.Syztem;
using Keys = System.Windows.Forms.Keys;
using GroupBox = System.Windows.Forms.GroupBox;

namespace ValreRa.NetzFrame.Desk.Controls
{
    public class SearchRichTextBox : UserControlZ, IEditControl, IText, ILines
    {
        /// <summary>
        /// Raised with the inner rich text box as sender, not this control.
        /// </summary>
        public event CancelEventHandler Validating;
        public event EventHandler Validated;

        private RichTextBoxZ richTextBoxZ1;
        private BoxedTextBox boxedTextBox1;
        private GroupBox groupBox1;

        public SearchRichTextBox()
        {
            InitializeComponent();
            // The handler passes null EventArgs; the search reads the box's text itself.
            this.boxedTextBox1.TextChanged += aText => BoxedTextBox1TextChanged(boxedTextBox1, null);
            this.richTextBoxZ1.Validating += new CancelEventHandler(this.RichTextBoxZ1Validating);
            this.richTextBoxZ1.Validated += new EventHandler(this.RichTextBoxZ1Validated);
            this.boxedTextBox1.KeyDown += new KeyEventHandler(this.ControlKeyDown);
            this.richTextBoxZ1.KeyDown += new KeyEventHandler(this.ControlKeyDown);
            this.Enter += new EventHandler(SearchRichTextBoxEnter);
            this.Leave += new EventHandler(SearchRichTextBoxLeave);
        }
        private void RichTextBoxZ1Validating(object sender, CancelEventArgs e)
        {
            if (Validating != null) Validating(sender, e);
        }

        public string SelectedText
        {
            get => richTextBoxZ1.SelectedText;
            set => richTextBoxZ1.SelectedText = value;
        }

        public Color SelectionBackColor
        {
            get => richTextBoxZ1.SelectionBackColor;
            set => richTextBoxZ1.SelectionBackColor = value;
        }

        public new string Caption
        {
            get => groupBox1.Text;
            set => groupBox1.Text = value;
        }

        /// <summary>
        /// Trims the inner text; if the inner box has Crypt set, this is the encrypted form.
        /// </summary>
        public new string Text
        {
            get => this.richTextBoxZ1.Text.Trim();
            set => this.richTextBoxZ1.Text = value;
        }

        public Color CaptionColor
        {
            get => this.groupBox1.ForeColor;
            set => this.groupBox1.ForeColor = value;
        }

        public new bool ReadOnly
        {
            get => richTextBoxZ1.ReadOnly;
            set => richTextBoxZ1.ReadOnly = value;
        }

        public string[] Lines
        {
            get => richTextBoxZ1.Lines;
            set => richTextBoxZ1.Lines = value;
        }

        private void SearchRichTextBoxLeave(object sender, EventArgs e)
        {
            groupBox1.Font = new Font(groupBox1.Font, FontStyle.Regular);
        }

        private void SearchRichTextBoxEnter(object sender, EventArgs e)
        {
            groupBox1.Font = new Font(groupBox1.Font, FontStyle.Bold);
            // The text area takes the group box font family and size in regular style, so it
            // follows any font set on the group box.
            richTextBoxZ1.Font = new Font(groupBox1.Font, FontStyle.Regular);
        }

        private void ControlKeyDown(object sender, KeyEventArgs e)
        {
            Debug.WriteLine("Keycode : " + e.KeyCode);
            // Only Control plus an arrow key is handled; plain arrows keep moving the caret in
            // both boxes.
            if (e.KeyCode == Keys.Right && e.Control)
            {
                Debug.WriteLine("Keycode : CTRL right.");
                SearchNext();
            }
            else
            if (e.KeyCode == Keys.Left && e.Control)
            {
                Debug.WriteLine("Keycode : CTRL left.");
                SearchPrevious();
            }
        }

        private void RichTextBoxZ1Validated(object sender, EventArgs e)
        {
            // Setting the search box text fires its TextChanged, so the selection becomes the new
            // search term and the count is refreshed before Validated is raised.
            boxedTextBox1.Text = richTextBoxZ1.SelectedText;
            if (Validated != null) Validated(sender, e);
        }

        private void BoxedTextBox1TextChanged(object sender, EventArgs e)
        {
            // Trimmed, so leading and trailing spaces typed in the search box are not searched
            // for.
            Search(boxedTextBox1.Text.Trim());
        }

        /// <summary>
        /// Total from the last Search, kept so stepping can redisplay it without searching again.
        /// </summary>
        private int mCount;

        public void Search(string what)
        {
            richTextBoxZ1.Search(what, out mCount);
            CaptionCount(richTextBoxZ1.CurrCount, mCount);
        }

        public void SearchNext()
        {
            richTextBoxZ1.SearchNext();
            CaptionCount(richTextBoxZ1.CurrCount, mCount);
        }

        public void SearchPrevious()
        {
            richTextBoxZ1.SearchPrevious();
            CaptionCount(richTextBoxZ1.CurrCount, mCount);
        }

        public void CaptionCount(int count, int total)
        {
            // When all three markers are present, everything from the first '(' is rebuilt:
            // "Search ( 1 of 3 )" becomes "Search ( 2 of 3 )". Otherwise the counter is appended,
            // so the designer caption "Search" becomes "Search ( 0 of 0 )" after an empty search.
            if (boxedTextBox1.Caption.IndexOf(" (", StringComparison.Ordinal) > -1 &&
               boxedTextBox1.Caption.IndexOf(" of ", StringComparison.Ordinal) > -1 &&
               boxedTextBox1.Caption.IndexOf(" )", StringComparison.Ordinal) > -1)
                boxedTextBox1.Caption = boxedTextBox1.Caption.Split('(')[0] +
                    "( " + count + " of " + total + " )";
            else boxedTextBox1.Caption = boxedTextBox1.Caption + " ( " + count + " of " + total + " )";
        }

        #region " Win Form Designer : Dispose, InitializeComponent "

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
#pragma warning disable CC0068 // Unused parameter
        protected override void Dispose(bool disposing)
#pragma warning restore CC0068 // Unused parameter
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
#pragma warning disable CC0068 // Unused parameter
        private void InitializeComponent()
#pragma warning restore CC0068 // Unused parameter
        {
            this.richTextBoxZ1 = new RichTextBoxZ();
            this.boxedTextBox1 = new BoxedTextBox();
            this.groupBox1 = new GroupBox();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // richTextBoxZ1
            // 
            this.richTextBoxZ1.Anchor = ((AnchorStyles)(((((AnchorStyles.Top | AnchorStyles.Bottom)
            | AnchorStyles.Left)
            | AnchorStyles.Right))));
            this.richTextBoxZ1.Crypt = false;
            this.richTextBoxZ1.Font = new Font("Arial", 11.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.richTextBoxZ1.Guid = "0911faa1";
            this.richTextBoxZ1.HideSelection = false;
            this.richTextBoxZ1.Id = 0;
            this.richTextBoxZ1.Location = new Point(7, 20);
            this.richTextBoxZ1.Mapped = false;
            this.richTextBoxZ1.Name = "richTextBoxZ1";
            this.richTextBoxZ1.Size = new Size(449, 282);
            this.richTextBoxZ1.TabIndex = 0;
            this.richTextBoxZ1.Tag = "Search";
            this.richTextBoxZ1.Text = "";
            // 
            // boxedTextBox1
            // 
            this.boxedTextBox1.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)
            );
            this.boxedTextBox1.Caption = "Search";
            this.boxedTextBox1.CaptionColor = System.Drawing.SystemColors.ControlText;
            this.boxedTextBox1.Crypt = false;
            this.boxedTextBox1.DrillMe = true;
            this.boxedTextBox1.Font = new Font("Arial", 11.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.boxedTextBox1.Guid = "0820cd3c";
            this.boxedTextBox1.Id = 0;
            this.boxedTextBox1.Location = new Point(8, 306);
            this.boxedTextBox1.Mapped = false;
            this.boxedTextBox1.Margin = new System.Windows.Forms.Padding(4);
            this.boxedTextBox1.Name = "boxedTextBox1";
            this.boxedTextBox1.PasswordChar = '\0';
            this.boxedTextBox1.ReadOnly = false;
            this.boxedTextBox1.Size = new Size(446, 56);
            this.boxedTextBox1.TabIndex = 1;
            this.boxedTextBox1.Tag = "Search";
            // 
            // groupBox1
            // 
            this.groupBox1.Anchor = ((AnchorStyles)(((((AnchorStyles.Top | AnchorStyles.Bottom)
            | AnchorStyles.Left)
            | AnchorStyles.Right))));
            this.groupBox1.Controls.Add(this.richTextBoxZ1);
            this.groupBox1.Controls.Add(this.boxedTextBox1);
            this.groupBox1.Location = new Point(2, 0);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new Size(462, 370);
            this.groupBox1.TabIndex = 2;
            this.groupBox1.TabStop = false;
            this.groupBox1.Tag = "searchText";
            this.groupBox1.Text = "Text";
            // 
            // SearchRichTextBox
            // 
            this.AutoScaleDimensions = new SizeF(8, 17);
            this.Controls.Add(this.groupBox1);
            this.DrillMe = true;
            this.Name = "SearchRichTextBox";
            this.Size = new Size(465, 375);
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        bool IControl.CausesValidation
        {
            get => this.CausesValidation;
            set => this.CausesValidation = value;
        }

        System.Windows.Forms.Control.ControlCollection IControl.Controls
        {
            get => this.Controls;
        }

        System.Windows.Forms.Control IControl.Parent
        {
            get => this.Parent;
        }

        /// <summary>
        /// The IControl members forward to this control; Select goes to the base implementation.
        /// </summary>
        bool IControl.Focus()
        {
            return this.Focus();
        }

        void IControl.Select()
        {
            base.Select();
        }

        string IName.Name
        {
            get => this.Name;
            set => this.Name = value;
        }

        object ITag.Tag
        {
            get => this.Tag;
            set => this.Tag = value;
        }

        #endregion

    }
}
