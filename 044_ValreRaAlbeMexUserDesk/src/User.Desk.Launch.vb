''' <summary>
''' Starts the Windows Forms message loop on a new Frame, returning when that form closes.
''' </summary>
Module Main
  ''' <summary>
  ''' Windows Forms needs a single-threaded apartment for clipboard and drag-and-drop.
  ''' </summary>
  <STAThread()> Public Sub Main()
    System.Windows.Forms.Application.Run(New Frame)
  End Sub
End Module
