namespace ValreRa.NetzFrame.Desk
{
  /// <summary>
  /// A strongly-typed resource class, for looking up localized strings, etc.
  /// </summary>
  [System.Diagnostics.DebuggerNonUserCode]
  [System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
  internal class MDIFrame
  {
    private static System.Resources.ResourceManager resourceMan;

    private static System.Globalization.CultureInfo resourceCulture;

    internal MDIFrame()
    {
    }

    /// <summary>
    /// Returns the cached ResourceManager instance used by this class.
    /// </summary>
    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)]
    internal static System.Resources.ResourceManager ResourceManager
    {
      get
      {
        if (object.ReferenceEquals(resourceMan, null))
        {
          System.Resources.ResourceManager temp = new System.Resources.ResourceManager("ValreRa.NetzFrame.Desk.MDIFrame", typeof(MDIFrame).Assembly);
          resourceMan = temp;
        }
        return resourceMan;
      }
    }

    /// <summary>
    /// Overrides the current thread's CurrentUICulture property for all
    /// resource lookups using this strongly typed resource class.
    /// </summary>
    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)]
    internal static System.Globalization.CultureInfo Culture
    {
      get
      {
        return resourceCulture;
      }
      set
      {
        resourceCulture = value;
      }
    }

    internal static string MdIframe_ShowHelpMenuLast__Help
    {
      get
      {
        return ResourceManager.GetString("MdIframe_ShowHelpMenuLast__Help", resourceCulture);
      }
    }

    internal static string MdIframe_ShowHelpMenuLast_Help
    {
      get
      {
        return ResourceManager.GetString("MdIframe_ShowHelpMenuLast_Help", resourceCulture);
      }
    }
  }
}
