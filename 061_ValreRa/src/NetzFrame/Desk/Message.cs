/*
 * A desk child window that shows a caption, an optional icon and a message in a read-only rich
 * text and HTML box. Text goes through Brt to that box, not to the window title. The getter trims
 * the content, and the setter writes it unchanged. Caption and the constructor set the title
 * through base.Text.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ValreRa.NetzFrame.Desk.Controls;

namespace ValreRa.NetzFrame.Desk
{
  [Serializable]
  public class Message : MdIclient
  {
    #region Fields (2) 

    private BoxedRichTextHtmlBox boxedRichTextBox1;
    private System.ComponentModel.IContainer components = null;

    #endregion Fields 

    #region Constructors (2) 

    /// <summary>
    /// Constructor for the Message window constructor.
    /// </summary>
    public Message(string caption, string message, Icon iCon)
    {
      InitializeComponent();
      base.Text = caption;
      // Brt returns boxedRichTextBox1, which InitializeComponent creates, so this line must follow
      // that call.
      Brt.Text = message;
      if (iCon != null)
        Icon = iCon;
    }
    /// <summary>
    /// Constructor for the designer.
    /// </summary>
    private Message()
    {
      InitializeComponent();
    }

    #endregion Constructors 

    #region Properties (2) 

    public string Caption { set { base.Text = value; } }

    public string Text
    {
      get {
      // Trimmed on read, so a message of " Done \n" reads back as "Done".
      return Brt.Text.Trim();    
      }
      set { Brt.Text = value; }
    }
    /// <summary>
    /// A null value is ignored and the current icon stays.
    /// </summary>
    public Icon IconImage { set { if (value != null) Icon = value; } }

    #endregion Properties 

    #region Methods (1) 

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
      boxedRichTextBox1 = new ValreRa.NetzFrame.Desk.Controls.BoxedRichTextHtmlBox();
      this.SuspendLayout();
      // 
      // boxedRichTextBox1
      // 
      this.boxedRichTextBox1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
      this.boxedRichTextBox1.Caption = "";
      this.boxedRichTextBox1.CaptionColor = System.Drawing.SystemColors.ControlText;
      this.boxedRichTextBox1.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.boxedRichTextBox1.Guid = "a4b8717d";
      this.boxedRichTextBox1.Id = ((uint)(0u));
      this.boxedRichTextBox1.Lines = new string[0];
      this.boxedRichTextBox1.Location = new System.Drawing.Point(0, 0);
      this.boxedRichTextBox1.Margin = new System.Windows.Forms.Padding(4);
      this.boxedRichTextBox1.Mapped = false;
      this.boxedRichTextBox1.Name = "boxedRichTextBox1";
      this.boxedRichTextBox1.ReadOnly = true;
      this.boxedRichTextBox1.Size = new System.Drawing.Size(376, 312);
      this.boxedRichTextBox1.TabIndex = 1;
      // 
      // Message
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 17F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(379, 341);
      this.Controls.Add(this.boxedRichTextBox1);
      this.Guid = "1f5e4676";
      this.Margin = new System.Windows.Forms.Padding(7);
      this.Name = "Message";
      this.Text = "Message";
      this.Controls.SetChildIndex(this.boxedRichTextBox1, 0);
      this.ResumeLayout(false);

    }

    #endregion
    #region Properties (1)

    /// <summary>
    /// The setter only replaces the field. The control already added to Controls stays in the
    /// window.
    /// </summary>
    BoxedRichTextHtmlBox Brt { get{ return boxedRichTextBox1;}  set{boxedRichTextBox1=value;} }

    #endregion Properties 
  }
}
