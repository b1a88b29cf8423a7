/*
 * A search field sits under a rich text/HTML box, with the group caption showing the field label.
 * Typing in the search field runs a search on the trimmed text. The match total is kept in mCount.
 * Ctrl+Right and Ctrl+Left from either box step to the next or previous match. After every step,
 * the search field's caption is rewritten as "( current of total )". The inner box's Validating,
 * Validated, Navigate and Edit events are passed on through this control's own events. When
 * validation finishes, the selected text is copied into the search field, which starts a new
 * search.
 */
namespace ValreRa.NetzFrame.Desk.Controls
{
   using System;
   using System.ComponentModel;
   using System.Diagnostics;
   using System.Drawing;
   using System.Windows.Forms;
   using NetzFrame.Events;

   public class SearchRichTextHtmlBox : UserControlZ, IEditControl, IControl, NetzFrame.Syztem.IKey, NetzFrame.Syztem.IId, NetzFrame.Syztem.IName, NetzFrame.Syztem.ITag, ILines, IDisposable, IText
   {
      #region Events

      public event CancelEventHandler Validating;
      public event EventHandler Validated;
      public event VoidStringParamEventHandler Navigate;
      public event VoidBoolStringParamEventHandler Edit;

      #endregion

      #region Fields

      private IContainer components = null;
      /// <summary>
      /// Holds the total from the last Search call, which fills it through an out parameter.
      /// SearchNext and SearchPrevious do not recount and show this stored total.
      /// </summary>
      private int mCount;

      #endregion

      private BoxedTextBox boxedTextBox1;
      private GroupBox groupBox1;
      private BoxedRichTextHtmlBox boxedTextHtmlBox1;

      public SearchRichTextHtmlBox()
      {
         InitializeComponent();


         // The handler ignores the text argument it is given and reads boxedTextBox1.Text itself,
         // passing the box as sender and null as the event arguments.
         boxedTextBox1.TextChanged += aText => BoxedTextBox1TextChanged(boxedTextBox1, null);
         boxedTextHtmlBox1.Validating += BoxedTextHtmlBox1Validating;
         boxedTextHtmlBox1.Validated += BoxedTextHtmlBox1Validated;
         boxedTextHtmlBox1.Navigate += BoxedTextHtmlBox1Navigate;
         boxedTextHtmlBox1.Edit += BoxedTextHtmlBox1Edit;

         // Both boxes share one key handler, so the Ctrl+arrow navigation works whichever box has
         // focus.
         boxedTextBox1.KeyDown += ControlKeyDown;
         boxedTextHtmlBox1.KeyDown += ControlKeyDown;

         Enter += SearchRichTextBoxEnter;
         Leave += SearchRichTextBoxLeave;
      }

      private void BoxedTextHtmlBox1Edit(bool flag, string str)
      {
         if (Edit != null) Edit(flag, str);
      }


      private void BoxedTextHtmlBox1Navigate(string str)
      {
         if (Navigate != null) Navigate(str);
      }

      private void BoxedTextHtmlBox1Validating(object sender, CancelEventArgs e)
      {
         if (Validating != null) Validating(sender, e);
      }


      public bool IsHtml
      {
         get { return boxedTextHtmlBox1.IsHtml; }
         set
         {
            boxedTextHtmlBox1.IsHtml = value;
            boxedTextBox1.Focus();
         }
      }


      public string SelectedText
      {
         get { return boxedTextHtmlBox1.SelectedText; }
         set { boxedTextHtmlBox1.SelectedText = value; }
      }

      public Color SelectionBackColor
      {
         get { return boxedTextHtmlBox1.SelectionBackColor; }
         set { boxedTextHtmlBox1.SelectionBackColor = value; }
      }


      public string Caption
      {
         get { return groupBox1.Text; }
         set { groupBox1.Text = value; }
      }

      public bool Crypt
      {
         get { return boxedTextHtmlBox1.Crypt; }
         set { boxedTextHtmlBox1.Crypt = value; }
      }

