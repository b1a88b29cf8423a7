/*
 * A desk child window that holds one administrator logon control at its top-left. AL hands that
 * control to callers so they can read or wire it. Disposal releases the designer container before
 * the base form.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ValreRa.NetzFrame.Desk.Controls;
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Desk
{  /// <summary>
  /// Summary description for AdminLogon.
  /// </summary>

  [Serializable]
  public class AdminLogon : MdIclient
  {
    /// <summary>
    /// Created once by InitializeComponent during construction; AL returns this same instance.
    /// </summary>
    private ValreRa.NetzFrame.Desk.Controls.AdminLogon adminLogon1;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
    ///***************************************
    public AdminLogon()
    {
      InitializeComponent();
    }
    ///***************************************
    public ValreRa.NetzFrame.Desk.Controls.AdminLogon AL { get { return adminLogon1; } }


    #region Windows Form Designer generated code

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AdminLogon));
      this.adminLogon1 = new ValreRa.NetzFrame.Desk.Controls.AdminLogon();

      this.SuspendLayout();
      // 
      // adminLogon1
      // 
      this.adminLogon1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
      this.adminLogon1.DrillMe = true;
      this.adminLogon1.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.adminLogon1.Guid = "";
      this.adminLogon1.Id = ((uint)(0u));
      this.adminLogon1.Location = new System.Drawing.Point(0, 0);
      this.adminLogon1.Mapped = false;
      this.adminLogon1.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
      this.adminLogon1.Name = "adminLogon1";
      this.adminLogon1.Size = new System.Drawing.Size(318, 159);
      this.adminLogon1.TabIndex = 1;
      // 
      // AdminLogon
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 17F);
      this.ClientSize = new System.Drawing.Size(320, 191);
      this.Controls.Add(this.adminLogon1);
      this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
      this.MaximizeBox = false;
      this.Name = "AdminLogon";
      this.Tag = "AdminLogon";
      this.Text = "Administrator";
      this.Controls.SetChildIndex(this.adminLogon1, 0);
      this.ResumeLayout(false);

    }

    #endregion
	}
}
