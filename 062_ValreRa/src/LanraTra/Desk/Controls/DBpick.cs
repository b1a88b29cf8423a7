using System;
using System.Linq;
using System.ComponentModel;
using System.Data;
using ValreRa.NetzFrame.Data;
using ValreRa.NetzFrame.Syztem;
using ValreRa.NetzFrame.Events;
using ValreRa.NetzFrame.Exceptions;
using Et = ValreRa.LanraTra.Desk.Controls.Drill;

namespace ValreRa.LanraTra.Desk.Controls
{
	using System.Diagnostics;
	using System.Globalization;
	using NetzFrame.Data.@base.Objects;

	/// <summary>
	/// Pick list
	/// </summary>
	[Serializable]
	public class DBpick : BoxedComboBox, IDBsetControl
	{
		bool mHasData;
		private string mDBsetname = "";
		private DbMode mDbMode = DbMode.Null;
		private EditModeType mEditMode = EditModeType.ReadWrite;
		private IContainer components = null;
		private bool mUpperCaseTextOnLeave;
		public DBpick()
		{
			InitializeComponent();

			Leave += DBpickLeave;
		}


		/// <summary>
		/// Set program the select statement data
		/// </summary>
		public DataTableSprocOutputs PickData
		{
			set
			{
				// The table is handled first; a null value fails here before the outputs are
				// looked at.
				DistData(value.Table);
				DistData(value.SprocOuts);
			}
		}
		public bool UpperCaseTextOnLeave
		{
			get { return mUpperCaseTextOnLeave; }
			set	{ mUpperCaseTextOnLeave = value;	}
		}
		public EditModeType EditMode
		{
			get { return mEditMode; }
			set { mEditMode = value; }
		}
		/// <summary>
		/// DbMode of DBpick
		/// </summary>
		public DbMode Mode
		{
			get { return mDbMode; }
			set { mDbMode = value; }
		}
		/// <summary>
		/// Is the control with data - combo items count > 0 
		/// </summary>
		public bool HasData
		{
			get { return mHasData; }
		}
		public string DBsetname
		{
			get { return mDBsetname; }
			set { mDBsetname = value; }
		}

		public event VoidIntStringParamEventHandler GotData;
		public event VoidIntStringParamEventHandler GotDatas;

		/// <summary>
		/// process left from 
		/// reformat the text data 
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void DBpickLeave(object sender, EventArgs e)
		{
			// With fewer than two items there is nothing to pick, so the " *" marker is taken off
			// when focus leaves.
			if (Items.Count < 2)
				CaptionReset();
			// UppercaseFirst runs only on non-empty text and only when UpperCaseTextOnLeave is
			// set.
			if (Text != "" && mUpperCaseTextOnLeave)
				Text = StringZz.UppercaseFirst(Text);
		}
		/// <summary>
		/// Clear control
		/// </summary>
		public void Clear()
		{
			Items.Clear();
		}
		private void DistData(DataTable dst)
		{
			Clear();
			// db::select happened - so count 0 means no data items - count 1 for 1 record - 2 and above is more than one record ...
			if (dst.Rows.Count < 2)
			{
				// A single row counts as data but is not a choice, so it is pushed through GotData
				// and the caption keeps no marker.
				mHasData = dst.Rows.Count >= 1;
				// remove * from the caption
				CaptionReset();
				// fill any event items if data exists ...
				if (mHasData)
					DistData(dst.Rows[0], 1);
			}
			else if (dst.Rows.Count > 1)
			{
				// Two or more rows make a real pick list: the caption gets " *" once and every row
				// goes out through GotDatas.
				mHasData = true;
				// add * to the caption 
				if (Caption.IndexOf("*", StringComparison.Ordinal) == -1)
					Caption = Caption + " *";
				// fill up the list ...
				for (var temp = 0; temp < dst.Rows.Count; temp++)
				{
					DistData(dst.Rows[temp], 2);
				}
			}
			// select all text in box
			CB.Select(CB.Text.Length, 0);
		}

		/// <summary>
		/// distribute the data changes 
		/// </summary>
		/// <param name="dst"></param>
		/// <param name="bit8"></param>
		private void DistData(DataRow dst, byte bit8)
		{
			// Raises one event per column of the row, passing the column index and the value as
			// text; DBNull comes through as an empty string.
			for (var t = 0; t < dst.Table.Columns.Count; t++)
			{
				if (GotData != null || GotDatas != null)
					if (bit8 == 1)
					{
						if (GotData != null)
							GotData(t, dst[t].ToString());
					}
					else if (bit8 == 2)
					{
						if (GotDatas != null)
							GotDatas(t, dst[t].ToString());
					}
					else
						throw new AppException("DistData(DataRow data, byte bit8) - bit8 value error.");
			}
		}