      public string Text
      {
         get { return boxedTextHtmlBox1.Text; }
         set
         {
            boxedTextHtmlBox1.Text = value;
            // Clearing the search field raises its TextChanged event, which runs a new search on
            // the empty string and refreshes the caption count.
            boxedTextBox1.Text = "";
            boxedTextBox1.Focus();
         }
      }

      public Color CaptionColor
      {
         get { return groupBox1.ForeColor; }
         set { groupBox1.ForeColor = value; }
      }

      public bool ReadOnly
      {
         get { return boxedTextHtmlBox1.ReadOnly; }
         set { boxedTextHtmlBox1.ReadOnly = value; }
      }


      public string[] Lines
      {
         get { return boxedTextHtmlBox1.Lines; }
         set { boxedTextHtmlBox1.Lines = value; }
      }


      private void SearchRichTextBoxLeave(object sender, EventArgs e)
      {
         groupBox1.Font = new Font(groupBox1.Font, FontStyle.Regular);
      }

      private void SearchRichTextBoxEnter(object sender, EventArgs e)
      {
         groupBox1.Font = new Font(groupBox1.Font, FontStyle.Bold);
         // The group caption turns bold on enter. The inner box's font is rebuilt from the group
         // font as Regular, so the bold style does not carry over into the text.
         boxedTextHtmlBox1.Font = new Font(groupBox1.Font, FontStyle.Regular);
      }


      private void ControlKeyDown(object sender, KeyEventArgs e)
      {
         Debug.WriteLine("Keycode : " + e.KeyCode);

         if (e.KeyCode == Keys.Right && e.Control)
         {
            Debug.WriteLine("Keycode : CTRL right.");
            this.SearchNext();
         }
         else if (e.KeyCode == Keys.Left && e.Control)
         {
            Debug.WriteLine("Keycode : CTRL left.");
            this.SearchPrevious();
         }
      }

      private void BoxedTextHtmlBox1Validated(object sender, EventArgs e)
      {
         // Setting the search field's text raises TextChanged, so a fresh search for the selected
         // text runs before Validated is passed on.
         boxedTextBox1.Text = boxedTextHtmlBox1.SelectedText;
         if (Validated != null) Validated(sender, e);
      }

      private void BoxedTextBox1TextChanged(object sender, EventArgs e)
      {
         // Tc's SelectedIndex is reset to 0 before every search that typing triggers.
         boxedTextHtmlBox1.Tc.SelectedIndex = 0;
         Search(boxedTextBox1.Text.Trim());
      }


      public void Search(string what)
      {
         boxedTextHtmlBox1.Search(what, out mCount);
         // CurrCount is read only after Search has run, so the caption shows the position that
         // results from this search.
         CaptionCount(boxedTextHtmlBox1.CurrCount, mCount);
      }

      public void SearchNext()
      {
         boxedTextHtmlBox1.SearchNext();
         CaptionCount(boxedTextHtmlBox1.CurrCount, mCount);
      }

      public void SearchPrevious()
      {
         boxedTextHtmlBox1.SearchPrevious();
         CaptionCount(boxedTextHtmlBox1.CurrCount, mCount);
      }

      public void CaptionCount(int count, int total)
      {
         Debug.WriteLine("CaptionCount count: " + count + " Total:" + total);

         // The first call with caption "Search" appends text, giving "Search ( 1 of 3 )". A later
         // call with count 2 finds " (", " of " and " )", keeps "Search " from before the first
         // '(' and gives "Search ( 2 of 3 )". If the base label itself contains '(', only the part
         // before that '(' is kept.
         if (boxedTextBox1.Caption.IndexOf(" (", StringComparison.Ordinal) > -1
             && boxedTextBox1.Caption.IndexOf(" of ", StringComparison.Ordinal) > -1
             && boxedTextBox1.Caption.IndexOf(" )", StringComparison.Ordinal) > -1)
         {
            boxedTextBox1.Caption = boxedTextBox1.Caption.Split('(')[0] + "( " + count + " of " + total + " )";
         }
         else
         {
            boxedTextBox1.Caption = boxedTextBox1.Caption + " ( " + count + " of " + total + " )";
         }
      }

