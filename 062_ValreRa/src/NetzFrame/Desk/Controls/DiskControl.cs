using System;

namespace ValreRa.NetzFrame.Desk.Controls
{
    /// <summary>
    /// A panel whose boxes keep their values in the user's Store.Disk file: it binds them when it
    /// loads.
    /// </summary>
    [Serializable]
    public class DiskControl : UserControlZ, IDiskControl
    {
        public DiskControl()
        {
            Load += DiskControlLoad;
        }

        private void DiskControlLoad(object sender, EventArgs e)
        {
            if (DesignMode) return;
            Store.Disk.Add(this);
        }
    }
}
