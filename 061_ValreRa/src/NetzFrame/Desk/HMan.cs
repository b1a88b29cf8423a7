/*
 * Starts the desktop user interface on its own single-threaded apartment thread. Start opens the
 * Store under the product name joined to the version, then launches the thread. The thread asks
 * the GetIFrameEvent handler for the frame, waits on Qpro, and runs the message loop on that frame
 * until it closes. A handler must be attached before Start. Without one, only an error box is
 * shown. Any exception on the thread closes the Store and shows an error report.
 */
using System;
using System.Diagnostics;
using System.Threading;
using ValreRa.NetzFrame.Desk.Controls;
using ValreRa.NetzFrame.Exceptions;
using ValreRa.NetzFrame.Syztem;
using System.Windows.Forms;

namespace ValreRa.NetzFrame.Desk
{
  /// <summary>
  /// HMan - Handles the thread being used by GuI Objects.
  /// </summary>
  [Serializable]
  public static class HMan
  {
    public delegate void GetIFrameEventHandler(out IFrame frame);
    public static event GetIFrameEventHandler GetIFrameEvent;
    /// <param name="productName"></param>
    /// <param name="version"></param>
    public static void Start(string productName, string version)
    {
      // The key is a plain concatenation, so "Desk" and "2" give "Desk2".
      Store.Open(productName + version);
      Thread guIThread = new Thread( GuIthread);
      // Windows Forms needs an STA thread, and the apartment can only be set before the thread
      // starts.
      guIThread.SetApartmentState(ApartmentState.STA);
      guIThread.Start();
    }
    //**************************************
    private static void GuIthread()
    {
      try
      {
        if (GetIFrameEvent != null)
        {
          Application.EnableVisualStyles();
          Application.SetCompatibleTextRenderingDefault(false);
          //Retrieve the UI form.
          IFrame frame;
          GetIFrameEvent(out frame);
          // A handler that leaves frame null ends up in the catch below, which closes the Store.
          if (frame == null)
            throw new AppException("GetIFrameEvent value is null error.");
          //Set the Thread name
          Thread.CurrentThread.Name = "GUI-Thread";
          Qpro.Wait();
          //Launch the application UI
          Application.Run((Form)frame);
        }
        else
          Xception.ShowErrorBox("Handle GetIFrameEvent in HMan caller and set Frame to new IFrame");
      }
      catch (Exception e)
      {
        Debug.WriteLine("GuIthread() exception: " + e.Message);
        Store.Close(); 
        Xception.ShowErrorReport(e); 
      };
    }
  }
}
