/*
 * A desk child window that shows text in a searchable rich text box. The public constructor
 * registers that box with Store.Log, passing mCapacity. Pop and Purge forward to Store.Log. Text
 * reads and writes the box rather than the window caption. Caption sets the window title.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ValreRa.NetzFrame.Desk.Controls;

namespace ValreRa.NetzFrame.Desk
{
  [Serializable]
  public class Log : MdIclient
  {
    #region Fields (3) 

    private SearchRichTextBox searchRichTextBox1;
    /// <summary>
    /// Passed to Store.Log only once, in the public constructor. Setting Capacity afterwards does
    /// not send the new value to Store.Log.
    /// </summary>
    int mCapacity = 100;
    private System.ComponentModel.IContainer components = null;

    #endregion Fields 

    #region Constructors (2) 

    /// <summary>
    /// Constructor for the Log window constructor.
    /// </summary>
		/// <param name="caption"></param>
		/// <param name="message"></param>
		/// <param name="iCon"></param>
    public Log(string caption, string message, Icon iCon)
    {
      InitializeComponent();
      base.Text = caption;
      searchRichTextBox1.Text = message;
      if (iCon != null)
        Icon = iCon;
      // Must follow InitializeComponent, because searchRichTextBox1 is created there.
      Store.Log.Open(searchRichTextBox1, mCapacity);
    }

    /// <summary>
    /// Constructor for the designer.
    /// </summary>
    private Log()
    {
      InitializeComponent();
    }
    #endregion Constructors 

    #region Properties (4) 
    public int Capacity {
      get { return mCapacity; }
      set { mCapacity = value; }
    }
    public string Caption
    {
      set
      {
        base.Text = value;
      }
    }

    /// <summary>
    /// Hides the inherited Text, so base.Text is used for the caption. The getter trims the box
    /// text, so "  a " reads back as "a".
    /// </summary>
    public string  Text
    {
      get { return searchRichTextBox1.Text.Trim(); }
      set { searchRichTextBox1.Text = value; }
    }
    /// <summary>
    /// A null value is ignored and the current icon stays.
    /// </summary>
    public Icon Iconn
    {
      set
      {
        if (value != null)
          Icon = value;
      }
    }
    #endregion Properties 

    #region Methods (3) 

    public void Pop() { Store.Log.Pop(); }

    public void Purge() { Store.Log.Purge(); }

    /// <param name="disposing"></param>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #endregion Methods 
    #region Windows Form Designer generated code

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      searchRichTextBox1 = new SearchRichTextBox();
      this.SuspendLayout();
      // 
      // searchRichTextBox1
      // 
      this.searchRichTextBox1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      this.searchRichTextBox1.Caption = "Text";
      this.searchRichTextBox1.CaptionColor = System.Drawing.SystemColors.ControlText;
      this.searchRichTextBox1.Font = new Font("Arial", 11.25F, FontStyle.Regular, GraphicsUnit.Point, 0 );
      this.searchRichTextBox1.Guid = "";
      this.searchRichTextBox1.Id = 0u;
      this.searchRichTextBox1.Lines = new string[0];
      this.searchRichTextBox1.Location = new System.Drawing.Point(0, 0);
      this.searchRichTextBox1.Margin = new System.Windows.Forms.Padding(4);
      this.searchRichTextBox1.Mapped = false;
      this.searchRichTextBox1.Name = "searchRichTextBox1";
      this.searchRichTextBox1.ReadOnly = false;
      this.searchRichTextBox1.SelectedText = "";
      this.searchRichTextBox1.SelectionBackColor = System.Drawing.SystemColors.Window;
      this.searchRichTextBox1.Size = new System.Drawing.Size(544, 376);
      this.searchRichTextBox1.TabIndex = 1;
      // 
      // Log
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 17F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(542, 409);
      this.Controls.Add(this.searchRichTextBox1);
      this.Guid = "b835122a";
      this.Margin = new System.Windows.Forms.Padding(7);
      this.Name = "Log";
      this.Tag = "Log";
      this.Text = "Log";
      this.Controls.SetChildIndex(this.searchRichTextBox1, 0);
      this.ResumeLayout(false);

    }

    #endregion
  }
}
