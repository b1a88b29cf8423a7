/*
 * Extends the grid so that each time a data source is assigned, a chosen set of columns is resized
 * to fit all their cells. It also gives the grid the key, Guid and mapped members of IKey. The
 * column indices are held until the next DataSource assignment or explicit call to
 * SetAutoColumnSpaceIndices. They therefore have to be set before the data arrives to affect it.
 */
using System.Windows.Forms;
using ValreRa.NetzFrame.Extensions;
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Desk.Controls
{

    [System.Serializable]
    public class DataGridViewZ : DataGridView, IKey
    {
        private bool mMapped;
        private string mGuid = string.Empty;
        private uint muId;
        private int[] mAutoColumnSpaceIndices = null;
        private System.ComponentModel.IContainer components = null;

        #region CRUD

        /// <summary>
        /// The base assignment runs first, so the resize step sees the columns of the new source.
        /// </summary>
        public object DataSource
        {
            get => base.DataSource;
            set
            {
                base.DataSource = value;
                SetAutoColumnSpaceIndices();
            }
        }

        #endregion

        #region Constructors

        public DataGridViewZ()
        {
            InitializeComponent();
        }

        #endregion

        #region Methods

        /// <summary>
        /// Set-only; it has no effect until the next DataSource assignment or call to
        /// SetAutoColumnSpaceIndices.
        /// </summary>
        public int[] AutoColumnSpaceIndices
        {
            set { mAutoColumnSpaceIndices = value; }
        }

        public void SetAutoColumnSpaceIndices()
        {
            // One index at or beyond the column count cancels the whole resize, not just that
            // column: indices {0, 2} resize both columns of a three-column grid but nothing in a
            // two-column grid.
            if (mAutoColumnSpaceIndices == null || mAutoColumnSpaceIndices.Length == 0 || mAutoColumnSpaceIndices.Max() >= Columns.Count) return;

            // The true argument makes the resize treat row heights as fixed.
            foreach (int i in mAutoColumnSpaceIndices)
                AutoResizeColumn(i, DataGridViewAutoSizeColumnMode.AllCells, true);
        }


        #endregion

        #region Properties

        public uint Id
        {
            get => muId;
            set => muId = value;
        }

        /// <summary>
        /// Name, Id and Tag text are joined with no separator: Name "grid", Id 12 and no Tag give
        /// "grid12".
        /// </summary>
        public string Key => this.Name + muId + (this.Tag != null ? this.Tag.ToString() : "");

        public string Guid
        {
            get => mGuid;
            set => mGuid = value;
        }

        public bool Mapped
        {
            get => mMapped;
            set => mMapped = value;
        }



        #endregion

        #region " Win Form Designer : Dispose, InitializeComponent "

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            SuspendLayout();
            Name = "IIDDataViewGrid";
            Size = new System.Drawing.Size(308, 288);
            ResumeLayout(false);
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
