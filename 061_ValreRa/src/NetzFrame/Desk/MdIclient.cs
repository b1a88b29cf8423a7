using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ValreRa.NetzFrame.Desk.Controls;

namespace ValreRa.NetzFrame.Desk
{
  /// <summary>
  /// Base for every child window shown in the MDI frame. The frame casts each child to this type,
  /// so forms not derived from it cannot be shown there.
  /// </summary>
  [Serializable]
  public class MdIclient : FormZ, IMessage, IClosing
  {
    private MessageBar messageBar1;

    private IContainer components = null;
    //***************************************
    protected MdIclient()
    {
      InitializeComponent();
    }
    /// <summary>
    /// FormZ calls this on the first activation; a child window needs nothing more then.
    /// </summary>
    protected override void ImLoaded()
    {
    }
    /// <summary>
    /// True once the window has begun to close, so the store's worker threads leave it alone.
    /// </summary>
    public bool IsClosing { get; private set; }
    protected override void OnFormClosing(FormClosingEventArgs e)
    {
      base.OnFormClosing(e);
      IsClosing = !e.Cancel;
    }
    //***************************************
    public string Message
    {
      // Write-only, so setting the message in an object initializer shows it at once in the bar.
      set
      {
        ShowMessage(value);
      }
    }
    /// <summary>
    /// Each overload forwards to the message bar, which shows one, two or three texts.
    /// </summary>
    public void ShowMessage(string what)
    {
      messageBar1.ShowMessage(what);
    }
    public void ShowMessage(string what, string what2)
    {
      messageBar1.ShowMessage(what, what2);
    }
    public void ShowMessage(string what, string what2, string what3)
    {
      messageBar1.ShowMessage(what, what2, what3);
    }
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MdIclient));
      this.messageBar1 = new ValreRa.NetzFrame.Desk.Controls.MessageBar();

      this.SuspendLayout();
      // 
      // messageBar1
      // 
      this.messageBar1.Location = new System.Drawing.Point(0, 325);
      this.messageBar1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
      this.messageBar1.Name = "messageBar1";
      this.messageBar1.ShowPanels = true;
      this.messageBar1.Size = new System.Drawing.Size(511, 29);
      this.messageBar1.TabIndex = 0;
      // 
      // MdIclient
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 17F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(511, 354);
      this.Controls.Add(this.messageBar1);
      this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
      this.Margin = new System.Windows.Forms.Padding(5, 5, 5, 5);
      this.Name = "MdIclient";
      this.Text = "MDIclient";
      this.ResumeLayout(false);

    }

    #endregion
  }
}
