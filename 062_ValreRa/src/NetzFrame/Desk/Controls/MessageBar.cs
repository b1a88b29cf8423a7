namespace ValreRa.NetzFrame.Desk.Controls {
  using System;
  using System.ComponentModel;
  using System.Windows.Forms;

  /// <summary>
  /// Message Bar Control
  /// </summary>
  [Serializable]
  public class MessageBar : StatusBar, Syztem.IKey, Syztem.IId, Syztem.IName, Syztem.ITag, Syztem.IUnique {
    #region FIELDS

    /// <summary>
    /// The  component  system.
    /// </summary>
    private IContainer components = null;

    /// <summary>
    /// The  map  ped.
    /// </summary>
    private bool mMapped;

    /// <summary>
    /// The guid.
    /// </summary>
    private string mGuid = string.Empty;

    /// <summary>
    /// The  m id.
    /// </summary>
    private uint muId;

    #endregion FIELDS

    #region CONSTRUCTORS

    /// <summary>
    /// Initializes a new instance of the <see cref="MessageBar"/> class.
    /// </summary>
    public MessageBar() {
      InitializeComponent();

      // Panels must be shown, or the panels added by ShowMessage would not be displayed.
      ShowPanels = true;
    }

    #endregion CONSTRUCTORS

    #region PROPERTIES

    /// <summary>
    /// Gets or sets the id.
    /// </summary>
    /// <value>
    /// The id.
    /// </value>
    public uint Id {
      get { return muId; }

      set { muId = value; }
    }

    /// <summary>
    /// Gets the key.
    /// </summary>
    /// <value>
    /// The key.
    /// </value>
    public string Key {
      // The key joins Name, Id and Tag text with no separator. For example, "Bar", 12 and "x" give
      // "Bar12x"; a null Tag adds nothing.
      get { return Name + muId + ((Tag != null) ? Tag.ToString() : ""); }
    }

    /// <summary>
    /// Gets or sets the Guid.
    /// </summary>
    /// <value>
    /// The guid.
    /// </value>
    public string Guid {
      get { return mGuid; }

      set { mGuid = value; }
    }

    /// <summary>
    /// Gets or sets a value indicating whether [map  ped].
    /// </summary>
    /// <value>
    /// <c>true</c> if [map  ped]; otherwise, <c>false</c>.
    /// </value>
    public bool Mapped {
      get { return mMapped; }

      set { mMapped = value; }
    }

    #endregion PROPERTIES

    #region IName Members

    /// <summary>
    /// Gets or sets the name.
    /// </summary>
    /// <value>
    /// The name.
    /// </value>
    string Syztem.IName.Name {
      get { return Name; }

      set { Name = value; }
    }

    #endregion IName Members

    #region ITag Members

    /// <summary>
    /// Gets or sets the tag.
    /// </summary>
    /// <value>
    /// The tag.
    /// </value>
    object Syztem.ITag.Tag {
      get { return Tag; }

      set { Tag = value; }
    }

    #endregion ITag Members

    #region METHODS

    /// <summary>
    /// Shows the message.
    /// </summary>
    /// <param name="what">
    /// The what.
    /// </param>
    public void ShowMessage(string what) {
      // Every overload clears the panels first, so the bar always shows exactly the messages from
      // the last call.
      Panels.Clear();
      Panels.Add(Panel(what));
    }

    /// <summary>
    /// Shows the message.
    /// </summary>
    /// <param name="what">
    /// The what.
    /// </param>
    /// <param name="what2">
    /// The what2.
    /// </param>
    public void ShowMessage(string what, string what2) {
      Panels.Clear();
      Panels.Add(Panel(what));
      Panels.Add(Panel(what2));
    }

    /// <summary>
    /// Shows the message.
    /// </summary>
    /// <param name="what">
    /// The what.
    /// </param>
    /// <param name="what2">
    /// The what2.
    /// </param>
    /// <param name="what3">
    /// The what3.
    /// </param>
    public void ShowMessage(string what, string what2, string what3) {
      Panels.Clear();
      Panels.Add(Panel(what));
      Panels.Add(Panel(what2));
      Panels.Add(Panel(what3));
    }

    /// <summary>
    /// Panels the specified what.
    /// </summary>
    /// <param name="what">
    /// The what.
    /// </param>
    /// <returns>
    /// The <see cref="StatusBarPanel"/>.
    /// </returns>
    private static StatusBarPanel Panel(string what) {
      // Each panel springs to share the bar's width equally with the others, with centred text.
      var panel = new StatusBarPanel {
        Text = what,
        AutoSize = StatusBarPanelAutoSize.Spring,
        BorderStyle = StatusBarPanelBorderStyle.Sunken,
        Alignment = HorizontalAlignment.Center
      };

      return panel;
    }

    /// <summary>
    /// Releases unmanaged and - optionally - managed resources.
    /// </summary>
    /// <param name="disposing">
    /// <c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.
    /// </param>
    protected override void Dispose(bool disposing) {
      if (disposing && (components != null)) {
        components.Dispose();
      }

      base.Dispose(disposing);
    }

    /// <summary>
    /// Initializes the component.
    /// </summary>
    private void InitializeComponent() {
      components = new Container();
    }

    #endregion METHODS
  }
}
