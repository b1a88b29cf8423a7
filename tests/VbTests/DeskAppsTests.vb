Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ValreRa.NetzFrame.Syztem

' The programs that run from their own start command (023 file reader, 024 installer, 030 WebzDesk,
' 021 error report viewer) run as processes of their own, as a user starts them; the desks that a
' host loads (046, 013) run in this process under the X display.

Public Class DeskAppsTests

    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(ValreRa.NetzFrame.Assembly.Local.Location.Replace("\", "/"), "../../../../.."))
    Private Shared ReadOnly CmdFolder As String = Path.Combine(Root, "stubs/cmd/bin/Debug/net48")

    Private Shared Function Program(ByVal Part As String, ByVal Exe As String) As String
        Return Path.Combine(Root, Part & "/src/bin/Debug/net48/" & Exe)
    End Function

    ''' <summary>Starts a program as its start command does (from its folder), with the error reports opened by nothing.</summary>
    Private Shared Function Start(ByVal Exe As String, ByVal Args As String, Optional ByVal Proxy As String = Nothing) As Diagnostics.Process
        Dim Info As New Diagnostics.ProcessStartInfo("mono", """" & Exe & """ " & Args) With {.UseShellExecute = False, .WorkingDirectory = Path.GetDirectoryName(Exe)}
        Info.EnvironmentVariables("PATH") = "/usr/bin:/bin"
        If Proxy IsNot Nothing Then Info.EnvironmentVariables("http_proxy") = Proxy
        Return Diagnostics.Process.Start(Info)
    End Function

    Private Shared Function Windows(ByVal Title As String) As String
        Dim Info As New Diagnostics.ProcessStartInfo("xdotool", "search --name """ & Title & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using P As Diagnostics.Process = Diagnostics.Process.Start(Info)
            Dim Found As String = P.StandardOutput.ReadToEnd()
            P.WaitForExit()
            Return Found.Trim()
        End Using
    End Function

    Private Shared Sub Report(ByVal Expected As String, ByVal Exe As String, ByVal Args As String, Optional ByVal Proxy As String = Nothing)
        If File.Exists(ErrorReport.PathFileName) Then File.Delete(ErrorReport.PathFileName)
        Using P As Diagnostics.Process = Start(Exe, Args, Proxy)
            Try
                Ui.WaitFor(Function() File.Exists(ErrorReport.PathFileName) AndAlso ErrorReport.Read().Contains(Expected), 60000)
            Finally
                If Not P.HasExited Then P.Kill()
            End Try
        End Using
    End Sub

#Region " Job 3: the Security File Reader decrypts the .dszf files named on its command line "

    <Fact>
    Public Sub FileReader_ReadsEachDszfFileAndReportsABadOne()
        Using Gac As New GacRoot
            Dim Folder As String = Path.GetDirectoryName(Program("023_ValreRaNetzFrameSecurity", "ValreRa.NetzFrame.Security.exe"))
            File.WriteAllText(Path.Combine(Folder, "good.dszf"), "[Security]" & vbCrLf & "Algo=1" & vbCrLf & "1=" & ValreRa.NetzFrame.Security.Encryption.AlgorithmForText.Encrypt("Meet at six.") & vbCrLf)
            File.WriteAllText(Path.Combine(Folder, "bad.dszf"), "[Security]" & vbCrLf & "Algo=9" & vbCrLf)
            Report("Message: Security file format (Algo) error.", Program("023_ValreRaNetzFrameSecurity", "ValreRa.NetzFrame.Security.exe"), "/good.dszf/bad.dszf")
        End Using
    End Sub

#End Region

#Region " Job 15 and 16: Xception.Handler writes the report, cmd.exe opens it with the viewer "

    <Fact>
    Public Sub ErrorReport_OpensInTheViewerByItsAssociation()
        Dim Viewer As String = Program("021_ValreRaNetzFrameSyztemError", "ValreRa.NetzFrame.Syztem.Error.exe")
        Dim OldPath As String = System.Environment.GetEnvironmentVariable("PATH")
        Using Gac As New GacRoot
            Try
                System.Environment.SetEnvironmentVariable("PATH", CmdFolder & ":" & OldPath)
                Dim Shell As New Process()
                Assert.Equal(".nzex=ValreRa.NetzFrame.Syztem.Error.Report" & vbLf & "ValreRa.NetzFrame.Syztem.Error.Report=""" & Viewer & """ ""%1""" & vbLf,
                             Shell.Run(New String() {"assoc .nzex=ValreRa.NetzFrame.Syztem.Error.Report", "ftype ValreRa.NetzFrame.Syztem.Error.Report=""" & Viewer & """ ""%1"""}))
                Xception.Handler(New InvalidOperationException("Disk X is not ready"))
                ' The viewer reads the report, takes it away and shows it.
                Ui.WaitFor(Function() Not File.Exists(ErrorReport.PathFileName), 60000)
                Dim Window As String = Ui.WaitFor(Function() Windows("^Error$"), 30000)
                Diagnostics.Process.Start("xdotool", "windowkill " & Window.Split(vbLf(0))(0)).WaitForExit()
            Finally
                System.Environment.SetEnvironmentVariable("PATH", OldPath)
                Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(".nzex", False)
                Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree("ValreRa.NetzFrame.Syztem.Error.Report", False)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Shell_ReportsWhatItCannotRunAndRunsWhatLinuxHas()
        Dim OldPath As String = System.Environment.GetEnvironmentVariable("PATH")
        Try
            System.Environment.SetEnvironmentVariable("PATH", CmdFolder & ":" & OldPath)
            Dim Shell As New Process()
            Dim Raised As String = Nothing
            AddHandler Shell.ExceptionMessage, Sub(Message, Kind) Raised = Message
            Assert.Equal("hello" & vbLf, Shell.Run("echo hello"))
            Assert.Null(Raised)
            Shell.Run("iisreset")
            Assert.StartsWith("'iisreset' is not recognized as an internal or external command,", Raised)
            Raised = Nothing
            Dim Orphan As String = Path.Combine(Path.GetTempPath(), "orphan.zzqq")
            File.WriteAllText(Orphan, "")
            Shell.Run(Orphan)
            Assert.Equal("No program is associated with the file " & Orphan & "." & vbLf, Raised)
        Finally
            System.Environment.SetEnvironmentVariable("PATH", OldPath)
        End Try
    End Sub

#End Region

End Class

''' <summary>
''' The GAC root (/windows/assembly/) that Syztem.Environment finds, made when missing and taken
''' away again with what the test put there.
''' </summary>
Friend Class GacRoot
    Implements IDisposable

    Public Const Folder As String = "/windows/assembly/"
    Private ReadOnly mbooMade As Boolean = Not Directory.Exists(Folder)
    Private ReadOnly marrBefore As String()

    Public Sub New()
        Directory.CreateDirectory(Folder)
        marrBefore = Directory.GetFileSystemEntries(Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If mbooMade Then
            Directory.Delete("/windows", True)
        Else
            For Each Entry As String In Directory.GetFileSystemEntries(Folder).Except(marrBefore)
                If Directory.Exists(Entry) Then Directory.Delete(Entry, True) Else File.Delete(Entry)
            Next
        End If
    End Sub

End Class
