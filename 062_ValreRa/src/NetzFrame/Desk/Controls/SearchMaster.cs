namespace ValreRa.NetzFrame.Desk.Controls {
  using System;
  using System.ComponentModel;
  using System.Diagnostics;
  using System.Drawing;
  using System.Windows.Forms;
  using Data;

  /// <summary>
  /// Search Master Control
  /// </summary>
  [Serializable]
  public class SearchMaster : UserControlZ {
    #region FIELDS

    /// <summary>
    /// The group box.
    /// </summary>
    private System.Windows.Forms.GroupBox groupBox1;

    /// <summary>
    /// The search control.
    /// </summary>
    private Search search1;

    /// <summary>
    /// The data grid view.
    /// </summary>
    private DataGridViewZ dataGridViewZ1;

    /// <summary>
    /// The  component  system.
    /// </summary>
    private IContainer components = null;

    #endregion FIELDS

    #region CONSTRUCTORS

    /// <summary>
    /// Initializes a new instance of the <see cref="SearchMaster"/> class.
    /// </summary>
    public SearchMaster() {
      InitializeComponent();

      // The Search control asks this handler for the grid it should work on, so the grid is what
      // it receives.
      search1.SearchMemory += Search1SearchMemory;
      search1.GetControl += Search1GetControl;

      // Callers asking this control for its inner control get the Search control, not the grid.
      GetControl += SearchMasterGetControl;
    }

    #endregion CONSTRUCTORS

    #region PROPERTIES

    /// <summary>
    /// Gets or sets a value indicating whether [set search database].
    /// </summary>
    /// <value>
    /// <c>true</c> if [set search database]; otherwise, <c>false</c>.
    /// </value>
    public bool SetSearchDatabase {
      get { return search1.SetSearchDatabase; }

      set { search1.SetSearchDatabase = value; }
    }

    /// <summary>
    /// Gets the selected rows.
    /// </summary>
    /// <value>
    /// The selected rows.
    /// </value>
    public DataGridViewSelectedRowCollection SelectedRows {
      get { return dataGridViewZ1.SelectedRows; }
    }

    #endregion PROPERTIES

    #region METHODS

    /// <summary>
    /// Searches the master get control.
    /// </summary>
    /// <param name="item">
    /// The item.
    /// </param>
    private void SearchMasterGetControl(out Control item) {
      item = search1;
    }

    /// <summary>
    /// Searches the1 get control.
    /// </summary>
    /// <param name="item">
    /// The item.
    /// </param>
    private void Search1GetControl(out Control item) {
      item = dataGridViewZ1;
    }

    /// <summary>
    /// Searches the1 search memory.
    /// </summary>
    /// <param name="sender">
    /// The sender.
    /// </param>
    /// <param name="e">
    /// The e.
    /// </param>
    private void Search1SearchMemory(object sender, EventArgs e) {
      // The sender is cast to BoxedTextBox, so any other sender throws here; surrounding spaces
      // are trimmed before matching.
      SearchDataTable(((BoxedTextBox) sender).Text.Trim());
    }

    /// <summary>
    /// Searches the data table.
    /// </summary>
    /// <param name="what">
    /// The what.
    /// </param>
    private void SearchDataTable(string what) {
      Debug.WriteLine(@"Searching memory for: " + what);

      var found = false;

      foreach (DataGridViewRow row in dataGridViewZ1.Rows) {
        foreach (DataGridViewCell cell in row.Cells) {
          Debug.WriteLine(@"Cell value searched: " + cell.Value);

          // An empty search term clears every highlight. A cell matches if the term appears in its
          // text as is, lowercased, uppercased or passed through UppercaseFirst. So "abc" matches
          // a cell holding "ABC" through the lowercase form, and the comparison itself stays
          // ordinal.
          if (what != ""
              &&
              (cell.Value.ToString().IndexOf(what, StringComparison.Ordinal) > -1
               ||
               cell.Value.ToString().ToLower().IndexOf(what, StringComparison.Ordinal) > -1
               ||
               cell.Value.ToString().ToUpper().IndexOf(what, StringComparison.Ordinal) > -1
               ||
               Data.StringZz.UppercaseFirst(cell.Value.ToString()).IndexOf(what, StringComparison.Ordinal) > -1)) {
            Debug.WriteLine(@"Cell value found: " + cell.Value);

            // Matching cells are painted green and all other cells are reset to white, so the
            // previous search leaves no highlights behind.
            cell.Style.BackColor = Color.LawnGreen;
            found = true;
          } else {
            cell.Style.BackColor = Color.White;
          }
        }

        // The parent message is set once per row, not once per search. found is never reset
        // between rows, so once any earlier row matched, every later row reports data found.
        var parent = (IMessage) ParentForm;

        if (what == "") {
          if (parent != null) {
            parent.Message = "";
          }
        } else if (found) {
          if (parent != null) {
            parent.Message = @"Data found in memory.";
          }
        } else {
          if (parent != null) {
            parent.Message = @"No data found in memory.";
          }
        }
      }
    }

    /// <summary>
    /// Releases unmanaged and - optionally - managed resources.
    /// </summary>
    /// <param name="disposing">
    /// <c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.
    /// </param>
    protected override void Dispose(bool disposing) {
      if (disposing && (components != null)) {
        components.Dispose();
      }

      base.Dispose(disposing);
    }

    /// <summary>
    /// Initializes the component.
    /// </summary>
    private void InitializeComponent() {
      var dataGridViewCellStyle1 = new DataGridViewCellStyle();
      groupBox1 = new System.Windows.Forms.GroupBox();
      dataGridViewZ1 = new DataGridViewZ();
      search1 = new Search();
      groupBox1.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize) (dataGridViewZ1)).BeginInit();
      SuspendLayout();
      //
      // groupBox1
      //
      groupBox1.Anchor =
        ((AnchorStyles)
          (((AnchorStyles.Top | AnchorStyles.Bottom)
            | AnchorStyles.Left)
           | AnchorStyles.Right));
      groupBox1.Controls.Add(dataGridViewZ1);
      groupBox1.Controls.Add(search1);
      groupBox1.Location = new System.Drawing.Point(3, 3);
      groupBox1.Name = "groupBox1";
      groupBox1.Size = new System.Drawing.Size(510, 437);
      groupBox1.TabIndex = 0;
      groupBox1.TabStop = false;
      //
      // dataGridViewZ1
      //
      dataGridViewZ1.AllowUserToAddRows = false;
      dataGridViewZ1.AllowUserToDeleteRows = false;
      dataGridViewZ1.AllowUserToOrderColumns = true;
      dataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue;
      dataGridViewZ1.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
      dataGridViewZ1.Anchor =
        ((AnchorStyles)
          (((AnchorStyles.Top | AnchorStyles.Bottom)
            | AnchorStyles.Left)
           | AnchorStyles.Right));
      dataGridViewZ1.CausesValidation = false;
      dataGridViewZ1.ColumnHeadersHeightSizeMode =
        System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
      dataGridViewZ1.Guid = "8b586572";
      dataGridViewZ1.Id = ((uint) (1u));
      dataGridViewZ1.Location = new System.Drawing.Point(4, 13);
      dataGridViewZ1.Mapped = false;
      dataGridViewZ1.Name = "dataGridViewZ1";
      dataGridViewZ1.ReadOnly = true;
      dataGridViewZ1.Size = new System.Drawing.Size(500, 369);
      dataGridViewZ1.TabIndex = 1;
      dataGridViewZ1.Tag = "";
      //
      // search1
      //
      search1.Anchor =
        ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
      search1.Caption = "";
      search1.CaptionColor = System.Drawing.SystemColors.ControlText;
      search1.CausesValidation = false;
      search1.DBsetname = "";
      search1.DrillMe = true;
      search1.EditMode = EditModeType.ReadWrite;
      search1.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Regular,
                                             System.Drawing.GraphicsUnit.Point, ((byte) (0)));
      search1.Guid = "";
      search1.Id = ((uint) (1u));
      search1.Location = new System.Drawing.Point(4, 381);
      search1.Mapped = false;
      search1.Margin = new System.Windows.Forms.Padding(4);
      search1.Mode = DbMode.GetAll;
      search1.Name = "search1";
      search1.ReadOnly = false;
      search1.SetSearchDatabase = false;
      search1.Size = new System.Drawing.Size(503, 49);
      search1.TabIndex = 0;
      //
      // SearchMaster
      //
      AutoScaleDimensions = new System.Drawing.SizeF(8F, 17F);
      Controls.Add(groupBox1);
      DrillMe = true;
      Guid = "76975e1e";
      Id = ((uint) (1u));
      Name = "SearchMaster";
      Size = new System.Drawing.Size(516, 443);
      Tag = "SearchMaster";
      groupBox1.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize) (dataGridViewZ1)).EndInit();
      ResumeLayout(false);
    }

    #endregion METHODS
  }
}
