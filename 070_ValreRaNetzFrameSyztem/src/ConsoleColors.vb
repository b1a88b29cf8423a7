' Changes the colors of text written to the standard output console by packing a foreground and
' background value into one attribute and passing it to the Win32 console API. Any exception from
' either overload is passed to Xception.Handler.
Imports ValreRa.NetzFrame.Syztem.Composite

Namespace ValreRa.NetzFrame.Syztem

  ''' <summary>
  ''' Sets the foreground and background colors of the console text.
  ''' </summary>
  <Serializable()> Public Class ConsoleColors

    Private Const STD_OUTPUT_HANDLE As Integer = -11

    Private Declare Function SetConsoleTextAttribute Lib "kernel32" (ByVal hConsoleOutput As IntPtr, ByVal wScreenColors As Integer) As Integer
    Private Declare Function GetStdHandle Lib "kernel32" (ByVal nStdHandle As Integer) As IntPtr

    Public Enum Color
      Black = 0
      Darkblue = 1
      Darkgreen = 2
      Darkaqua = 3
      Darkred = 4
      Purple = 5
      Brown = 6
      Grey = 7
      Darkgrey = 8
      Blue = 9
      Green = 10
      Aqua = 11
      Red = 12
      Pink = 13
      Yellow = 14
      White = 15
    End Enum

    Public Shared Sub Sett(ByVal ForeColor As Color, ByVal BackColor As Color)
      Try
        Dim hConsoleHandle As IntPtr = GetStdHandle(STD_OUTPUT_HANDLE)
        ' The background goes into the upper four bits: Blue (9) becomes 144, so Yellow on Blue
        ' sends 14 Or 144 = 158; Black instead becomes 256, giving 270 for Yellow on Black.
        BackColor = IIf(BackColor = Color.Black, 256, BackColor * 16)
        SetConsoleTextAttribute(hConsoleHandle, ForeColor Or BackColor)
      Catch Ex As Exception
        RaiseException(Ex)
      End Try
    End Sub

    Public Shared Sub Sett(ByVal ForeColor As Color)
      Try
        Dim hConsoleHandle As IntPtr = GetStdHandle(STD_OUTPUT_HANDLE)
        ' Only the foreground is sent, so the background bits are zero.
        SetConsoleTextAttribute(hConsoleHandle, ForeColor)
      Catch Ex As Exception
        RaiseException(Ex)
      End Try
    End Sub

    Private Shared Sub RaiseException(ByVal Ex As Exception)
      Xception.Handler(Ex)
    End Sub

  End Class

End Namespace
