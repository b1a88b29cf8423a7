/*
 * A logon panel that lays out text fields for server, database, user name and password, plus two
 * checkboxes, using the designer code in InitializeComponent. On load it calls Store.Db.Open(); if
 * that returns false and the parent form implements IMessage, the form shows "Login required."
 * Entering the control sets the message to "Edit." instead. The constructor records the newest
 * instance in the static Me.
 */
namespace ValreRa.NetzFrame.Desk.Controls
{
   #region Using directives.

   using System;
   using System.ComponentModel;
   using System.Windows.Forms;

   #endregion

   [Serializable]
   public class DbLogon : DiskControl
   {
      #region   Crap designer.

      private IContainer components = null;

      #endregion

      private GroupBox groupBox1;
      private BoxedTextBox boxedTextBox1;
      private BoxedTextBox boxedTextBox4;
      private BoxedTextBox boxedTextBox3;
      private BoxedTextBox boxedTextBox2;
      private GroupBox groupBox2;
      private BoxedCheckBox boxedCheckBox2;
      private BoxedCheckBox boxedCheckBox1;

      public DbLogon()
      {
         InitializeComponent();

         Enter += DbLogonEnter;

         this.Load += DbLogonLoad;

         // Each new DbLogon replaces the previous value, so Me refers to the most recently
         // constructed instance.
         Me = this;
      }

      public static DbLogon Me { get; private set; }

      private void DbLogonLoad(object sender, EventArgs e)
      {
         if (DesignMode)
            return;

         var form = ParentForm as IMessage;
         // A successful open returns early and leaves the parent form's message untouched.
         if (Store.Db.Open())
            return;
         if (form != null) form.Message = "Login required.";
      }