      /// <summary>
      /// When called through IDisposable, only the inner boxedTextHtmlBox1 is disposed here.
      /// </summary>
      void IDisposable.Dispose()
      {
         boxedTextHtmlBox1.Dispose();
      }

      protected override void Dispose(bool disposing)
      {
         if (disposing && (components != null))
         {
            components.Dispose();
         }
         base.Dispose(disposing);
      }

      private void InitializeComponent()
      {
         this.boxedTextBox1 = new ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox();
         this.groupBox1 = new System.Windows.Forms.GroupBox();
         this.boxedTextHtmlBox1 = new ValreRa.NetzFrame.Desk.Controls.BoxedRichTextHtmlBox();
         this.groupBox1.SuspendLayout();
         this.SuspendLayout();
         // 
         // boxedTextBox1
         // 
         this.boxedTextBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
         this.boxedTextBox1.Caption = "Search";
         this.boxedTextBox1.CaptionColor = System.Drawing.SystemColors.ControlText;
         this.boxedTextBox1.Crypt = false;
         this.boxedTextBox1.DrillMe = true;
         this.boxedTextBox1.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.boxedTextBox1.Guid = "0820cd3c";
         this.boxedTextBox1.Id = ((uint)(0u));
         this.boxedTextBox1.Location = new System.Drawing.Point(8, 306);
         this.boxedTextBox1.Mapped = false;
         this.boxedTextBox1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
         this.boxedTextBox1.Name = "boxedTextBox1";
         this.boxedTextBox1.PasswordChar = '\0';
         this.boxedTextBox1.ReadOnly = false;
         this.boxedTextBox1.Size = new System.Drawing.Size(446, 56);
         this.boxedTextBox1.TabIndex = 1;
         this.boxedTextBox1.Tag = "Search";
         // 
         // groupBox1
         // 
         this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
         this.groupBox1.Controls.Add(this.boxedTextHtmlBox1);
         this.groupBox1.Controls.Add(this.boxedTextBox1);
         this.groupBox1.Location = new System.Drawing.Point(2, 0);
         this.groupBox1.Name = "groupBox1";
         this.groupBox1.Size = new System.Drawing.Size(462, 370);
         this.groupBox1.TabIndex = 0;
         this.groupBox1.TabStop = false;
         this.groupBox1.Tag = "searchText";
         this.groupBox1.Text = "Text";
         // 
         // boxedTextHtmlBox1
         // 
         this.boxedTextHtmlBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
         this.boxedTextHtmlBox1.Caption = "";
         this.boxedTextHtmlBox1.CaptionColor = System.Drawing.SystemColors.ControlText;
         this.boxedTextHtmlBox1.Crypt = false;
         this.boxedTextHtmlBox1.DrillMe = true;
         this.boxedTextHtmlBox1.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.boxedTextHtmlBox1.Guid = "";
         this.boxedTextHtmlBox1.Id = ((uint)(0u));
         this.boxedTextHtmlBox1.IsHtml = false;
         this.boxedTextHtmlBox1.Lines = new string[0];
         this.boxedTextHtmlBox1.Location = new System.Drawing.Point(11, 20);
         this.boxedTextHtmlBox1.Mapped = false;
         this.boxedTextHtmlBox1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
         this.boxedTextHtmlBox1.Name = "boxedTextHtmlBox1";
         this.boxedTextHtmlBox1.ReadOnly = false;
         this.boxedTextHtmlBox1.SelectedText = "";
         this.boxedTextHtmlBox1.SelectionBackColor = System.Drawing.Color.White;
         this.boxedTextHtmlBox1.Size = new System.Drawing.Size(439, 284);
         this.boxedTextHtmlBox1.TabIndex = 0;
         // 
         // SearchRichTextHtmlBox
         // 
         this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 17F);
         this.Controls.Add(this.groupBox1);
         this.DrillMe = true;
         this.Name = "SearchRichTextHtmlBox";
         this.Size = new System.Drawing.Size(465, 375);
         this.groupBox1.ResumeLayout(false);
         this.ResumeLayout(false);

      }
   }
}
