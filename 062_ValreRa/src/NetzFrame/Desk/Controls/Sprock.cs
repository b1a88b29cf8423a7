/*
 * A user control that holds a set of stored procedure definitions and registers itself with
 * Store.Db when constructed; its only child, a group box, is hidden. Procedures are looked up by
 * the control's Tag and current Mode. Tag must therefore be set before the parameterless Sproc,
 * Add or the keyed Sprocs overloads are used. Exec only raises ExecEvent to whatever handler has
 * subscribed.
 */
using System.ComponentModel;
using ValreRa.NetzFrame.Data.@base.Objects;
using System.Drawing;
using System.Windows.Forms;
using ValreRa.NetzFrame.Events;
using ValreRa.NetzFrame.Containers;
using ValreRa.NetzFrame.Syztem;

using GroupBox = System.Windows.Forms.GroupBox;

namespace ValreRa.NetzFrame.Desk.Controls
{
    public class Sprock : UserControlZ, ISprock, IEdDb
    {
        /// <summary>
        /// Created once per control and never replaced; every lookup and removal goes through it.
        /// </summary>
        private readonly SprocsSet mSprocsSet;
        private DataTableSprocOutputs mDataTableSprocOutputs;
        private GroupBox groupBox1;
        /// <summary>
        /// Internal, so only code in this assembly can subscribe; Exec does nothing when nobody
        /// has.
        /// </summary>
        internal event VoidControlParamEventHandler ExecEvent;
        /// <summary>
        /// Starts as ReadOnly; nothing in this class reads it.
        /// </summary>
        private EditModeType mEditModeType = EditModeType.ReadOnly;
        public Sprock()
        {
            InitializeComponent();
            mSprocsSet = new SprocsSet();
            // Each instance adds itself to the shared store as soon as it is built.
            Store.Db.Add(this);
        }

        public SprocsSet SprockSet => mSprocsSet;

        public void Exec()
        {
            if (ExecEvent != null) ExecEvent(this);
        }

        public ISqlServerStoredProcedure Sproc(string tag, DbMode mode)
        {
            return (mSprocsSet.Sproc(tag, mode));
        }

        public ISqlServerStoredProcedure Sproc()
        {
            // Tag.ToString() throws NullReferenceException if Tag was never set.
            return (mSprocsSet.Sproc(Tag.ToString(), Mode));
        }

        public void Remove()
        {
            // Removes by Mode only; the Tag plays no part.
            mSprocsSet.Remove(Mode);
        }

        public SqlServerStoredProcedures Sprocs<T>(string key, Ts<T> vals, bool reset = false)
        {
            return (mSprocsSet.Sprocs(Tag.ToString(), Mode, key, vals, reset));
        }

        public SqlServerStoredProcedures Sprocs<T>(string key, T value)
        {
            return (mSprocsSet.Sprocs(Tag.ToString(), Mode, key, value));
        }

        /// <summary>
        /// Unlike the other overloads, passes no tag, mode or key to the set.
        /// </summary>
        public SqlServerStoredProcedures Sprocs(bool reset)
        {
            return (mSprocsSet.Sprocs(reset));
        }

        /// <summary>
        /// Holds the DbMode default until assigned; it picks which procedure the tag-based lookups
        /// and Remove address.
        /// </summary>
        public DbMode Mode { get; set; }


        public EditModeType EditMode
        {
            get => mEditModeType;
            set => mEditModeType = value;
        }

        /// <summary>
        /// Returns the same result as Sproc(): a lookup by Tag and Mode.
        /// </summary>
        public ISqlServerStoredProcedure Add()
        {
            return Sproc();
        }

        public DataTableSprocOutputs Data
        {
            get => mDataTableSprocOutputs;
            set => mDataTableSprocOutputs = value;
        }



        #region " Win Form Designer : Dispose, InitializeComponent "

        private System.ComponentModel.IContainer components = null;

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

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
#pragma warning disable CC0068 // Unused parameter
        private void InitializeComponent()
#pragma warning restore CC0068 // Unused parameter
        {
            this.groupBox1 = new GroupBox();
            this.SuspendLayout();

            this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)(((((System.Windows.Forms.AnchorStyles.Top
            | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right))));
            this.groupBox1.Location = new Point(8, 8);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new Size(112, 88);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Sprock";
            this.groupBox1.Visible = false;
            this.AutoScaleDimensions = new SizeF(8, 17);
            this.Controls.Add(this.groupBox1);
            this.Name = "Sprock";
            this.Size = new Size(125, 104);
            this.ResumeLayout(false);
        }

        object ITag.Tag
        {
            get => this.Tag;
            set => this.Tag = value;
        }

        #endregion
    }
}