      private void DbLogonEnter(object sender, EventArgs e)
      {
         if (DesignMode)
            return;

         var form = ParentForm as IMessage;
         if (form != null) form.Message = "Edit.";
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
         this.groupBox1 = new System.Windows.Forms.GroupBox();
         this.boxedTextBox4 = new ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox();
         this.boxedTextBox3 = new ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox();
         this.boxedTextBox2 = new ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox();
         this.boxedTextBox1 = new ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox();
         this.groupBox2 = new System.Windows.Forms.GroupBox();
         this.boxedCheckBox2 = new ValreRa.NetzFrame.Desk.Controls.BoxedCheckBox();
         this.boxedCheckBox1 = new ValreRa.NetzFrame.Desk.Controls.BoxedCheckBox();
         this.groupBox1.SuspendLayout();
         this.groupBox2.SuspendLayout();
         this.SuspendLayout();
         // 
         // groupBox1
         // 
         this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
         this.groupBox1.Controls.Add(this.boxedTextBox4);
         this.groupBox1.Controls.Add(this.boxedTextBox3);
         this.groupBox1.Controls.Add(this.boxedTextBox2);
         this.groupBox1.Controls.Add(this.boxedTextBox1);
         this.groupBox1.Location = new System.Drawing.Point(3, 3);
         this.groupBox1.Name = "groupBox1";
         this.groupBox1.Size = new System.Drawing.Size(293, 242);
         this.groupBox1.TabIndex = 0;
         this.groupBox1.TabStop = false;
         this.groupBox1.Text = "Logon";
         // 
         // boxedTextBox4
         // 
         this.boxedTextBox4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
         this.boxedTextBox4.Caption = "Password";
         this.boxedTextBox4.CaptionColor = System.Drawing.SystemColors.ControlText;
         this.boxedTextBox4.Crypt = false;
         this.boxedTextBox4.DrillMe = true;
         this.boxedTextBox4.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.boxedTextBox4.Guid = "";
         this.boxedTextBox4.Id = ((uint)(4u));
         this.boxedTextBox4.Location = new System.Drawing.Point(1, 184);
         this.boxedTextBox4.Mapped = false;
         this.boxedTextBox4.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
         this.boxedTextBox4.Name = "boxedTextBox4";
         this.boxedTextBox4.PasswordChar = '*';
         this.boxedTextBox4.ReadOnly = false;
         this.boxedTextBox4.Size = new System.Drawing.Size(287, 52);
         this.boxedTextBox4.TabIndex = 3;
         this.boxedTextBox4.Tag = "Password";
         // 
         // boxedTextBox3
         // 
         this.boxedTextBox3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
         this.boxedTextBox3.Caption = "User Name";
         this.boxedTextBox3.CaptionColor = System.Drawing.SystemColors.ControlText;
         this.boxedTextBox3.Crypt = false;
         this.boxedTextBox3.DrillMe = true;
         this.boxedTextBox3.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.boxedTextBox3.Guid = "";
         this.boxedTextBox3.Id = ((uint)(3u));
         this.boxedTextBox3.Location = new System.Drawing.Point(1, 130);
         this.boxedTextBox3.Mapped = false;
         this.boxedTextBox3.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
         this.boxedTextBox3.Name = "boxedTextBox3";
         this.boxedTextBox3.PasswordChar = '\0';
         this.boxedTextBox3.ReadOnly = false;
         this.boxedTextBox3.Size = new System.Drawing.Size(287, 48);
         this.boxedTextBox3.TabIndex = 2;
         this.boxedTextBox3.Tag = "UserName";
         // 
         // boxedTextBox2
         // 
         this.boxedTextBox2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
         this.boxedTextBox2.Caption = "Database";
         this.boxedTextBox2.CaptionColor = System.Drawing.SystemColors.ControlText;
         this.boxedTextBox2.Crypt = false;
         this.boxedTextBox2.DrillMe = true;
         this.boxedTextBox2.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.boxedTextBox2.Guid = "";
         this.boxedTextBox2.Id = ((uint)(2u));
         this.boxedTextBox2.Location = new System.Drawing.Point(1, 76);
         this.boxedTextBox2.Mapped = false;
         this.boxedTextBox2.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
         this.boxedTextBox2.Name = "boxedTextBox2";
         this.boxedTextBox2.PasswordChar = '\0';
         this.boxedTextBox2.ReadOnly = false;
         this.boxedTextBox2.Size = new System.Drawing.Size(287, 48);
         this.boxedTextBox2.TabIndex = 1;
         this.boxedTextBox2.Tag = "Database";
         // 
         // boxedTextBox1
         // 
         this.boxedTextBox1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
         this.boxedTextBox1.Caption = "Server";
         this.boxedTextBox1.CaptionColor = System.Drawing.SystemColors.ControlText;
         this.boxedTextBox1.Crypt = false;
         this.boxedTextBox1.DrillMe = true;
         this.boxedTextBox1.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.boxedTextBox1.Guid = "";
         this.boxedTextBox1.Id = ((uint)(1u));
         this.boxedTextBox1.Location = new System.Drawing.Point(1, 21);
         this.boxedTextBox1.Mapped = false;
         this.boxedTextBox1.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
         this.boxedTextBox1.Name = "boxedTextBox1";
         this.boxedTextBox1.PasswordChar = '\0';
         this.boxedTextBox1.ReadOnly = false;
         this.boxedTextBox1.Size = new System.Drawing.Size(287, 49);
         this.boxedTextBox1.TabIndex = 0;
         this.boxedTextBox1.Tag = "Server";
         // 
         // groupBox2
         // 
         this.groupBox2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
         this.groupBox2.Controls.Add(this.boxedCheckBox2);
         this.groupBox2.Controls.Add(this.boxedCheckBox1);
         this.groupBox2.Location = new System.Drawing.Point(4, 245);
         this.groupBox2.Name = "groupBox2";
         this.groupBox2.Size = new System.Drawing.Size(292, 105);
         this.groupBox2.TabIndex = 1;
         this.groupBox2.TabStop = false;
         // 
         // boxedCheckBox2
         // 
         this.boxedCheckBox2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
         this.boxedCheckBox2.Appearance = System.Windows.Forms.Appearance.Normal;
         this.boxedCheckBox2.Caption = "";
         this.boxedCheckBox2.CaptionColor = System.Drawing.SystemColors.ControlText;
         this.boxedCheckBox2.ChangeTextOnCheck = false;
         this.boxedCheckBox2.Checked = false;
         this.boxedCheckBox2.DrillMe = true;
         this.boxedCheckBox2.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.boxedCheckBox2.Guid = "";
         this.boxedCheckBox2.Id = ((uint)(6u));
         this.boxedCheckBox2.Location = new System.Drawing.Point(1, 52);
         this.boxedCheckBox2.Mapped = false;
         this.boxedCheckBox2.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
         this.boxedCheckBox2.Name = "boxedCheckBox2";
         this.boxedCheckBox2.ReadOnly = false;
         this.boxedCheckBox2.Size = new System.Drawing.Size(283, 47);
         this.boxedCheckBox2.TabIndex = 1;
         this.boxedCheckBox2.Tag = "TrashedData";
         this.boxedCheckBox2.Texxt = "Show Trashed Data";
         // 
         // boxedCheckBox1
         // 
         this.boxedCheckBox1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
         this.boxedCheckBox1.Appearance = System.Windows.Forms.Appearance.Normal;
         this.boxedCheckBox1.Caption = "";
         this.boxedCheckBox1.CaptionColor = System.Drawing.SystemColors.ControlText;
         this.boxedCheckBox1.ChangeTextOnCheck = false;
         this.boxedCheckBox1.Checked = false;
         this.boxedCheckBox1.DrillMe = true;
         this.boxedCheckBox1.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
         this.boxedCheckBox1.Guid = "";
         this.boxedCheckBox1.Id = ((uint)(5u));
         this.boxedCheckBox1.Location = new System.Drawing.Point(0, 12);
         this.boxedCheckBox1.Mapped = false;
         this.boxedCheckBox1.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
         this.boxedCheckBox1.Name = "boxedCheckBox1";
         this.boxedCheckBox1.ReadOnly = false;
         this.boxedCheckBox1.Size = new System.Drawing.Size(283, 46);
         this.boxedCheckBox1.TabIndex = 0;
         this.boxedCheckBox1.Tag = "TestData";
         this.boxedCheckBox1.Texxt = "Use Test Data";
         // 
         // DbLogon
         // 
         this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 17F);
         this.Controls.Add(this.groupBox2);
         this.Controls.Add(this.groupBox1);
         this.Margin = new System.Windows.Forms.Padding(3, 3, 3, 3);
         this.Name = "DbLogon";
         this.Size = new System.Drawing.Size(299, 356);
         this.groupBox1.ResumeLayout(false);
         this.groupBox2.ResumeLayout(false);
         this.ResumeLayout(false);

      }
   }
}
