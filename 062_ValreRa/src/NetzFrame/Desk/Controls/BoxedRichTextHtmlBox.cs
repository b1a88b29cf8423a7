/*
 * An editor control that shows a rich text box on its Text tab and a browser preview on its HTML
 * tab. To render, the text is wrapped in html tags if they are missing and written to this
 * instance's temp file under Local.NetzFolderLocation\Temp. The browser then navigates to that
 * file. Rendering happens when the HTML tab is selected, when the text changes while that tab is
 * showing, or when IsHtml is set to true. The inner box's events are raised again as this
 * control's own events. A double-click on the tabs raises Navigate or Edit.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using ValreRa.NetzFrame.Data.HardDrive;
using ValreRa.NetzFrame.Events;
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Desk.Controls
{
    public class BoxedRichTextHtmlBox : UserControlZ, IEditControl, ITag, IName
    {
        /// <summary>
        /// The Temp folder path plus a new GUID, with no extension, so each instance has its own
        /// file. The file is rewritten on every render.
        /// </summary>
        readonly string mFilePathName;

        #region Delegates & Events

        public event VoidBoolStringParamEventHandler Edit;
        public event VoidStringParamEventHandler Navigate;
        /// <summary>
        /// These hide the inherited events and are raised only by the inner text box's handlers, so
        /// subscribers see the text box's events, not the UserControl's.
        /// </summary>
        public new event EventHandler Validated;
        public new event CancelEventHandler Validating;
        public new event EventHandler TextChanged;
        public new event KeyEventHandler KeyDown;

        #endregion

        #region Private fields

        private Container components = null;
        private GroupBox groupBox1;
        private WebBrowser webBrowser1;
        private bool mIsHtml;
        private TabControl tabControl1;
        private TabPage tabPage1;
        private TabPage tabPage2;
        private RichTextBoxZ richTextBoxZ1;
        private bool mCrypt;

        #endregion

        #region Construction, Initialize Components & Dispose

        public BoxedRichTextHtmlBox()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();

            Enter += BoxedTextBoxEnter;
            Leave += BoxedTextBoxLeave;

            richTextBoxZ1.TextChanged += RichTextBoxZ1TextChanged;
            richTextBoxZ1.KeyDown += RichTextBoxZ1KeyDown;
            richTextBoxZ1.Validating += RichTextBoxZ1Validating;
            richTextBoxZ1.Validated += RichTextBoxZ1Validated;
            tabControl1.SelectedIndexChanged += TabControl1SelectedIndexChanged;
            tabControl1.MouseDoubleClick += TabControl1MouseDoubleClick;

            // The folder is created before the GUID is appended, so the later StreamWriter does
            // not fail on a missing directory.
            mFilePathName = Local.NetzFolderLocation + @"Temp\";

            if (!new Folder().Exists(mFilePathName))
                new Folder().Create(mFilePathName);

            mFilePathName += System.Guid.NewGuid();

            SetStyle(ControlStyles.StandardDoubleClick, true);
            UpdateStyles();
        }

        /// <summary>
        /// Internal callers put focus on the inner text box. IControl.Focus still focuses the
        /// UserControl itself.
        /// </summary>
        internal new void Focus()
        {
            richTextBoxZ1.Focus();
        }

        void TabControl1MouseDoubleClick(object sender, MouseEventArgs e)
        {
            #region Process Edit Event

            // Index 1 is the HTML tab and sends the temp file path to Navigate. Index 0 is the
            // Text tab and sends the read-only flag and the text to Edit. Nothing is raised when
            // there is no subscriber.
            if (tabControl1.SelectedIndex == 1 && Navigate != null)
                Navigate(mFilePathName);
            else if (tabControl1.SelectedIndex == 0 && Edit != null)
                Edit(richTextBoxZ1.ReadOnly, richTextBoxZ1.Text);

            #endregion
        }

        private void RichTextBoxZ1Validated(object sender, EventArgs e)
        {
            #region Process Validated Event

            if (Validated != null)
                Validated(sender, e);

            #endregion
        }

        private void RichTextBoxZ1Validating(object sender, CancelEventArgs e)
        {
            #region Process Validating Event

            // The same CancelEventArgs is passed on, so a subscriber that sets Cancel also cancels
            // the inner box's validation.
            if (Validating != null)
                Validating(sender, e);

            #endregion
        }

        private void RichTextBoxZ1KeyDown(object sender, KeyEventArgs e)
        {
            #region Process KeyDown Event

            if (KeyDown != null)
                KeyDown(sender, e);

            #endregion
        }

        private void RichTextBoxZ1TextChanged(object sender, EventArgs e)
        {
            #region Process TextChanged Event

            if (TextChanged != null)
            {
                // Unlike the other forwarded events, the sender here is this control and the args
                // are null.
                TextChanged(this, null);
            }

            // This keeps the preview in step while it is visible, so each text change rewrites the
            // file and reloads the browser.
            if (tabControl1.SelectedIndex == 1)
                DisplayHtml(richTextBoxZ1.Text);

            #endregion
        }

        public bool Crypt
        {
            get { return mCrypt; }
            set { mCrypt = value; }
        }

        public string SelectedText
        {
            get { return richTextBoxZ1.SelectedText; }
            set { richTextBoxZ1.SelectedText = value; }
        }

        public Color SelectionBackColor
        {
            get { return richTextBoxZ1.SelectionBackColor; }
            set { richTextBoxZ1.SelectionBackColor = value; }
        }

        private void TabControl1SelectedIndexChanged(object sender, EventArgs e)
        {
            int i = tabControl1.SelectedIndex;

            // Switching back to the Text tab leaves the temp file as it is.
            if (i != 1) return;

            DisplayHtml(richTextBoxZ1.Text);
        }

        public TabControl Tc
        {
            get { return tabControl1; }
        }

        /// <summary>
        /// This hides the inherited Dispose, so the temp file is deleted only when Dispose is
        /// called through a BoxedRichTextHtmlBox reference.
        /// </summary>
        public new void Dispose()
        {
            base.Dispose();

            if (System.IO.File.Exists(mFilePathName))
                System.IO.File.Delete(mFilePathName);
        }

        #endregion

        #region Public Properties

        public bool ReadOnly
        {
            get { return richTextBoxZ1.ReadOnly; }
            set { richTextBoxZ1.ReadOnly = value; }
        }

        public string Caption
        {
            get { return groupBox1.Text; }
            set { groupBox1.Text = value; }
        }

        public Color CaptionColor
        {
            get { return groupBox1.ForeColor; }
            set { groupBox1.ForeColor = value; }
        }

        /// <summary>
        /// Setting this fires the inner TextChanged, which re-renders the preview if the HTML tab
        /// is selected.
        /// </summary>
        public string Text
        {
            get { return richTextBoxZ1.Text; }
            set { richTextBoxZ1.Text = value; }
        }

        #endregion

        #region Private Methods

        private void DisplayHtml(string text)
        {
            WriteText(HtmlDoc(text));
            webBrowser1.Navigate(mFilePathName);
        }

        /// <summary>
        /// For example, "hi" becomes "&lt;html&gt;\r\nhi\r\n&lt;/html&gt;". The check ignores case
        /// but matches only the exact "&lt;html&gt;" tag, so "&lt;html lang='en'&gt;" gets another
        /// opening tag in front.
        /// </summary>
        private static string HtmlDoc(string text)
        {
            if (text.ToLower().IndexOf("<html>", StringComparison.Ordinal) < 0)
                text = "<html>\r\n" + text;

            if (text.ToLower().IndexOf("</html>", StringComparison.Ordinal) < 0)
                text += "\r\n</html>";

            return text;
        }

        private void WriteText(string text)
        {
            // The file is overwritten on each render, not appended to.
            using (var stream = new StreamWriter(mFilePathName))
            {
                stream.Write(text);
            }
        }

        public bool IsHtml
        {
            get { return mIsHtml; }
            set
            {
                mIsHtml = value;
                // Changing the index raises SelectedIndexChanged, which renders. The call below
                // also covers the case where the index was already 1 and no event fires, so the
                // preview may render twice.
                tabControl1.SelectedIndex = value ? 1 : 0;
                if (value && tabControl1.SelectedIndex == 1)
                    DisplayHtml(richTextBoxZ1.Text);
            }
        }

        #endregion

        #region IEditControl Members

        public string[] Lines
        {
            get { return richTextBoxZ1.Lines; }
            set { richTextBoxZ1.Lines = value; }
        }

        public void Search(string what, out int count)
        {
            richTextBoxZ1.Search(what, out count);
        }

        public void SearchNext()
        {
            richTextBoxZ1.SearchNext();
        }

        public void SearchPrevious()
        {
            richTextBoxZ1.SearchPrevious();
        }

        public int CurrCount
        {
            get { return richTextBoxZ1.CurrCount; }
        }

        public void ClearTextChangedEvent()
        {
            // This removes all subscribers to this control's TextChanged. The inner box's handler
            // stays, so the preview still updates.
            TextChanged = null;
        }

        #endregion

        private void BoxedTextBoxEnter(object sender, EventArgs e)
        {
            // Bold caption while the control has focus, regular again on Leave.
            groupBox1.Font = new Font(groupBox1.Font, FontStyle.Bold);
        }

        private void BoxedTextBoxLeave(object sender, EventArgs e)
        {
            groupBox1.Font = new Font(groupBox1.Font, FontStyle.Regular);
        }

        #region Component Designer generated code

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // This only disposes the designer container; the temp file is deleted by the public
            // Dispose.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            groupBox1 = new GroupBox();
            tabControl1 = new TabControl();
            tabPage1 = new TabPage();
            richTextBoxZ1 = new RichTextBoxZ();
            tabPage2 = new TabPage();
            webBrowser1 = new WebBrowser();
            groupBox1.SuspendLayout();
            tabControl1.SuspendLayout();
            tabPage1.SuspendLayout();
            tabPage2.SuspendLayout();
            SuspendLayout();
            // 
            // groupBox1
            // 
            groupBox1.Anchor = (AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom)
                | AnchorStyles.Left)
                | AnchorStyles.Right);
            groupBox1.Controls.Add(tabControl1);
            groupBox1.Location = new Point(0, 0);
            groupBox1.Name = "groupBox1";
            groupBox1.Size = new Size(280, 288);
            groupBox1.TabIndex = 0;
            groupBox1.TabStop = false;
            groupBox1.Text = "BoxedTextHTMLBox";
            // 
            // tabControl1
            // 
            tabControl1.Anchor = (AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom)
                | AnchorStyles.Left)
                | AnchorStyles.Right);
            tabControl1.Controls.Add(tabPage1);
            tabControl1.Controls.Add(tabPage2);
            tabControl1.Cursor = Cursors.Hand;
            tabControl1.Location = new Point(8, 24);
            tabControl1.Name = "tabControl1";
            tabControl1.SelectedIndex = 0;
            tabControl1.Size = new Size(272, 264);
            tabControl1.TabIndex = 0;
            tabControl1.Tag = "TextHTMLTab";
            // 
            // tabPage1
            // 
            tabPage1.BorderStyle = BorderStyle.Fixed3D;
            tabPage1.Controls.Add(richTextBoxZ1);
            tabPage1.Location = new Point(4, 26);
            tabPage1.Name = "tabPage1";
            tabPage1.Padding = new Padding(3);
            tabPage1.Size = new Size(264, 234);
            tabPage1.TabIndex = 0;
            tabPage1.Text = "Text";
            tabPage1.ToolTipText = "Text Doc";
            tabPage1.UseVisualStyleBackColor = true;
            // 
            // richTextBoxZ1
            // 
            richTextBoxZ1.Anchor = (AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom)
                | AnchorStyles.Left)
                | AnchorStyles.Right);
            richTextBoxZ1.Crypt = false;
            richTextBoxZ1.Font = new Font("Arial", 11.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            richTextBoxZ1.Guid = "349924da";
            richTextBoxZ1.HideSelection = false;
            richTextBoxZ1.Id = (uint)0;
            richTextBoxZ1.Location = new Point(0, 8);
            richTextBoxZ1.Mapped = false;
            richTextBoxZ1.Name = "richTextBoxZ1";
            richTextBoxZ1.Size = new Size(260, 228);
            richTextBoxZ1.TabIndex = 0;
            richTextBoxZ1.Tag = "RichTextBoxZ";
            richTextBoxZ1.Text = "";
            // 
            // tabPage2
            // 
            tabPage2.BorderStyle = BorderStyle.Fixed3D;
            tabPage2.Controls.Add(webBrowser1);
            tabPage2.Location = new Point(4, 26);
            tabPage2.Name = "tabPage2";
            tabPage2.Padding = new Padding(3);
            tabPage2.Size = new Size(264, 234);
            tabPage2.TabIndex = 1;
            tabPage2.Text = "HTML";
            tabPage2.ToolTipText = "Web Page";
            tabPage2.UseVisualStyleBackColor = true;
            // 
            // webBrowser1
            // 
            webBrowser1.Anchor = (AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom)
                | AnchorStyles.Left)
                | AnchorStyles.Right);
            webBrowser1.Location = new Point(6, 7);
            webBrowser1.MinimumSize = new Size(20, 20);
            webBrowser1.Name = "webBrowser1";
            webBrowser1.Size = new Size(251, 220);
            webBrowser1.TabIndex = 0;
            // 
            // BoxedRichTextHtmlBox
            // 
            AutoScaleDimensions = new SizeF(8F, 17F);
            Controls.Add(groupBox1);
            DrillMe = true;
            Guid = "1b304955";
            Name = "BoxedRichTextHtmlBox";
            Size = new Size(285, 295);
            groupBox1.ResumeLayout(false);
            tabControl1.ResumeLayout(false);
            tabPage1.ResumeLayout(false);
            tabPage2.ResumeLayout(false);
            ResumeLayout(false);
        }

        /// <summary>
        /// These explicit members pass straight to the UserControl's own members, not to the hiding
        /// members declared above.
        /// </summary>
        bool IControl.CausesValidation
        {
            get { return base.CausesValidation; }
            set { base.CausesValidation = value; }
        }

        Control.ControlCollection IControl.Controls
        {
            get { return base.Controls; }
        }

        Control IControl.Parent
        {
            get { return base.Parent; }
        }

        bool IControl.Focus()
        {
            return base.Focus();
        }

        void IControl.Select()
        {
            base.Select();
        }

        #endregion

        /// <summary>
        /// Passes straight to Control.Name.
        /// </summary>
        string IName.Name
        {
            get { return Name; }
            set { Name = value; }
        }

        object ITag.Tag
        {
            get { return Tag; }
            set { Tag = value; }
        }
    }
}
