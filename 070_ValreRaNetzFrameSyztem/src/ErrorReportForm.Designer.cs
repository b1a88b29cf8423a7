using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;



namespace ValreRa.NetzFrame.Syztem {
	[Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public class ErrorReportForm : System.Windows.Forms.Form {
		
		//Form overrides dispose to clean up the component list.
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try {
				if (disposing && components != null) {
					components.Dispose();
				}
			} finally {
				base.Dispose(disposing);
			}
		}
		
		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;
		
		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ErrorReportForm));
			this.RichTextBox1 = new System.Windows.Forms.RichTextBox();
			this.MenuStrip1 = new System.Windows.Forms.MenuStrip();
			this.FileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.SaveAsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.ToolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
			this.CloseToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.SendToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.EmailToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.StatusBar1 = new System.Windows.Forms.StatusBar();
			this.MenuStrip1.SuspendLayout();
			this.SuspendLayout();
			//
			//RichTextBox1
			//
			this.RichTextBox1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.RichTextBox1.Location = new System.Drawing.Point(3, 28);
			this.RichTextBox1.Margin = new System.Windows.Forms.Padding(4);
			this.RichTextBox1.Name = "RichTextBox1";
			this.RichTextBox1.Size = new System.Drawing.Size(579, 496);
			this.RichTextBox1.TabIndex = 0;
			this.RichTextBox1.Text = "";
			//
			//MenuStrip1
			//
			this.MenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.FileToolStripMenuItem,
				this.SendToolStripMenuItem
			});
			this.MenuStrip1.Location = new System.Drawing.Point(0, 0);
			this.MenuStrip1.Name = "MenuStrip1";
			this.MenuStrip1.Size = new System.Drawing.Size(588, 24);
			this.MenuStrip1.TabIndex = 3;
			this.MenuStrip1.Text = "MenuStrip1";
			//
			//FileToolStripMenuItem
			//
			this.FileToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.SaveAsToolStripMenuItem,
				this.ToolStripMenuItem1,
				this.CloseToolStripMenuItem
			});
			this.FileToolStripMenuItem.Name = "FileToolStripMenuItem";
			this.FileToolStripMenuItem.Size = new System.Drawing.Size(37, 20);
			this.FileToolStripMenuItem.Text = "&File";
			//
			//SaveAsToolStripMenuItem
			//
			this.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem";
			this.SaveAsToolStripMenuItem.Size = new System.Drawing.Size(114, 22);
			this.SaveAsToolStripMenuItem.Text = "Save &As";
			//
			//ToolStripMenuItem1
			//
			this.ToolStripMenuItem1.Name = "ToolStripMenuItem1";
			this.ToolStripMenuItem1.Size = new System.Drawing.Size(111, 6);
			//
			//CloseToolStripMenuItem
			//
			this.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem";
			this.CloseToolStripMenuItem.Size = new System.Drawing.Size(114, 22);
			this.CloseToolStripMenuItem.Text = "&Close";
			//
			//SendToolStripMenuItem
			//
			this.SendToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.EmailToolStripMenuItem
			});
			this.SendToolStripMenuItem.Name = "SendToolStripMenuItem";
			this.SendToolStripMenuItem.Size = new System.Drawing.Size(45, 20);
			this.SendToolStripMenuItem.Text = "&Send";
			//
			//EmailToolStripMenuItem
			//
			this.EmailToolStripMenuItem.Name = "EmailToolStripMenuItem";
			this.EmailToolStripMenuItem.Size = new System.Drawing.Size(103, 22);
			this.EmailToolStripMenuItem.Text = "&Email";
			//
			//StatusBar1
			//
			this.StatusBar1.Location = new System.Drawing.Point(0, 531);
			this.StatusBar1.Name = "StatusBar1";
			this.StatusBar1.Size = new System.Drawing.Size(588, 22);
			this.StatusBar1.SizingGrip = false;
			this.StatusBar1.TabIndex = 4;
			this.StatusBar1.Visible = false;
			//
			//ErrorReportForm
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(8.0F, 17.0F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(588, 553);
			this.Controls.Add(this.StatusBar1);
			this.Controls.Add(this.MenuStrip1);
			this.Controls.Add(this.RichTextBox1);
			this.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Convert.ToByte(0));
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Margin = new System.Windows.Forms.Padding(4);
			this.Name = "ErrorReportForm";
			this.Text = "Error Report";
			this.MenuStrip1.ResumeLayout(false);
			this.MenuStrip1.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		internal virtual System.Windows.Forms.RichTextBox RichTextBox1 {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _RichTextBox1; }
			
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _RichTextBox1 = value; }
		}
		private System.Windows.Forms.RichTextBox _RichTextBox1;
		
		internal virtual System.Windows.Forms.MenuStrip MenuStrip1 {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _MenuStrip1; }
			
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _MenuStrip1 = value; }
		}
		private System.Windows.Forms.MenuStrip _MenuStrip1;

        internal virtual System.Windows.Forms.ToolStripMenuItem FileToolStripMenuItem
        {
            [System.Diagnostics.DebuggerNonUserCode()]

            get { return _FileToolStripMenuItem; }
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _FileToolStripMenuItem = value; }
		}
		private System.Windows.Forms.ToolStripMenuItem _FileToolStripMenuItem;
		
		internal virtual System.Windows.Forms.ToolStripMenuItem SaveAsToolStripMenuItem {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _SaveAsToolStripMenuItem; }
			
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				System.EventHandler value_Click = new System.EventHandler(SaveAsToolStripMenuItemClick1);
				if (_SaveAsToolStripMenuItem != null) {
					_SaveAsToolStripMenuItem.Click -= value_Click;
				}
				_SaveAsToolStripMenuItem = value;
				if (_SaveAsToolStripMenuItem != null) {
					_SaveAsToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _SaveAsToolStripMenuItem;
		
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripMenuItem1 {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _ToolStripMenuItem1; }
			
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ToolStripMenuItem1 = value; }
		}
		private System.Windows.Forms.ToolStripSeparator _ToolStripMenuItem1;
		
		internal virtual System.Windows.Forms.ToolStripMenuItem CloseToolStripMenuItem {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _CloseToolStripMenuItem; }
			
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				System.EventHandler value_Click = new System.EventHandler(CloseToolStripMenuItemClick);
				if (_CloseToolStripMenuItem != null) {
					_CloseToolStripMenuItem.Click -= value_Click;
				}
				_CloseToolStripMenuItem = value;
				if (_CloseToolStripMenuItem != null) {
					_CloseToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _CloseToolStripMenuItem;
		
		internal virtual System.Windows.Forms.ToolStripMenuItem SendToolStripMenuItem {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _SendToolStripMenuItem; }
			
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _SendToolStripMenuItem = value; }
		}
		private System.Windows.Forms.ToolStripMenuItem _SendToolStripMenuItem;
		
		internal virtual System.Windows.Forms.ToolStripMenuItem EmailToolStripMenuItem {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _EmailToolStripMenuItem; }
			
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				System.EventHandler value_Click = new System.EventHandler(EmailToolStripMenuItemClick);
				if (_EmailToolStripMenuItem != null) {
					_EmailToolStripMenuItem.Click -= value_Click;
				}
				_EmailToolStripMenuItem = value;
				if (_EmailToolStripMenuItem != null) {
					_EmailToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _EmailToolStripMenuItem;
		
		internal virtual System.Windows.Forms.StatusBar StatusBar1 {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _StatusBar1; }
			
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _StatusBar1 = value; }
		}
		private System.Windows.Forms.StatusBar _StatusBar1;

		private static  List<WeakReference> __ENCList = new List<WeakReference>();
		[System.Diagnostics.DebuggerNonUserCode()]
		private static  void __ENCAddToList(object value)
		{
			lock (__ENCList) {
				if (__ENCList.Count == __ENCList.Capacity) {
					int I = 0;
					for (int J = 0; J <= __ENCList.Count - 1; J++) {
						var o = __ENCList[J];
						if (o.IsAlive == true) {
							if ((J != I)) {
								__ENCList[I] = __ENCList[J];
							}
							I += 1;
						}
					}
					__ENCList.RemoveRange(I, __ENCList.Count - I);
					__ENCList.Capacity = __ENCList.Count;
				}
				__ENCList.Add(new WeakReference(RuntimeHelpers.GetObjectValue(value)));
			}
		}

		public ErrorReportForm(string errorMessage)
		{
			__ENCAddToList(this);

			// This call is required by the Windows Form Designer.
			this.InitializeComponent();
			
			// Add any initialization after the InitializeComponent() call.
			this.RichTextBox1.Text = errorMessage;
		}

        private void SaveAsToolStripMenuItemClick1(System.Object sender, System.EventArgs e)
		{
			ShowMessage(SaveAs(RichTextBox1.Text));
		}

        private void CloseToolStripMenuItemClick(System.Object sender, System.EventArgs e)
		{
			this.Close();
		}

        private void EmailToolStripMenuItemClick(System.Object sender, System.EventArgs e)
		{
			ShowMessage(SendByEmail(RichTextBox1.Text));
		}

		private void ShowMessage(string what)
		{
			StatusBar1.Panels.Clear();

			AddStatusPanel(what, System.Windows.Forms.HorizontalAlignment.Center);
		}

		public void ShowMessage(string what, string what2)
		{
			StatusBar1.Panels.Clear();
			
			AddStatusPanel(what, System.Windows.Forms.HorizontalAlignment.Center);
			AddStatusPanel(what2, System.Windows.Forms.HorizontalAlignment.Center);
		}
		
		public void ShowMessage(string what, string what2, string what3)
		{
			StatusBar1.Panels.Clear();
			AddStatusPanel(what, System.Windows.Forms.HorizontalAlignment.Center);
			AddStatusPanel(what2, System.Windows.Forms.HorizontalAlignment.Center);
			AddStatusPanel(what3, System.Windows.Forms.HorizontalAlignment.Center);
		}
		
		
		private void AddStatusPanel(string what, HorizontalAlignment textAlignment)
		{
			SetStatusBar();

			if (what != null)
			{
				System.Windows.Forms.StatusBarPanel panel = new System.Windows.Forms.StatusBarPanel();
				panel.Alignment = textAlignment;
				panel.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.Sunken;
				panel.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring;
				panel.ToolTipText = what.Trim();
				panel.Text = what.Trim();
				this.StatusBar1.Panels.Add(panel);
			}
		}
		
		private bool HasStatusned;
		private void SetStatusBar()
		{
			if (HasStatusned == false)
			{
				if (!this.StatusBar1.ShowPanels)
				{
					this.StatusBar1.ShowPanels = true;
				}
				if (!this.StatusBar1.Visible)
				{
					this.StatusBar1.Visible = true;
				}
				if (this.StatusBar1.Enabled)
				{
					this.StatusBar1.Enabled = true;
				}
				HasStatusned = true;
			}
		}
		
		private static string get_EmailString(string emailAddress)
		{
			return "mailto:" + emailAddress + "?subject=Software Application Error Report" + "&body=Error Report:";
		}	

        private static string SendByEmail(string text)
		{
			if (text != "")
			{
				Process process = new Process();
				process.StartInfo.FileName = get_EmailString("ErrorReport@errors.example") + Uri.EscapeDataString(text);
				process.StartInfo.WindowStyle = ProcessWindowStyle.Normal;
				process.Start();
				return "OK";
			}
			else
			{
				return "No message to send.";
			}
		}		
		
        private static string SaveAs(string text)
		{
			if (!string.IsNullOrEmpty(text))
			{
				System.Windows.Forms.SaveFileDialog saveFileDialog = new System.Windows.Forms.SaveFileDialog();
				saveFileDialog.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*";
				saveFileDialog.FilterIndex = 1;
				saveFileDialog.RestoreDirectory = true;
				
				if (saveFileDialog.ShowDialog() == DialogResult.OK)
				{
					System.IO.Stream outFile = saveFileDialog.OpenFile();
					System.IO.StreamWriter writer = new System.IO.StreamWriter(outFile);
					writer.Write(text);
					writer.Dispose();
					outFile.Dispose();
				}
				return "OK";
			}
			else
			{
				return "No message to send.";
			}
		}

	}

}
