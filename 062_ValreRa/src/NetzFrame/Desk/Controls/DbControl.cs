namespace ValreRa.NetzFrame.Desk.Controls {
  using System;
  using System.Collections;
  using System.Collections.Generic;
  using System.ComponentModel;
  using System.Diagnostics;
  using System.Drawing;
  using System.Globalization;
  using System.Linq;
  using System.Windows.Forms;
  using Data;
  using Events;
  using Exceptions;

  /// <summary>
  /// DbControl class
  /// </summary>
  [Serializable]
  public class DbControl : UserControlZ, IDbControl, IEdDb, IControl, Syztem.IKey, Syztem.IId, Syztem.IName, Syztem.ITag {
    #region FIELDS

    /// <summary>
    /// The  component  system.
    /// </summary>
    private IContainer components = null;

    /// <summary>
    /// The m data.
    /// </summary>
    private DataGridViewSelectedRowCollection mData;

    /// <summary>
    /// The m data row index.
    /// </summary>
    private int mDataRowIndex;

    /// <summary>
    /// The m edit mode.
    /// </summary>
    private EditModeType mEditMode = EditModeType.ReadWrite;

    /// <summary>
    /// The m edit controls.
    /// </summary>
    private readonly List<IEditControl> mIEditControls = new List<IEditControl>();

    /// <summary>
    /// The m edit controls.
    /// </summary>
    private EditControlTable mIEditControlTable;

    /// <summary>
    /// The m db mode.
    /// </summary>
    private DbMode mDbMode = DbMode.Null;

    /// <summary>
    /// The mflag.
    /// </summary>
    private bool mflag;

    /// <summary>
    /// The m id.
    /// </summary>
    private long mId = 0;

    #endregion FIELDS

    #region CONSTRUCTORS

    /// <summary>
    /// Initializes a new instance of the <see cref="DbControl"/> class.
    /// </summary>
    protected DbControl() {
      InitializeComponent();

      Load += DbControlLoad;
    }

    #endregion CONSTRUCTORS

    #region EVENTS

    protected event VoidLongParamEventHandler IDchanged;

    #endregion EVENTS

    #region PROPERTIES
    /// <summary>
    /// Built lazily on first use, keyed by each edit control's Tag text. When two controls share a
    /// tag, only the first one is kept. A null Tag throws here.
    /// </summary>
    private EditControlTable EditcontrolTable {
      get {
        if (mIEditControlTable == null) {
          mIEditControlTable = new EditControlTable();

          foreach (var item in EditControlsList) {
            var key = item.Tag.ToString();

            if (!mIEditControlTable.ContainsKey(key))
              mIEditControlTable.TryAdd(key, item);
          }
        }
        return mIEditControlTable;
      }
    }

    /// <summary>
    /// Gets the web search string.
    /// </summary>
    /// <value>
    /// The web search string.
    /// </value>
    public string WebSearchString {
      get {
        var max = MaxEditControlId();
        var result = "";
        var skiped = false;

        // Ids are walked from 1 up to the highest one, so the text comes out in Id order. Gaps in
        // the numbering are skipped, as is the "@id" control.
        for (uint i = 1; i <= max; i++) {
          IEditControl cntrl;

          if (!FindEditControl(i, out cntrl) || cntrl.Tag.ToString().ToLower() == "@id") { continue; }
          // Spaces become "+" and values are joined with "+". For example, "New York" and "Main"
          // give "New+York+Main".
          result += (skiped ? "+" : "") + cntrl.Text.Replace(" ", "+");

          if (!skiped) {
            skiped = true;
          }
        }

        return result;
      }
    }

    /// <summary>
    /// Gets the data id.
    /// </summary>
    /// <value>
    /// The data id.
    /// </value>
    public long DataId {
      get {
        Debug.WriteLine(@"DataID mDataRowIndex: " + mDataRowIndex.ToString(CultureInfo.InvariantCulture));

        // mData must be set before this is read, because a null mData throws. The id is taken from
        // the first cell of the current row, or 0 when no rows are selected.
        return mData.Count > 0 ? Convert.ToInt64(mData[Math.Min(Math.Max(mDataRowIndex, 0), mData.Count - 1)].Cells[0].Value) : 0;
      }
    }

    /// <summary>
    /// Gets the data ids.
    /// </summary>
    /// <value>
    /// The data ids.
    /// </value>
    public Containers.Ts<long> DataIDs {
      get {
        var lidList = new Containers.Ts<long>();

        for (var i = 0; i < mData.Count; i++) {
          lidList.Add(Convert.ToInt64(mData[i].Cells[0].Value));
        }

        return lidList;
      }
    }

    /// <summary>
    /// Sets and Gets the data.
    /// </summary>
    /// <value>
    /// The data.
    /// </value>
    public DataGridViewSelectedRowCollection Data {
      get { return mData; }

      set {
        // A new selection always restarts at its first row; an empty or null selection blanks all
        // the fields.
        mDataRowIndex = 0;

        mData = value;

        if ((mData != null) && (mData.Count > 0)) {
          PopControls(false);
        } else {
          PopControls(true);
        }
      }
    }

    /// <summary>
    /// Gets a value indicating whether this instance has IE controls.
    /// </summary>
    /// <value>
    /// The m has edit controls.
    /// </value>
    private IEnumerable<IEditControl> EditControlsList {
      get {
        List<IEditControl> list;

        // The list of edit controls is gathered once from the control tree and then cached.
        // Controls with Id 0 are left out, and controls added later are not picked up.
        if (mIEditControls.Count < 1) {
          list = new List<IEditControl>();

          Drill.DownControls(Controls, ref list);

          var query = from item in list
                      where item.Id != 0
                      select item;

          foreach (var editcntrl in query) {
            mIEditControls.Add(editcntrl);
          }
        }

        var result = mIEditControls.AsEnumerable();

        return result;
      }
    }

    /// <summary>
    /// Gets a value indicating whether this instance has IE controls.
    /// </summary>
    /// <value>
    /// The m has edit controls.
    /// </value>
    public bool HasIEditControls {
      get {
        IEditControl ediitcntrl;

        return Drill.DownControl(Controls, out ediitcntrl);
      }
    }

    /// <summary>
    /// Sets and Gets the Edit Mode.
    /// </summary>
    /// <value>
    /// The edit mode.
    /// </value>
    public EditModeType EditMode {
      get { return mEditMode; }

      set { mEditMode = value; }
    }

    /// <summary>
    /// Sets and Gets the Db Mode.
    /// </summary>
    /// <value>
    /// The m db mode.
    /// </value>
    public DbMode Mode {
      get { return mDbMode; }

      set {
        // The mode is stored first, because SetControls switches on the stored field and not on
        // value.
        mDbMode = value;
        SetControls();
        ShowMode(value);
      }
    }

    /// <summary>
    /// Gets a value indicating whether this instance has data.
    /// </summary>
    /// <value>
    /// The has data.
    /// </value>
    public bool HasData {
      get { return ((mData != null) && (mData.Count > 0)); }
    }

    #endregion PROPERTIES

    #region EVENTS

    /// <summary>
    /// Occurs when [pop header].
    /// </summary>
    internal event PopHeaderEventHandler PopHeader;

    #endregion EVENTS

    #region METHODS

    /// <summary>
    /// Handles the Load event of the DbControl control.
    /// </summary>
    /// <param name="sender">
    /// The source of the event.
    /// </param>
    /// <param name="e">
    /// The <see cref="EventArgs"/> instance containing the event data.
    /// </param>
    private void DbControlLoad(object sender, EventArgs e) {
      // mflag is set once the control has been registered in the store, so a second Load does not
      // register it again or attach the handlers twice.
      if (DesignMode || mflag) { return; }

      AddStore();
      PopControlCaptions();

      foreach (var editcntrl in EditControlsList) {
        editcntrl.GetControl += ItemGetControl;
      }
    }

    /// <summary>
    /// Copies the data to clipboard.
    /// </summary>
    /// <exception cref="AppException">  </exception>
    public void CopyDataToClipboard() {
      var max = MaxEditControlId();
      var temp = "";

      // Every Id from 1 to the highest must exist, otherwise this throws; the numbering must have
      // no gaps.
      for (uint i = 1; i <= max; i++) {
        IEditControl cntrl;

        if (FindEditControl(i, out cntrl)) {
          temp += cntrl.Text + " ";
        } else {
          throw new AppException("FindEditControl(i, out cntrl) not found error .");
        }
      }

      Clipboard.SetText(temp.Trim());
    }

    /// <summary>
    /// Maxes the edit control id.
    /// </summary>
    /// <returns>
    /// The System.UInt32.
    /// </returns>
    private uint MaxEditControlId() {
      var lu = new[] { (uint)0 };

      if (EditControlsList != null) {
        foreach (var item in from item in EditControlsList where (item.Id > lu[0]) select item) {
          lu[0] = item.Id;
        }
      }

      return lu[0];
    }

    /// <summary>
    /// Finds the edit control.
    /// </summary>
    /// <param name="pId">
    /// The p id.
    /// </param>
    /// <param name="cntrl">
    /// The cntrl.
    /// </param>
    /// <returns>
    /// The <see cref="bool"/>.
    /// </returns>
    private bool FindEditControl(uint pId, out IEditControl cntrl) {
      cntrl = null;

      foreach (var item in from item in EditControlsList where (item.Id == pId) select item) {
        cntrl = item;
        return true;
      }

      return false;
    }

    /// <summary>
    /// Adds the store.
    /// </summary>
    private void AddStore() {
      // If the store refuses this control, the parent form is closed. The close is posted with
      // BeginInvoke, so it runs after Load has finished rather than inside it.
      if (!Store.Db.Add(this)) { BeginInvoke(new MethodInvoker(CloseParent)); } else { mflag = true; }
    }

    /// <summary>
    /// Handles the GetControl event of the editcntrl control.
    /// </summary>
    /// <param name="item">
    /// The item.
    /// </param>
    private void ItemGetControl(out Control item) {
      item = this;
    }

    /// <summary>
    /// Datas the next.
    /// </summary>
    public void DataNext() {
      var parent = (IMessage) ParentForm;

      // Going past the last row leaves the index at Count rather than at Count - 1. A following
      // DataPrevious then lands on the last row.
      if (++mDataRowIndex < mData.Count) {
        PopControls();
      } else {
        mDataRowIndex = mData.Count;

        if (parent != null) {
          parent.Message = "No more rows for next.";
        }
      }
    }

    /// <summary>
    /// Datas the previous.
    /// </summary>
    public void DataPrevious() {
      var parent = (IMessage) ParentForm;

      // Going before the first row parks the index at -1. A following DataNext then lands on row
      // 0.
      if ((--mDataRowIndex < mData.Count) && (mDataRowIndex > -1)) {
        PopControls();
      } else {
        mDataRowIndex = -1;

        if (parent != null) {
          parent.Message = "No more rows for previous.";
        }
      }
    }

    /// <summary>
    /// Pops the control captions.
    /// </summary>
    /// <param name="blank">
    /// The blank.
    /// </param>
    internal void PopControlCaptions(bool blank = false) {
      try {
        DataGridView headerInfo = null;

        if (!blank) {
          // Column headers come from the grid of the selected rows when there are any. Otherwise
          // the PopHeader subscriber is asked to supply a grid.
          if (mData != null && mData.Count > 0) {
            headerInfo = mData[0].DataGridView;
          } else if (PopHeader != null) {
            PopHeader(out headerInfo);
          }
        }

        if (headerInfo == null || headerInfo.Columns.Count <= 0) { return; }

        // Each control's Id is its 1-based column number, so Id 3 takes its caption from column
        // index 2. An Id beyond the column count throws. This loop reads EditControlsList, which
        // gathers the controls if they have not been gathered yet.
        foreach (IEditControl cntrl in EditControlsList) {
          cntrl.Caption = headerInfo.Columns[(int) cntrl.Id - 1].HeaderText;
        }

      } catch (Exception ex) {
        Debug.WriteLine(@"PopControls(bool blank = false) error : " + ex.Message);
        throw;
      }
    }

    /// <summary>
    /// Pops the controls.
    /// </summary>
    /// <param name="blank">
    /// The blank.
    /// </param>
    private void PopControls(bool blank = false) {
      try {
        Debug.WriteLine(@"PopControls() mDataRowIndex: " + mDataRowIndex.ToString(CultureInfo.InvariantCulture));

        DataGridViewRow dataRow = null;

        if (!blank) {
          Debug.WriteLine(@"PopControls mDataRowIndex: " + mDataRowIndex);

          // The current index must lie inside the selection here. After stepping past either end
          // with DataNext or DataPrevious, it would not.
          dataRow = mData[mDataRowIndex];
        }

        foreach (var editcntrl in EditControlsList) {

          if (!blank)
          {
            // Id is 1-based, so it maps to cell Id - 1. A null cell value throws on ToString.
            var cellIdNumber = (int) editcntrl.Id - 1;
            editcntrl.Text = dataRow.Cells[cellIdNumber].Value.ToString();

            // Only the control tagged "@id" raises IDchanged, and its text must parse as a long,
            // otherwise Parse throws. mId is updated after raising, so the same id is not raised
            // twice in a row.
            if (IDchanged != null && editcntrl.Tag != null && editcntrl.Tag.ToString().ToLower() == "@id" &&
                Int64.Parse(editcntrl.Text) != mId)
            {
              var id = Int64.Parse(editcntrl.Text);

              IDchanged(id);

              mId = id;
            }
          }
          else editcntrl.Text = "";
        }

        if (ParentForm != null && !blank) {
          ((IMessage) ParentForm).Message = "Row " + (mDataRowIndex + 1).ToString(CultureInfo.InvariantCulture) +
                                            " of " + mData.Count + ".";
        } else if (ParentForm != null) {
          ((IMessage) ParentForm).Message = "No data.";
        }
      }
      catch (Exception ex) {
        Debug.WriteLine(@"PopControls(bool blank = false) error 2 : " + ex.Message);

        throw;
      }
    }

    /// <summary>
    /// Closes the parent.
    /// </summary>
    private void CloseParent() {
      if (ParentForm != null) { ParentForm.Close(); }
    }

    /// <summary>
    /// Shows the mode.
    /// </summary>
    /// <param name="value">
    /// The value.
    /// </param>
    private void ShowMode(DbMode value) {
      if ((ParentForm == null) || !(ParentForm is IMessage)) { return; }

      switch (value) {
        case DbMode.None:
          (((IMessage) ParentForm)).Message = "None";
          // Only None, EditAdd and EditChange turn validation on for this control; the view-only
          // and assignment modes turn it off.
          CausesValidation = true;
          break;
        case DbMode.GetAll:
          (((IMessage) ParentForm)).Message = "Get All";
          CausesValidation = false;
          break;
        case DbMode.GetAssigned:
          (((IMessage) ParentForm)).Message = "Get Assigned";
          CausesValidation = false;
          break;
        case DbMode.EditAdd:
          (((IMessage) ParentForm)).Message = "Edit Add";
          CausesValidation = true;
          break;
        case DbMode.EditChange:
          (((IMessage) ParentForm)).Message = "Edit Change";
          CausesValidation = true;
          break;
        case DbMode.EditAssign:
          (((IMessage) ParentForm)).Message = "Edit Assign";
          CausesValidation = false;
          break;
        case DbMode.EditUnAssign:
          (((IMessage) ParentForm)).Message = "Edit Unassign";
          CausesValidation = false;
          break;
        case DbMode.EditTrash:
          (((IMessage) ParentForm)).Message = "Edit Trash";
          CausesValidation = false;
          break;
      }
    }

    /// <summary>
    /// Sets the controls.
    /// </summary>
    private void SetControls() {
      switch (mDbMode) {
        case DbMode.None:
          foreach (IEditControl editcntrl in EditControlsList) {
            editcntrl.ReadOnly = true;
            editcntrl.CausesValidation = false;
          }

          break;
        case DbMode.GetAll:
          break;
        case DbMode.GetAssigned:
          break;
        case DbMode.EditAdd:
          foreach (var editcntrl in EditControlsList) {
            editcntrl.Text = "";

            // ValTag picks the "@id" control and controls whose tag has no "@"; these are made
            // read-only. The fields left editable in add and change mode are the ones whose tag
            // holds "@" but is not "@id".
            if (ValTag(editcntrl.Tag)) {
              editcntrl.ReadOnly = true;
              editcntrl.CausesValidation = false;
            } else {
              editcntrl.ReadOnly = false;
              editcntrl.CausesValidation = true;
            }
          }

          break;
        case DbMode.EditChange:
          SetControlEditValues();

          foreach (var editcntrl in EditControlsList) {
            if (ValTag(editcntrl.Tag)) {
              editcntrl.ReadOnly = true;
              editcntrl.CausesValidation = false;
            } else {
              editcntrl.ReadOnly = false;
              editcntrl.CausesValidation = true;
            }
          }

          break;
        case DbMode.EditAssign:
          SetControlEditValues();

          foreach (var editcntrl in EditControlsList) {
            editcntrl.ReadOnly = true;
            editcntrl.CausesValidation = false;
          }

          // The Validated event is raised directly with null arguments, so handlers must not touch
          // the event arguments.
          OnValidated(null);

          break;
        case DbMode.EditUnAssign:
          SetControlEditValues();

          foreach (var editcntrl in EditControlsList) {
            editcntrl.ReadOnly = true;
            editcntrl.CausesValidation = false;
          }

          OnValidated(null);

          break;
        case DbMode.EditTrash:
          SetControlEditValues();

          foreach (var editcntrl in EditControlsList) {
            if (ValTag(editcntrl.Tag)) {
              editcntrl.ReadOnly = true;
              editcntrl.CausesValidation = false;
            } else {
              editcntrl.ReadOnly = true;
              editcntrl.CausesValidation = false;
            }
          }

          OnValidated(null);

          break;
        // Any mode without a case here throws, including DbMode.Null, the field's starting value.
        default:
          throw new AppException("SetControls() switch value error.");
      }
    }

    /// <summary>
    /// Valsv the tag.
    /// </summary>
    /// <param name="tag">
    /// The tag.
    /// </param>
    /// <returns>
    /// The <see cref="bool"/>.
    /// </returns>
    private static bool ValTag(object tag) {
      // A null tag gives false. Tags compare case-insensitively to "@id", so "@ID" also counts.
      return ((tag != null) &&
              (tag.ToString().ToLower() == "@id" ||
               tag.ToString().IndexOf("@", StringComparison.Ordinal) < 0));
    }

    /// <summary>
    /// Sets the control edit values.
    /// </summary>
    private void SetControlEditValues() {
      foreach (var editcntrl in EditControlsList) {
        editcntrl.CausesValidation = true;
      }

      // Validation is switched on for all edit controls before ValidateChildren, so that every
      // control's validation runs.
      ValidateChildren();
    }

    /// <summary>
    /// Validatings the required.
    /// </summary>
    /// <param name="tag">
    /// The tag.
    /// </param>
    /// <returns>
    /// The <see cref="bool"/>.
    /// </returns>
    private bool ValidatingRequired(string tag) {
      IEditControl editcntrol;

      // A required field fails only when its text is exactly empty; whitespace passes. A failing
      // field gets a red caption.
      if ( EditcontrolTable.TryGetValue(tag, out editcntrol) && editcntrol != null && editcntrol.Text != null &&
          editcntrol.Text == "") {
        editcntrol.CaptionColor = Color.Red;

        return false;
      }

      // Passing fields get a black caption. A tag not present in the table leaves editcntrol null
      // and still counts as passing.
      if (editcntrol != null) editcntrol.CaptionColor = Color.Black;

      return true;
    }

    /// <summary>
    /// Validatings the required.
    /// </summary>
    /// <param name="tags">
    /// The tags.
    /// </param>
    /// <returns>
    /// The <see cref="bool"/>.
    /// </returns>
    protected bool ValidatingRequired(IEnumerable<string> tags) {
      var flag = true;

      // Every tag is checked even after a failure, so all missing fields are marked red in one
      // pass.
      foreach (var tag in tags) {
        if (!ValidatingRequired(tag)) { flag = false; }
      }

      return flag;
    }

    #endregion METHODS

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
      SuspendLayout();
      // 
      // DbControl
      // 
      AutoScaleDimensions = new SizeF(8F, 17F);
      AutoScaleMode = AutoScaleMode.Font;
      DrillMe = true;
      Margin = new Padding(5);
      Name = "DbControl";
      Size = new Size(390, 334);
      ResumeLayout(false);

    }

    #region IControl Members

    /// <summary>
    /// Gets a value indicating whether [causes validation].
    /// </summary>
    /// <value>
    /// <c>true</c> if [causes validation]; otherwise, <c>false</c>.
    /// </value>
    bool IControl.CausesValidation {
      get { return CausesValidation; }

      set { CausesValidation = value; }
    }

    /// <summary>
    /// Gets the controls.
    /// </summary>
    /// <value>
    /// The controls.
    /// </value>
    Control.ControlCollection IControl.Controls {
      get { return Controls; }
    }

    /// <summary>
    /// Gets the parent.
    /// </summary>
    /// <value>
    /// The parent.
    /// </value>
    Control IControl.Parent {
      get { return Parent; }
    }

    /// <summary>
    /// Occurs when [validated].
    /// </summary>
    event EventHandler IControl.Validated {
      add { Validated += value; }

      remove { Validated -= value; }
    }

    /// <summary>
    /// Focuses this instance.
    /// </summary>
    /// <returns>
    /// The <see cref="bool"/>.
    /// </returns>
    bool IControl.Focus() {
      return Focus();
    }

    /// <summary>
    /// Selects this instance.
    /// </summary>
    void IControl.Select() {
      Select();
    }

    #endregion IControl Members


    #region IName Members

    /// <summary>
    /// Gets or sets the name.
    /// </summary>
    /// <value>
    /// The name.
    /// </value>
    string Syztem.IName.Name {
      get { return Name; }

      set { Name = value; }
    }

    #endregion IName Members

    #region ITag Members

    /// <summary>
    /// Gets or sets the tag.
    /// </summary>
    /// <value>
    /// The tag.
    /// </value>
    object Syztem.ITag.Tag {
      get { return Tag; }

      set { Tag = value; }
    }

    #endregion ITag Members
  }
}
