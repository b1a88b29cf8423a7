using System;

namespace ValreRa.NetzFrame.Desk
{
  /// <summary>
  /// The database logon window that the frame shows when the store cannot connect. Its panel is
  /// named dblogonControl1: Store.Disk keeps the logon under that section and DbCc reads it there.
  /// </summary>
  [Serializable]
  public class DbLogon : MdIclient
  {
    private ValreRa.NetzFrame.Desk.Controls.DbLogon dblogonControl1;

    public DbLogon()
    {
      InitializeComponent();
    }

    private void InitializeComponent()
    {
      this.dblogonControl1 = new ValreRa.NetzFrame.Desk.Controls.DbLogon();
      this.SuspendLayout();
      // 
      // dblogonControl1
      // 
      this.dblogonControl1.Location = new System.Drawing.Point(0, 0);
      this.dblogonControl1.Name = "dblogonControl1";
      this.dblogonControl1.TabIndex = 1;
      // 
      // DbLogon
      // 
      this.ClientSize = new System.Drawing.Size(301, 390);
      this.Controls.Add(this.dblogonControl1);
      this.MaximizeBox = false;
      this.Name = "DbLogon";
      this.Tag = "DbLogon";
      this.Text = "SQL Server";
      this.ResumeLayout(false);
    }
  }
}
