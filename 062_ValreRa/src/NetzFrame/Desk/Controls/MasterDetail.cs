/*
 * Hosts a two-tab master/detail view: the first tab holds a SearchMaster, and the second holds a
 * group box into which AddDetail places a DbControl of a requested type. AddDetail creates that
 * control when Drill.DownControl finds none, loads it with the master's selected rows and raises
 * SetMenu. Switching tabs raises Master or Detail for the host. Search pairs a text box with
 * Database and Memory radio buttons, and the checked button decides whether text changes raise
 * SearchDatabase or SearchMemory. Status text goes to the host form through ParentForm cast to
 * IMessage.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using ValreRa.NetzFrame.Data;
using ValreRa.NetzFrame.Events;
using ValreRa.NetzFrame.Exceptions;
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Desk.Controls
{
    [Serializable]
    public class MasterDetail : UserControlZ
    {
        private readonly DbControlTable mDbControlTable = new DbControlTable();
        #region Declarations

        private bool mChangeTabOnSetSearchDatabase = true;

        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.TabPage tabPage2;
        private SearchMaster searchMaster1;
        private System.Windows.Forms.GroupBox groupBox1;

        private IContainer components = null;

        #endregion

        #region Constructors

        public MasterDetail()
        {
            InitializeComponent();

            CausesValidation = false;

            //event handler definition
            tabControl1.Selecting += TabControl1Selecting;
            GetControl += MasterDetailGetControl;
        }

        #endregion

        #region Public Properties

        public bool ChangeTabOnSetSearchDatabase
        {
            get { return mChangeTabOnSetSearchDatabase; }
            set { mChangeTabOnSetSearchDatabase = value; }
        }

        public bool SetSearchDatabase
        {
            get { return searchMaster1.SetSearchDatabase; }
            set
            {
                searchMaster1.SetSearchDatabase = value;
                // Only a true value switches tabs, so turning database search off leaves the
                // current tab as it is. ChangeTabOnSetSearchDatabase is true by default and can
                // suppress the switch.
                if (value && mChangeTabOnSetSearchDatabase)
                    tabControl1.SelectedIndex = 0;
            }
        }

        public int SelectedIndex
        {
            get { return tabControl1.SelectedIndex; }
        }

        /// <summary>
        /// Set only by AddDetail. It is null until the first call and afterwards holds the detail
        /// control last shown in the second tab.
        /// </summary>
        public DbControl ActiveDbControl
        {
            get;
            private set;
        }

        public DbControlTable DBcontrolTable
        {
            get { return mDbControlTable; }
        }

        #endregion

        #region Public Events

        public event EventHandler Master;
        public event EventHandler Detail;
        /// <summary>
        /// Raised by AddDetail with two values: whether the detail is read-only, and whether the
        /// master has any selected rows.
        /// </summary>
        public event VoidBoolBoolParamEventHandler SetMenu;

        #endregion

        #region Private Event Handlers

        /// <summary>
        /// Answers GetControl with the Search control that
        /// searchMaster1.GetControll&lt;Search&gt;() returns, not with this control itself.
        /// </summary>
        private void MasterDetailGetControl(out Control item)
        {
            item = searchMaster1.GetControll<Search>();
        }

        #endregion

        #region Other Public Methods

        /// <summary>
        /// Clears any status message on the host form, then raises Master for index 0 or Detail for
        /// index 1, both with null EventArgs. Any other index, such as a third tab added in the
        /// designer, throws AppException.
        /// </summary>
        private void TabControl1Selecting(object sender, TabControlCancelEventArgs e)
        {
            // A null ParentForm passes the cast and skips the clear. A parent form that does not
            // implement IMessage makes the cast throw InvalidCastException.
            IMessage fm = (IMessage)ParentForm;
            if (fm != null) fm.Message = "";
            switch (tabControl1.SelectedIndex)
            {
                case 0:
                    if (Master != null) Master(this, null);
                    // ReSharper disable once RedundantJumpStatement
                    break;

                case 1:
                    if (Detail != null) Detail(this, null);
                    break;

                default:
                    throw new AppException("tabControl1_Selecting SelectedIndex value error.");
            }
        }

        /// <summary>
        /// Tab numbers here are 1-based: b = 1 renames the master tab and b = 2 the detail tab,
        /// unlike the 0-based SelectedIndex. A value of 0 or 3 throws AppException.
        /// </summary>
        public void Caption(byte b, string val)
        {
            switch (b)
            {
                case 1:
                    tabPage1.Text = val;
                    break;

                case 2:
                    tabPage2.Text = val;
                    break;

                default:
                    throw new AppException("Caption(byte b, string val) switch value error.");
            }
        }

        /// <summary>
        /// Shows a detail control of type T in the second tab and returns the same ActiveDbControl
        /// object, typed as IDisposable, which every Control implements. T must be a DbControl type
        /// with a public parameterless constructor, or the cast or Activator.CreateInstance throws.
        /// </summary>
        public IDisposable AddDetail<T>() where T : class
        {
            T detail;
            // An existing T found by Drill.DownControl is reused, and its Data is cleared before
            // fresh rows are assigned below.
            if (Drill.DownControl<T>(Controls, out detail))
            {
                if (detail == null) throw new AppException("AddDetail<T>(ref T Detail) null error.");
                ActiveDbControl = (DbControl)(object)detail;
                ActiveDbControl.Data = null;
            }
            else
            {
                // On first use the new control is sized, named, wired to PopHeader and added to
                // groupBox1, so later calls can find it and take the reuse branch.
                ActiveDbControl = (DbControl)(object)Activator.CreateInstance<T>();

                ActiveDbControl.Dock = DockStyle.Fill;
                ActiveDbControl.Location = new System.Drawing.Point(6, 22);
                ActiveDbControl.Margin = new Padding(3, 4, 3, 4);
                ActiveDbControl.Name =
                    StringZz.Split(ActiveDbControl.GetType().ToString(), '.', 4L) + "1";
                ActiveDbControl.Size = new System.Drawing.Size(363, 280);
                ActiveDbControl.TabIndex = 0;
                // PopHeader is subscribed only here, at creation, so a reused instance keeps a
                // single subscription.
                ActiveDbControl.PopHeader += MDbControlPopHeader;
                ActiveDbControl.PopControlCaptions(false);
                groupBox1.Controls.Add(ActiveDbControl);
            }

            // Both paths end with Mode reset to None and Data set to the master's current
            // SelectedRows, so the detail reflects the selection at the time of the call.
            ActiveDbControl.Mode = DbMode.None;
            ActiveDbControl.Data = searchMaster1.SelectedRows;
            
            // Example: a ReadOnly detail with 3 selected rows raises SetMenu(true, true), and a
            // ReadWrite one with no selection raises SetMenu(false, false).
            if (SetMenu != null) SetMenu(ActiveDbControl.EditMode == EditModeType.ReadOnly, searchMaster1.SelectedRows.Count>0);
            ActiveDbControl.Visible = true;
            ActiveDbControl.Enabled = true;
            ActiveDbControl.BringToFront();
            ActiveDbControl.Select();

            // Init runs last, after Data is set and the control is visible and selected.
            if (ActiveDbControl is IInit) (ActiveDbControl as IInit).Init();
            return ActiveDbControl;
        }

        /// <summary>
        /// Searches this MasterDetail's own Controls, including both tabs, for a DataGridView to
        /// hand back through PopHeader. If none is found it throws AppException.
        /// </summary>
        private void MDbControlPopHeader(out DataGridView dgv)
        {
            if (!Drill.DownControl<DataGridView>(Controls, out dgv))
                throw new AppException("mDBControl_PopHeader(out DataGridView dgv) Drill error.");
        }

        #endregion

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
            tabControl1 = new System.Windows.Forms.TabControl();
            tabPage1 = new System.Windows.Forms.TabPage();
            searchMaster1 = new SearchMaster();
            tabPage2 = new System.Windows.Forms.TabPage();
            groupBox1 = new System.Windows.Forms.GroupBox();
            tabControl1.SuspendLayout();
            tabPage1.SuspendLayout();
            tabPage2.SuspendLayout();
            SuspendLayout();
            // // tabControl1
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
            this.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl1.Location = new System.Drawing.Point(0, 0);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(476, 441);
            this.tabControl1.TabIndex = 0;
            // // tabPage1
            this.tabPage1.Controls.Add(this.searchMaster1);
            this.tabPage1.Location = new System.Drawing.Point(4, 26);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(468, 411);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "Master";
            this.tabPage1.UseVisualStyleBackColor = true;
            // // searchMaster1
            this.searchMaster1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.searchMaster1.CausesValidation = false;
            this.searchMaster1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.searchMaster1.DrillMe = true;
            this.searchMaster1.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            this.searchMaster1.Guid = "cc094b64";
            this.searchMaster1.Id = ((uint) (1u));
            this.searchMaster1.Location = new System.Drawing.Point(3, 3);
            this.searchMaster1.Mapped = false;
            this.searchMaster1.Margin = new System.Windows.Forms.Padding(4);
            this.searchMaster1.Name = "searchMaster1";
            this.searchMaster1.SetSearchDatabase = false;
            this.searchMaster1.Size = new System.Drawing.Size(462, 405);
            this.searchMaster1.TabIndex = 0;
            this.searchMaster1.Tag = "SearchMaster";
            // // tabPage2
            this.tabPage2.Controls.Add(this.groupBox1);
            this.tabPage2.Location = new System.Drawing.Point(4, 26);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage2.Size = new System.Drawing.Size(468, 411);
            this.tabPage2.TabIndex = 1;
            this.tabPage2.Text = "Detail";
            this.tabPage2.UseVisualStyleBackColor = true;
            // // groupBox1
            this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles) ((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox1.Location = new System.Drawing.Point(4, 4);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(464, 404);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Tag = "Detail";
            // // MasterDetail
            AutoScaleDimensions = new System.Drawing.SizeF(((float) (8.0f)), ((float) (17.0f)));
            CausesValidation = false;
            Controls.Add(this.tabControl1);
            DrillMe = true;
            Guid = "e024c009";
            Name = "MasterDetail";
            Size = new System.Drawing.Size(476, 441);
            tabControl1.ResumeLayout(false);
            tabPage1.ResumeLayout(false);
            tabPage2.ResumeLayout(false);
            ResumeLayout(false);
        }
        #endregion
    }
    /// <summary>
    /// Neither radio button is checked by the designer code, so SearchData only posts a prompt
    /// until a host or the user picks Database or Memory.
    /// </summary>
    [Serializable]
    public class Search : UserControlZ, IDbControl, IEdDb, IControl, IKey, IId, IName, ITag
    {
        /// <summary>
        /// Mode defaults to GetAll and EditMode to ReadWrite. This class only stores both values
        /// and never reads them itself.
        /// </summary>
        private DbMode mDbMode = DbMode.GetAll;
        string mDBsetname = "";
        EditModeType mEditMode = EditModeType.ReadWrite;
        private BoxedTextBox boxedTextBox1;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.RadioButton radioButton2;
        private System.Windows.Forms.RadioButton radioButton1;
        private IContainer components = null;

        public Search()
        {
            InitializeComponent();
            Load += SearchLoad;
        }

        public string DBsetname
        {
            get
            {
                return mDBsetname;
            }
            set
            {
                mDBsetname = value;
            }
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
        /// ReadOnly locks only the text box and is independent of EditMode.
        /// </summary>
        public bool ReadOnly
        {
            get { return boxedTextBox1.ReadOnly; }
            set { boxedTextBox1.ReadOnly = value; }
        }

        public EditModeType EditMode
        {
            get { return mEditMode; }
            set { mEditMode = value; }
        }

        public DbMode Mode
        {
            get { return mDbMode; }
            set { mDbMode = value; }
        }

        /// <summary>
        /// Hides Control.Text with the text box's text. Code that holds this object as a Control
        /// gets the user control's own Text instead.
        /// </summary>
        public string Text
        {
            get { return boxedTextBox1.Text; }
            set { boxedTextBox1.Text = value; }
        }

        /// <summary>
        /// Only an empty string counts as no data, so whitespace-only text counts as data here,
        /// while the Memory search in SearchData trims before it tests.
        /// </summary>
        public bool HasData
        {
            get { return boxedTextBox1.Text != ""; }
        }

        #region Public Events

        public event EventHandler SearchDatabase;
        public event EventHandler SearchMemory;

        #endregion

        #region MyEvents

        /// <summary>
        /// Handlers are wired on Load rather than in the constructor, and Store.Db.Add registers
        /// the control at the same point. A control that is never loaded is not registered and does
        /// not react to radio changes or double-clicks.
        /// </summary>
        private void SearchLoad(object sender, EventArgs e)
        {
            // CheckedChanged on radioButton1 fires both when it becomes checked and when choosing
            // Memory unchecks it, so a switch either way reruns SearchData.
            radioButton1.CheckedChanged += SearchData;
            boxedTextBox1.GetControl += BoxedTextBox1GetControl;
            Store.Db.Add(this);
            this.DoubleClick += Search_DoubleClick;
            radioButton1.DoubleClick += Search_DoubleClick;
            radioButton2.DoubleClick += Search_DoubleClick;
            boxedTextBox1.DoubleClick += Search_DoubleClick;
            groupBox1.DoubleClick += Search_DoubleClick;
        }

        public bool SetSearchDatabase
        {
            get { return radioButton1.Checked; }
            set { radioButton1.Checked = value; }
        }

        /// <summary>
        /// Double-clicking anywhere on the control reruns the search for the current mode without
        /// the text having to change.
        /// </summary>
        private void Search_DoubleClick(object sender, EventArgs e)
        {
          SearchData(null, null);
        }


        #endregion

        private void BoxedTextBox1GetControl(out Control item)
        {
            item = this;
        }

        /// <summary>
        /// Rebinds the text box's TextChanged to the event for the checked mode, then runs one
        /// search right away.
        /// </summary>
        public void SearchData(object sender, EventArgs e)
        {
            if (radioButton1.Checked)
            {
                // ClearTextChangedEvent is called before each new lambda is attached, since this
                // method reruns on every radio change and double-click.
                boxedTextBox1.ClearTextChangedEvent();
                boxedTextBox1.TextChanged += aText => SearchDatabase?.Invoke(boxedTextBox1, null);
                // The database search fires at once even when the text is empty, unlike the memory
                // search below.
                if(SearchDatabase!=null) SearchDatabase(boxedTextBox1, null);
            }
            else if (radioButton2.Checked)
            {
                boxedTextBox1.ClearTextChangedEvent();
                boxedTextBox1.TextChanged += aText => SearchMemory?.Invoke(boxedTextBox1, null);
                // The memory search fires only for non-blank text: "  " trims to "" and raises
                // nothing.
                if (SearchMemory != null && boxedTextBox1.Text.Trim() != "") SearchMemory(boxedTextBox1, null);
                IMessage fm = (IMessage) ParentForm;

                if (fm != null) fm.Message = "";
            }
            else
            {
                IMessage fm = (IMessage) ParentForm;
                if (fm != null) fm.Message = "Choose Database or Memory";
            }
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
            boxedTextBox1 = new BoxedTextBox();
            groupBox1 = new System.Windows.Forms.GroupBox();
            radioButton2 = new System.Windows.Forms.RadioButton();
            radioButton1 = new System.Windows.Forms.RadioButton();
            groupBox1.SuspendLayout();
            SuspendLayout();
            // // boxedTextBox1
            boxedTextBox1.Anchor =
              ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            boxedTextBox1.Caption = "Search";
            boxedTextBox1.CaptionColor = System.Drawing.SystemColors.ControlText;
            boxedTextBox1.CausesValidation = false;
            boxedTextBox1.Crypt = false;
            boxedTextBox1.DrillMe = true;
            boxedTextBox1.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Regular,
              System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            boxedTextBox1.Guid = "";
            boxedTextBox1.Id = ((uint) (1u));
            boxedTextBox1.Location = new System.Drawing.Point(0, 0);
            boxedTextBox1.Mapped = false;
          boxedTextBox1.Margin = new System.Windows.Forms.Padding(4);
            boxedTextBox1.Name = "boxedTextBox1";
            boxedTextBox1.PasswordChar = '\0';
            boxedTextBox1.ReadOnly = false;
            boxedTextBox1.Size = new System.Drawing.Size(238, 47);
            boxedTextBox1.TabIndex = 0;
            boxedTextBox1.Tag = "@Search";
            // // groupBox1
            groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles) (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right))));
            groupBox1.Controls.Add(radioButton2);
            groupBox1.Controls.Add(radioButton1);
            groupBox1.Location = new System.Drawing.Point(242, 0);
            groupBox1.Name = "groupBox1";
            groupBox1.Size = new System.Drawing.Size(150, 44);
            groupBox1.TabIndex = 1;
            groupBox1.TabStop = false;
            // // radioButton2
            radioButton2.AutoSize = true;
            radioButton2.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular,
              System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            radioButton2.Location = new System.Drawing.Point(83, 20);
            radioButton2.Name = "radioButton2";
            radioButton2.Size = new System.Drawing.Size(63, 18);
            radioButton2.TabIndex = 1;
            radioButton2.TabStop = true;
            radioButton2.Text = "Memory";
            radioButton2.UseVisualStyleBackColor = true;
            // // radioButton1
            radioButton1.AutoSize = true;
            radioButton1.CausesValidation = false;
            radioButton1.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular,
              System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            radioButton1.Location = new System.Drawing.Point(6, 20);
            radioButton1.Name = "radioButton1";
            radioButton1.Size = new System.Drawing.Size(71, 18);
            radioButton1.TabIndex = 0;
            radioButton1.TabStop = true;
            radioButton1.Text = "Database";
            radioButton1.UseVisualStyleBackColor = true;
            // // Search
            AutoScaleDimensions = new System.Drawing.SizeF(((float) (8.0f)), ((float) (17.0f)));
            CausesValidation = false;
            Controls.Add(groupBox1);
            Controls.Add(boxedTextBox1);
            DrillMe = true;
            Id = ((uint) (1u));
            Name = "Search";
            Size = new System.Drawing.Size(397, 49);
            groupBox1.ResumeLayout(false);
            groupBox1.PerformLayout();
            ResumeLayout(false);
        }
        #endregion

        /// <summary>
        /// These explicit interface members forward to the inherited Control members, so code that
        /// holds IControl, IName or ITag reads and changes the real control state.
        /// </summary>
        bool IControl.CausesValidation { get { return CausesValidation; } set { CausesValidation = value; } }

        Control.ControlCollection IControl.Controls { get { return Controls; } }

        Control IControl.Parent { get { return Parent; } }

        event EventHandler IControl.Validated { add { Validated += value; } remove { Validated -= value; } }

        bool IControl.Focus()
        {
            return Focus();
        }

        void IControl.Select()
        {
            base.Select();
        }

        string IName.Name { get { return Name; } set { Name = value; } }

        object ITag.Tag { get { return Tag; } set { Tag = value; } }
    }
}
