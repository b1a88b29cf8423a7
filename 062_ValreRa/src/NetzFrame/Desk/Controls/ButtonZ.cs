/*
 * A Windows Forms button that also carries a numeric Id, a Guid string and a Mapped flag, and
 * exposes its Name and Tag through explicit interface members. The constructor creates the
 * designer container, and Dispose releases it before the base button.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using ValreRa.NetzFrame.Data;
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Desk.Controls
{
  [Serializable]
  public class ButtonZ : Button, IKey, IId, IName, ITag, IUnique
  {
    private bool mMapped;
    private string mGuid = string.Empty;
 private uint muId;
    private System.ComponentModel.IContainer components = null;
    public uint Id { get => muId; set => muId = value; }
    /// <summary>
    /// Key joins Name, Id and the Tag's text: Name "ok", Id 3 and Tag "x" give "ok3x". A null Tag
    /// adds nothing.
    /// </summary>
    public string Key => Name + muId + (Tag != null ? Tag.ToString() : "");
    public string Guid { get => mGuid; set => mGuid = value; }
    public bool Mapped { get => mMapped; set => mMapped = value; }

    string IName.Name { get => Name; set => Name = value; }
    object ITag.Tag { get => Tag; set => Tag = value; }

    public ButtonZ()
    {
      InitializeComponent();
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing && components != null)
      {
        components.Dispose();
      }

      base.Dispose(disposing);
    }

    #region Component Designer generated code
    private void InitializeComponent()
    {
      components = new System.ComponentModel.Container();
    }

    #endregion
  }
}
