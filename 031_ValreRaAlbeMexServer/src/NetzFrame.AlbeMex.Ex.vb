' Writes reports of wrong keys to a server log file, each under a "WrongWWDKey" section keyed by
' the current time, and reports its own failures through RaiseException.
Option Explicit On
Option Strict On

Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.Com
Public NotInheritable Class WrongWWDKeyLog
  Inherits InitZFile
  Public Sub New(ByVal CallerAssemblyLocation As String)
    MyBase.New(String.Concat(CallerAssemblyLocation, "ValreRa.AlbeMex.Server.log"), False)
  End Sub
  Public Shadows Sub Open()
    Try
      MyBase.Open(FileOpenMode.Append)
    Catch Ex As Exception
      RaiseException(Ex)
    End Try
  End Sub
  Public Shadows Sub Add(ByVal WrongWWDKey As String)
    Try

      ' Once the section exists and holds 101 or more entries, further keys are dropped without
      ' error, so the section stops growing.
      If MyBase.SectionCollection("WrongWWDKey") Is Nothing = False _
        AndAlso MyBase.SectionCollection("WrongWWDKey").Count > 100 Then Exit Sub

      MyBase.Add("WrongWWDKey", Date.Now.ToString, String.Concat("Wrong Key Sent : ", WrongWWDKey))
    Catch Ex As Exception
      RaiseException(Ex)
    End Try
  End Sub
End Class