		/// <summary>
		/// remove any * from the caption 
		/// </summary>
		public void CaptionReset()
		{
			// IndexOf greater than zero skips a caption that is only "*"; only the " *" pair is
			// removed, so a bare "*" is left in place.
			if (Caption != null && Caption.IndexOf("*", StringComparison.Ordinal) > 0)
				Caption = Caption.Replace(" *", "");
		}
		/// <summary>
		/// Distribute the returned procedure parameters
		/// </summary>
		/// <param name="sprocOuts"></param>
		private static void DistData(SprocOutputs sprocOuts)
		{
			if (sprocOuts == null) throw new ArgumentNullException("sprocOuts");
			Debug.WriteLine("DistData(SprocOutputs: " + sprocOuts.Count.ToString(CultureInfo.InvariantCulture));
		}
		/// <summary>
		/// Enabled Get / Set
		/// </summary>
		public bool Enabled
		{
			get { return base.Enabled; }
			set
			{
				// Taking the marker off and turning TextChangedEventOn off happen before the base
				// enable changes, whatever value is set.
				CaptionReset();
				// This new Enabled hides the base member rather than overriding it, so it runs
				// only when called through a DBpick reference.
				TextChangedEventOn = false;
				base.Enabled = value;
			}
		}
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.SuspendLayout();
			// 
			// DBpick
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 17F);
			DrillMe = true;
			this.Name = "DBpick";
			this.ResumeLayout(false);

		}

		#endregion
	}


	[Serializable]
	public class DBselect : BoxedComboBox, IEditControl, IDBsetControl
	{
		private readonly System.Collections.Generic.Dictionary<string, long> mdataTable = new System.Collections.Generic.Dictionary<string, long>();
		private string mDBsetname = "";
		private DbMode mDbMode = DbMode.Null;
		private EditModeType mEditMode = EditModeType.ReadWrite;

		public event VoidControlParamEventHandler DataLoaded;
		private System.Collections.Generic.List<int> mDisplayField = new System.Collections.Generic.List<int>();
		private char mDisplayFieldSeparator = ':';
		private IContainer components = null;
		protected DBselect()
		{
			InitializeComponent();

			mDisplayField.Add(1);
		}
		/// <summary>
		/// list of items to display  1..n zero based
		/// </summary>
		public System.Collections.Generic.List<int> DisplayField
		{
			get { return mDisplayField; }
			set { mDisplayField = value; }
		}
		/// <summary>
		/// default is : 
		/// </summary>
		public char DisplayFieldSeparator
		{
			get { return mDisplayFieldSeparator; }
			set { mDisplayFieldSeparator = value; }
		}
		private bool mUseDataId;
		/// <summary>
		/// Set this if value displayed in control is id from db
		/// </summary>
		public bool UseDataId
		{
			get { return mUseDataId; }
			set { mUseDataId = value; }
		}
		/// <summary>
		/// Set program the select statement data
		/// </summary>
		public DataTableSprocOutputs SelectData
		{
			set
			{
				DistData(value.Table);
				DistData(value.SprocOuts);
				RaiseDataLoadedEvent();
			}
		}

		protected void RaiseDataLoadedEvent()
		{
			if (DataLoaded != null) DataLoaded(this);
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
		// This can best be solved by observing who calls and 
		// why otherwise we have to re query the db...
		public bool HasData
		{
			// Counts what the last load put in the lookup, not the number of items shown in the
			// list.
			get { return mdataTable.Count > 0; }
		}
		public string DBsetname
		{
			get { return mDBsetname; }
			set { mDBsetname = value; }
		}
		public string Text
		{
			get
			{
				if (mUseDataId)
				{
					long id;
					// An unknown text leaves id at 0, so "0" comes back rather than an error.
					mdataTable.TryGetValue(base.Text, out id);
					return id.ToString(CultureInfo.InvariantCulture);
				}
				// else
				return base.Text;
			}
			set { base.Text = value; }
		}
		protected void DistData(DataTable dst)
		{
			if (dst.Rows.Count < 2)
				CaptionReset();
			else if (Caption.IndexOf("*", StringComparison.Ordinal) == -1)
				Caption = Caption + " *";
			mdataTable.Clear();
			Items.Clear();
			foreach (DataRow dataRow in dst.Rows)
			{
				// Joins the chosen columns with the separator, for example columns 1 and 2 holding
				// "Ann" and "Lee" give "Ann:Lee".
				var item = mDisplayField
					.Aggregate(string.Empty, (current, i) => current + dataRow[i].ToString() + mDisplayFieldSeparator);
				// remove the last separator ...
				item = item.TrimEnd(mDisplayFieldSeparator);
				// Column 0 must be a long; a repeated display string throws from Dictionary.Add
				// partway through the fill.
				mdataTable.Add(item, dataRow.Field<long>(0));
				Items.Add(item);
			}
		}

		/// <summary>
		/// Distribute the returned procedure parameters
		/// </summary>
		/// <param name="sprocOuts"></param>
		protected void DistData(SprocOutputs sprocOuts)
		{
			Debug.WriteLine("DistData(SprocOutputs: " + sprocOuts.Count.ToString(CultureInfo.InvariantCulture));
		}
		/// <summary>
		/// remove the * from caption
		/// </summary>
		private void CaptionReset()
		{
			if (Caption.IndexOf("*", StringComparison.Ordinal) > 0)
				Caption = Caption.Replace(" *", "");
		}
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.SuspendLayout();
			// 
			// DBselect
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 17F);
			DrillMe = true;
			this.Name = "DBselect";
			this.ResumeLayout(false);

		}

		#endregion
	}

	[Serializable]
	public class DBpop : DBselect, IDBdataPopControl
	{
		[field: NonSerialized]
		public event DataPopEventHandler DataPop;
		private ISqlServerParams mSprocParams = new SprocParams();
		private System.ComponentModel.IContainer components = null;

		public DBpop()
		{
			InitializeComponent();
		}

		public ISqlServerParams SprocParams
		{
			get { return mSprocParams; }
			set { mSprocParams = value; }
		}
		/// <summary>
		/// Set program the select statement data
		/// </summary>
		public DataTableSprocOutputs SelectData
		{
			// This hides DBselect.SelectData, so only calls through a DBpop reference get this
			// behavior.
			set
			{
				// The text is emptied before loading so an old value does not carry over; the
				// first item then becomes the text when the list is not empty.
				Text = "";
				DistData(value.Table);
				DistData(value.SprocOuts);
				if (Items.Count > 0)
					Text = Items[0].ToString();
				RaiseDataLoadedEvent();
			}
		}

		public void PopData()
		{
			if (DataPop != null)
				DataPop(this);

		}
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		[Serializable]
		public delegate void DataPopEventHandler(DBpop cntrl);

		#region Component Designer generated code

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.SuspendLayout();
			// 
			// DBpop
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 17F);
			DrillMe = true;
			this.Name = "DBpop";
			this.ResumeLayout(false);

		}

		#endregion
	}



	/// <summary>
	/// Db stuff
	/// </summary>
	public class DbPopControl : UserControlZ, IDbPopControl
	{
		[field: NonSerialized]
		public event VoidControlParamEventHandler Go;
		/// <summary>
		/// Call registering events in forms
		/// </summary>
		[field: NonSerialized]
		public static event RegisterEventHandler Register;
		long mDataId;
		private DbMode mDbMode = DbMode.Null;
		private EditModeType mEditMode = EditModeType.ReadWrite;
		protected readonly DBpopTable mdBpopTable = new DBpopTable();
		private IContainer components = null;
		private ValreRa.NetzFrame.Data.@base.Objects.SprocOutputs DataReturned { get; set; }

		protected DbPopControl()
		{
			DataReturned = null;
			InitializeComponent();
			Load += DbPopControlLoad;
		}

		public EditModeType EditMode
		{
			get { return mEditMode; }
			set { mEditMode = value; }
		}
		/// <summary>
		/// Data to process
		/// </summary>
		public virtual DataTableSprocOutputs Data
		{
			// Subclasses must override this; the base setter always throws.
			set { throw new MustOverrideException("public virtual DataTableSprocOutputs Data"); }
		}
		/// <summary>
		/// Id of data 
		/// </summary>
		public long DataId
		{
			get { return mDataId; }
			set { mDataId = value; }
		}
		/// <summary>
		/// Save status of data
		/// </summary>
		public DbMode Mode
		{
			get { return mDbMode; }
			set { mDbMode = value; }
		}

		public string Message
		{
			// Requires the parent form to implement IMessage; the same holds for every ShowMessage
			// overload.
			set { C.Typ<IMessage>(this.FindForm()).Message = value; }
		}
		public void ShowMessage(string what)
		{
			C.Typ<IMessage>(this.FindForm()).ShowMessage(what);
		}
		public void ShowMessage(string what, string what2)
		{
			C.Typ<IMessage>(this.FindForm()).ShowMessage(what, what2);
		}
		public void ShowMessage(string what, string what2, string what3)
		{
			C.Typ<IMessage>(this.FindForm()).ShowMessage(what, what2, what3);
		}

		public void DoGo()
		{
			// execute query ...
			if (Go != null) Go(this);
		}
		public bool HasData
		{
			// A data id of zero or less counts as no data.
			get { return mDataId > 0; }
		}

		private void DbPopControlLoad(object sender, EventArgs e)
		{
			// if this user control exists - and load event ...
			if (Register != null)
				Register(this);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.SuspendLayout();
			// 
			// DbPopControl
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 17F);
			DrillMe = true;
			this.Name = "DbPopControl";
			this.ResumeLayout(false);

		}

		#endregion

		[Serializable]
		public delegate void RegisterEventHandler(IDbPopControl cntrl);

	}

}
