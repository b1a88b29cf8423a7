Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ValreRa.NetzFrame.Syztem

' The programs that run from their own start command (023 file reader, 024 installer, 030 WebzDesk,
' 021 error report viewer) run as processes of their own, as a user starts them; the desks that a
' host loads (046, 013) run in this process under the X display.

Public Class DeskAppsTests

    ''' <summary>
    ''' Location is used as a folder here, since other lines join file names straight onto it. Going
    ''' five levels up from it reaches the root that the program folders and stubs sit under. For
    ''' example, /r/tests/VbTests/bin/Debug/net48/ gives /r.
    ''' </summary>
    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(ValreRa.NetzFrame.Assembly.Local.Location.Replace("\", "/"), "../../../../.."))
    ''' <summary>
    ''' The shell tests put this folder first on this process's PATH, so commands looked up through
    ''' PATH are found in this stub build before anywhere else.
    ''' </summary>
    Private Shared ReadOnly CmdFolder As String = Path.Combine(Root, "stubs/cmd/bin/Debug/net48")

    Private Shared Function Program(ByVal Part As String, ByVal Exe As String) As String
        ' Part is a project folder under Root. Callers that need only the folder pass a
        ' placeholder Exe such as "x".
        Return Path.Combine(Root, Part & "/src/bin/Debug/net48/" & Exe)
    End Function

    ''' <summary>Starts a program as its start command does (from its folder), with the error reports opened by nothing.</summary>
    Private Shared Function Start(ByVal Exe As String, ByVal Args As String, Optional ByVal Proxy As String = Nothing) As Diagnostics.Process
        ' The .NET program runs under mono, and its path is quoted so that spaces survive. Because
        ' the working folder is the program's own, relative arguments such as "samples.wdzk"
        ' resolve to files the tests write there.
        Dim Info As New Diagnostics.ProcessStartInfo("mono", """" & Exe & """ " & Args) With {.UseShellExecute = False, .WorkingDirectory = Path.GetDirectoryName(Exe)}
        ' PATH is replaced rather than extended, so CmdFolder stays out of the child's PATH even
        ' while a test has added it to this process's PATH.
        Info.EnvironmentVariables("PATH") = "/usr/bin:/bin"
        ' PageServer changes the default proxy only inside this process. A child process reaches
        ' the test server only through this environment variable.
        If Proxy IsNot Nothing Then Info.EnvironmentVariables("http_proxy") = Proxy
        Return Diagnostics.Process.Start(Info)
    End Function

    Private Shared Function Windows(ByVal Title As String) As String
        ' xdotool search --name matches window titles as a regular expression and prints one
        ' window id per line, so callers pass anchored titles such as "^Error$".
        Dim Info As New Diagnostics.ProcessStartInfo("xdotool", "search --name """ & Title & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using P As Diagnostics.Process = Diagnostics.Process.Start(Info)
            Dim Found As String = P.StandardOutput.ReadToEnd()
            P.WaitForExit()
            ' Empty output becomes Nothing, which keeps WaitFor polling. When several windows
            ' match, the ids come back separated by line feeds, and callers take the first one.
            Return If(Found.Trim() = "", Nothing, Found.Trim())
        End Using
    End Function

    ''' <summary>
    ''' Report starts the program and waits up to 60 s for a report that contains Expected. It then
    ''' runs WhileOpen while the program is still running, and always kills the program afterwards,
    ''' even when the wait or WhileOpen fails.
    ''' </summary>
    Private Shared Sub Report(ByVal Expected As String, ByVal Exe As String, ByVal Args As String, ByVal WhileOpen As Action)
        ' A report left from an earlier run is deleted first, so it cannot satisfy the wait below.
        If File.Exists(ErrorReport.PathFileName) Then File.Delete(ErrorReport.PathFileName)
        Using P As Diagnostics.Process = Start(Exe, Args)
            Try
                ' AndAlso makes ErrorReport.Read run only after the file exists.
                Ui.WaitFor(Function() File.Exists(ErrorReport.PathFileName) AndAlso ErrorReport.Read().Contains(Expected), 60000)
                WhileOpen()
            Finally
                ' The program is killed only if it is still running, so a process that has already
                ' exited is left alone.
                If Not P.HasExited Then P.Kill()
            End Try
        End Using
    End Sub

#Region " The Security File Reader decrypts the .dszf files named on its command line "

    <Fact>
    Public Sub FileReader_ReadsEachDszfFileAndReportsABadOne()
        ' GacRoot creates the GAC folder the programs look for, and on Dispose it removes whatever
        ' this test adds to it.
        Using Gac As New GacRoot
            Dim Folder As String = Path.GetDirectoryName(Program("023_ValreRaNetzFrameSecurity", "ValreRa.NetzFrame.Security.exe"))
            ' The good file has Algo=1 and a line "1=" holding text encrypted with
            ' AlgorithmForText. The copy step below expects the reader to show that text followed
            ' by a line break.
            File.WriteAllText(Path.Combine(Folder, "good.dszf"), "[Security]" & vbCrLf & "Algo=1" & vbCrLf & "1=" & ValreRa.NetzFrame.Security.Encryption.AlgorithmForText.Encrypt("Meet at six.") & vbCrLf)
            ' The bad file names an algorithm the reader does not know and has no data line. The
            ' report text awaited below is the format error this file is expected to raise.
            File.WriteAllText(Path.Combine(Folder, "bad.dszf"), "[Security]" & vbCrLf & "Algo=9" & vbCrLf)
            ' Both file names go in one argument, each after a slash. They resolve in the reader's
            ' working folder, where the two files were just written. Report waits for the bad
            ' file's error while the reader's window stays open for WhileOpen.
            Report("Message: Security file format (Algo) error.", Program("023_ValreRaNetzFrameSecurity", "ValreRa.NetzFrame.Security.exe"), "/good.dszf/bad.dszf",
                   Sub()
                       ' The good file's text, copied from the reader's window as a user copies it.
                       Dim Copied As String = Ui.WaitFor(Function()
                                                             ' xdotool waits for the window titled exactly
                                                             ' "Security File Reader", activates it, then selects
                                                             ' all and copies. WaitFor repeats the whole command
                                                             ' until the clipboard holds text, since the window
                                                             ' or its text may not be ready on the first try.
                                                             Diagnostics.Process.Start("xdotool", "search --sync --name ""^Security File Reader$"" windowactivate --sync key ctrl+a ctrl+c").WaitForExit()
                                                             ' An empty clipboard becomes Nothing, which makes
                                                             ' WaitFor try again.
                                                             Return If(Clipboard.GetText() = "", Nothing, Clipboard.GetText())
                                                         End Function)
                       Assert.Equal("Meet at six." & vbCrLf, Copied)
                   End Sub)
        End Using
    End Sub

#End Region

#Region " Xception.Handler writes the report, cmd.exe opens it with the viewer "

    ''' <summary>
    ''' Two reports in a row (the SSL server manager's start raises two) open the viewer twice for
    ''' the one file, and the first viewer takes it away before the second reads it. cmd.exe names
    ''' the file with backslashes.
    ''' </summary>
    <Fact>
    Public Sub ErrorReport_ViewerOpenedForATakenReportClosesWithoutAReport()
        Using Gac As New GacRoot
            If File.Exists(ErrorReport.PathFileName) Then File.Delete(ErrorReport.PathFileName)
            ' The path is passed with every "/" turned into "\", in the form cmd.exe gives it.
            Using P As Diagnostics.Process = Start(Program("021_ValreRaNetzFrameSyztemError", "ValreRa.NetzFrame.Syztem.Error.exe"), """" & ErrorReport.PathFileName.Replace("/"c, "\"c) & """")
                ' The viewer must exit by itself within 60 s. A viewer that is still running is
                ' killed before the assertion, so no process outlives the test.
                Dim Closed As Boolean = P.WaitForExit(60000)
                If Not Closed Then P.Kill()
                Assert.True(Closed)
            End Using
            ' Also checks that the viewer created no report file at that path.
            Assert.False(File.Exists(ErrorReport.PathFileName))
        End Using
    End Sub

    <Fact>
    Public Sub ErrorReport_OpensInTheViewerByItsAssociation()
        ' The viewer's full path appears both in the ftype command and in its expected echo.
        Dim Viewer As String = Program("021_ValreRaNetzFrameSyztemError", "ValreRa.NetzFrame.Syztem.Error.exe")
        Dim OldPath As String = System.Environment.GetEnvironmentVariable("PATH")
        Using Gac As New GacRoot
            Try
                ' assoc and ftype run through Process, which finds them in the stub folder because
                ' it now comes first on PATH.
                System.Environment.SetEnvironmentVariable("PATH", CmdFolder & ":" & OldPath)
                Dim Shell As New Process()
                ' Run takes several commands and returns their output joined together. Here that
                ' is one line for each command, each ending in a line feed: the extension's file
                ' type, then the quoted viewer with "%1" for the file.
                Assert.Equal(".nzex=ValreRa.NetzFrame.Syztem.Error.Report" & vbLf & "ValreRa.NetzFrame.Syztem.Error.Report=""" & Viewer & """ ""%1""" & vbLf,
                             Shell.Run(New String() {"assoc .nzex=ValreRa.NetzFrame.Syztem.Error.Report", "ftype ValreRa.NetzFrame.Syztem.Error.Report=""" & Viewer & """ ""%1"""}))
                ' The handler writes the report for this exception, which is then opened through
                ' the association just set.
                Xception.Handler(New InvalidOperationException("Disk X is not ready"))
                ' The viewer reads the report, takes it away and shows it.
                Ui.WaitFor(Function() Not File.Exists(ErrorReport.PathFileName), 60000)
                ' The viewer's window is titled exactly "Error". Killing the first matching window
                ' closes it, so the test leaves no window open.
                Dim Window As String = Ui.WaitFor(Function() Windows("^Error$"), 30000)
                Diagnostics.Process.Start("xdotool", "windowkill " & Window.Split(vbLf(0))(0)).WaitForExit()
            Finally
                ' PATH is restored and both registry keys that assoc and ftype wrote are removed.
                ' The argument False means a key that is already missing does not throw.
                System.Environment.SetEnvironmentVariable("PATH", OldPath)
                Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(".nzex", False)
                Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree("ValreRa.NetzFrame.Syztem.Error.Report", False)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Shell_ReportsWhatItCannotRun()
        Dim OldPath As String = System.Environment.GetEnvironmentVariable("PATH")
        Try
            System.Environment.SetEnvironmentVariable("PATH", CmdFolder & ":" & OldPath)
            ' In the caller's folder, as the AlbeMex service's HostManager runs its command.
            Dim Shell As New Process(ValreRa.NetzFrame.Assembly.Local.Location)
            Dim Raised As String = Nothing
            ' Only the text of the last message raised is kept.
            AddHandler Shell.ExceptionMessage, Sub(Message, Kind) Raised = Message
            ' The stub shell has no iisreset command. Its "not recognized" text comes back through
            ' ExceptionMessage, which the next line checks.
            Shell.Run("iisreset")
            Assert.StartsWith("'iisreset' is not recognized as an internal or external command,", Raised)
        Finally
            System.Environment.SetEnvironmentVariable("PATH", OldPath)
        End Try
    End Sub

#End Region

#Region " The Fusion installer loads the folder into the GAC and copies its files; Unload takes them out "

    <Fact>
    Public Sub FusionInstaller_LoadsAndUnloads()
        Dim Bin As String = ValreRa.NetzFrame.Assembly.Local.Location.Replace("\", "/")
        ' windir points at a temp folder, so the GAC_MSIL cache that the installer writes lands
        ' there and can be deleted whole at the end.
        Dim Windir As String = Path.Combine(Path.GetTempPath(), "ValreRa.Tests.windir")
        Dim OldDir As String = Directory.GetCurrentDirectory()
        Dim Cache As String = Path.Combine(Windir, "assembly/GAC_MSIL")
        Dim Loaded As Boolean, Unloaded As Boolean
        Using Gac As New GacRoot
            Try
                System.Environment.SetEnvironmentVariable("windir", Windir)
                ' The installer loads the current folder, so it is set to the test build output,
                ' where the framework assemblies and the listed files sit.
                Directory.SetCurrentDirectory(Bin)
                Ui.RunProgram(AddressOf ValreRa.NetzFrame.Fusion.Desk.Form.Main,
                    Sub()
                        Dim Fusion As Form = Ui.WaitForForm(GetType(ValreRa.NetzFrame.Fusion.Desk.Form))
                        Dim Action As Button = Ui.Find(Of Button)(Fusion)
                        ' A run that left the assemblies loaded shows "&Unload". One click returns
                        ' the installer to the Load state, so the test always starts from there.
                        If Action.Text = "&Unload" Then Action.PerformClick()
                        Assert.Equal("&Load", Action.Text)
                        Action.PerformClick()
                        ' Loaded requires exactly one Syztem.dll anywhere under its cache folder,
                        ' no cache folder for the installer's own assembly, and all five listed
                        ' files copied to GacRoot.Folder. The name is simply appended because
                        ' Folder ends with "/".
                        Loaded = Directory.GetFiles(Path.Combine(Cache, "ValreRa.NetzFrame.Syztem"), "ValreRa.NetzFrame.Syztem.dll", SearchOption.AllDirectories).Length = 1 AndAlso
                            Not Directory.Exists(Path.Combine(Cache, "ValreRa.NetzFrame.Fusion.Desk")) AndAlso
                            New String() {"caspol.exe", "WebBrowser.Background.gif", "WebBrowser.Error.gif", "ValreRa.NetzFrame.Data.base.ini", "ValreRa.NetzFrame.Registration.ini"}.All(Function(f) File.Exists(GacRoot.Folder & f))
                        Assert.Equal("&Unload", Action.Text)
                        Action.PerformClick()
                        ' Unloaded requires the Syztem cache folder, caspol.exe and
                        ' WebBrowser.Error.gif to be gone, while Registration.ini stays.
                        Unloaded = Not Directory.Exists(Path.Combine(Cache, "ValreRa.NetzFrame.Syztem")) AndAlso Not File.Exists(GacRoot.Folder & "caspol.exe") AndAlso
                            Not File.Exists(GacRoot.Folder & "WebBrowser.Error.gif") AndAlso File.Exists(GacRoot.Folder & "ValreRa.NetzFrame.Registration.ini")
                    End Sub)
            Finally
                Directory.SetCurrentDirectory(OldDir)
                ' Setting the variable to Nothing removes it from this process.
                System.Environment.SetEnvironmentVariable("windir", Nothing)
                If Directory.Exists(Windir) Then Directory.Delete(Windir, True)
                ' DeleteSetting removes the section that Visual Basic's settings store keeps under
                ' the installer's name, so state from this run does not reach the next one.
                DeleteSetting("ValreRa.NetzFrame.Fusion.Desk")
            End Try
        End Using
        ' The flags are computed while the files exist and asserted only after the Finally block
        ' and GacRoot have cleaned up.
        Assert.True(Loaded)
        Assert.True(Unloaded)
    End Sub

#End Region

#Region " WebzDesk loads the desk that a .wdzk names; the licence check stays in force "

    ''' <summary>A desk whose licence key is not its assembly's.</summary>
    Public Class KeyedDesk : Inherits ValreRa.NetzFrame.Desk.SDIForm
        Public Sub New()
            MyBase.New(ValreRa.NetzFrame.Assembly.Local.Location)
            ' The key is encrypted from a fixed text rather than from anything of this assembly.
            ' The Netz test expects this desk not to load.
            DeveloperInfo = New WebzDesk.DeveloperInfo With {.LicenseKey = ValreRa.NetzFrame.Security.Encryption.AlgorithmForText.Encrypt("0000000000000000")}
        End Sub
    End Class

    <Fact>
    Public Sub WebzDesk_DownloadsTheDeskItNamesAndItsLicenceCheckRefusesIt()
        ' DeskServer serves the build folder of the sample desk. WebzDesk reaches it through the
        ' http_proxy that Start sets from Server.Address.
        Using Gac As New GacRoot, Server As New DeskServer(Path.GetDirectoryName(Program("046_ValreRaAlbeMexDeveloperSamplesDe", "ValreRa.AlbeMex.Developer.Samples.Desk.dll")))
            ' caspol.exe was not in the GAC folder before, so GacRoot deletes it when disposed.
            File.Copy(ValreRa.NetzFrame.Assembly.Local.Location & "caspol.exe", GacRoot.Folder & "caspol.exe")
            Dim Desk As String = Path.Combine(Path.GetDirectoryName(Program("030_ValreRaNetzFrameWebzDesk", "x")), "samples.wdzk")
            File.WriteAllText(Desk, "[Assembly]" & vbCrLf & "Type=ValreRa.AlbeMex.Developer.Samples.Desk.Form" & vbCrLf & "DomainHost=www.devsamples.example" & vbCrLf & "Name=ValreRa.AlbeMex.Developer.Samples.Desk.dll" & vbCrLf & "Interface=3" & vbCrLf)
            ' The relative "samples.wdzk" resolves because Start runs WebzDesk from its own
            ' folder, where the file was just written.
            Using P As Diagnostics.Process = Start(Program("030_ValreRaNetzFrameWebzDesk", "ValreRa.NetzFrame.WebzDesk.exe"), "samples.wdzk", Server.Address)
                Try
                    ' The desk has no licence key: WebzDesk says so instead of running it.
                    Dim Window As String = Ui.WaitFor(Function() Windows("^WebzDesk Error$"), 60000)
                    Diagnostics.Process.Start("xdotool", "windowkill " & Window.Split(vbLf(0))(0)).WaitForExit()
                Finally
                    If Not P.HasExited Then P.Kill()
                    File.Delete(Desk)
                End Try
            End Using
            ' Single fails on zero requests or on more than one, so exactly one download of the
            ' named dll is required.
            Assert.Equal("http://www.devsamples.example/ValreRa.AlbeMex.Developer.Samples.Desk.dll", Server.Requests.Single())
        End Using
    End Sub

    <Fact>
    Public Sub Netz_LoadsOnlyADeskWhoseLicenceKeyIsItsOwn()
        ' The server's folder holds both the sample dll and ValreRa.Tests.VB.dll, so each desk's
        ' assembly can be fetched.
        Using Gac As New GacRoot, Server As New DeskServer(ValreRa.NetzFrame.Assembly.Local.Location)
            File.Copy(ValreRa.NetzFrame.Assembly.Local.Location & "caspol.exe", GacRoot.Folder & "caspol.exe")
            Dim Messages As New List(Of String)
            Dim Loaded As New List(Of Object)
            Ui.Run(Sub()
                       ' Each entry is "type|assembly file name", split into the arguments of
                       ' Open.
                       For Each DeskType As String In {"ValreRa.AlbeMex.Developer.Samples.Desk.Form|ValreRa.AlbeMex.Developer.Samples.Desk.dll", GetType(KeyedDesk).FullName & "|ValreRa.Tests.VB.dll"}
                           Dim App As New ValreRa.NetzFrame.Netz.App
                           AddHandler App.ExceptionMessage, Sub(Message, Kind) Messages.Add(Kind.ToString & ": " & Message)
                           App.Open(DeskType.Split("|"c)(0), "desks.example", DeskType.Split("|"c)(1))
                           ' Load is reached through the aSDIForm view of App. Both desks must
                           ' give Nothing, and only one message in total is allowed across the two
                           ' loads.
                           Loaded.Add(CType(App, ValreRa.NetzFrame.Netz.aSDIForm).Load())
                       Next
                   End Sub)
            Assert.Equal(New Object() {Nothing, Nothing}, Loaded.ToArray())
            ' The message says "license key not included", which fits the sample desk that the
            ' WebzDesk test finds has no key. KeyedDesk, whose key is present but not its own,
            ' must be refused without any message.
            Assert.Equal(New String() {"ReviewRequired: Form license key not included."}, Messages.ToArray())
            ' One request for each desk shows that both assemblies were fetched before they were
            ' refused.
            Assert.Equal(2, Server.Requests.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DeveloperSamples_BrowserGoesToTheSamplesPage()
        ' Every address gets the same page. The desk runs in this process, so its browser goes
        ' through the default proxy that PageServer sets.
        Using Server As New PageServer("<html><head><title>Developer samples</title></head><body><p>Sample 1: a query.</p></body></html>")
            Dim strShown As String = Nothing
            Ui.Run(Sub()
                       Dim Samples As New ValreRa.AlbeMex.Developer.Samples.Desk.Form
                       Ui.ShowAndActivate(Samples)
                       ' Shown reads the RichTextBox inside the form's AxWebBrowser. Waiting for
                       ' the page text makes sure the request has been answered.
                       Ui.WaitFor(Function() Ui.Shown(Samples).Contains("Sample 1"))
                       strShown = Ui.Shown(Samples)
                       Samples.Close()
                   End Sub)
            Assert.Contains("Developer samples", strShown)
            ' Only the samples page is asked for, once, at this address.
            Assert.Equal("http://www.devsamples.example/Developer_samples.htm", Server.Requests.Single())
        End Using
    End Sub

#End Region

#Region " The WebzDesk resource-file editor writes the file that WebzDesk reads "

    <Fact>
    Public Sub WebzDeskFileEditor_SavesTheDeskFile()
        Dim Desk As String = Path.Combine(Path.GetTempPath(), "ValreRa.Tests.editor.wdzk")
        ' The old file holds only a Type, which the editor is expected to show in its first box.
        File.WriteAllText(Desk, "[Assembly]" & vbCrLf & "Type=Old.Type" & vbCrLf)
        Dim Refused, MovedOn As Boolean, Unhandled As String = ""
        Ui.Run(Sub()
                   Dim Editor As New ValreRa.NetzFrame.FilezWriter.Desk.WebzDeskFileForm(ValreRa.NetzFrame.Assembly.Local.Location, Desk)
                   Ui.ShowAndActivate(Editor)
                   ' The three boxes are private fields named _BoxedTextBox1 to 3, read through
                   ' reflection. The final assertion shows they hold Type, DomainHost and Name.
                   Dim Boxes As ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox() = {1, 2, 3}.Select(Function(i) CType(Editor.GetType().GetField("_BoxedTextBox" & i, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Editor), ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox)).ToArray()
                   Assert.Equal("Old.Type", Boxes(0).Text)
                   Boxes(0).Text = "ValreRa.AlbeMex.Developer.Samples.Desk.Form"
                   Boxes(1).Text = "www.devsamples.example"
                   Boxes(2).Text = "ValreRa.AlbeMex.Developer.Samples.Desk.dll"
                   ' Tab on Interface before a value is refused; after one it moves on to Test, then to OK.
                   AddHandler Application.ThreadException, Sub(s, e) Unhandled &= e.Exception.Message
                   ' The inner ComboBox of the only BoxedComboBox is the Interface edit.
                   Dim Edit As ComboBox = Ui.Find(Of ComboBox)(Ui.Find(Of ValreRa.NetzFrame.Desk.Controls4.BoxedComboBox)(Editor))
                   Edit.Focus() : Application.DoEvents()
                   ' The arguments mean forward, tab stops only, nested controls and wrap around,
                   ' as the Tab key moves. Focus staying on the empty edit is the refusal.
                   Editor.SelectNextControl(Edit, True, True, True, True) : Application.DoEvents()
                   Refused = Edit.Focused
                   ' The text typed here ends up in the file as the Interface value read back at
                   ' the end.
                   Edit.Text = "SDIForm"
                   Editor.SelectNextControl(Edit, True, True, True, True) : Application.DoEvents()
                   ' This second move starts from the control that is active after the first move
                   ' and must land inside the OCAButtons.
                   Editor.SelectNextControl(Editor.ActiveControl, True, True, True, True) : Application.DoEvents()
                   MovedOn = Ui.Find(Of ValreRa.NetzFrame.Desk.Controls1.OCAButtons)(Editor).ContainsFocus
                   ' OK saves the file before the window closes.
                   Ui.Find(Of Button)(Editor, Function(b) b.Text = "&OK").PerformClick()
               End Sub)
        Assert.True(Refused)
        Assert.Equal("", Unhandled)
        Assert.True(MovedOn)
        ' The file is read back through WebzDeskInitZFile in Read mode and compared as one
        ' "|"-joined string.
        Dim Config As ValreRa.NetzFrame.Data.HardDrive.WebzDeskConfig = New ValreRa.NetzFrame.Data.HardDrive.WebzDeskInitZFile(Desk)
        Config.Open(ValreRa.NetzFrame.Data.HardDrive.FileOpenMode.Read)
        Assert.Equal("ValreRa.AlbeMex.Developer.Samples.Desk.Form|www.devsamples.example|ValreRa.AlbeMex.Developer.Samples.Desk.dll|3", String.Join("|", Config.Type, Config.DomainHost, Config.Name, Config.Interface))
    End Sub

#End Region

#Region " The security file editor keeps the private key for the file that it saved with it "

    ''' <summary>A desk that opens the editors in its window, as the desks built on 061 do.</summary>
    Private Class EditorHost : Inherits ValreRa.NetzFrame.Desk.DocStateMDIParent
        Public Sub New()
            MyBase.New(ValreRa.NetzFrame.Assembly.Local.Location)
        End Sub
        Public Function Open(ByVal Secret As String) As Form
            ' Each editor gets the path of the file it edits.
            Dim Editor As New ValreRa.LanraTra.FilezWriter.Desk.SecurityFileForm(ValreRa.NetzFrame.Assembly.Local.Location, Secret)
            ' The second argument is OpenOnce, as the Frame test shows. False makes every call
            ' open a new editor, even for a file already open.
            ShowChildForm(Editor, False)
            ' WaitFor pumps messages until the editor is visible, so the caller gets a form whose
            ' controls are ready.
            Return Ui.WaitFor(Function() If(Editor.Visible, Editor, Nothing))
        End Function
    End Class

    <Fact>
    Public Sub SecurityFileEditor_ReopensAFileSavedWithAPrivateKey()
        Dim Secret As String = Path.Combine(Path.GetTempPath(), "ValreRa.Tests.secret.dszf")
        Dim Other As String = Path.Combine(Path.GetTempPath(), "ValreRa.Tests.other.dszf")
        ' Both files are deleted first, so the first editor starts with no file at all.
        File.Delete(Secret) : File.Delete(Other)
        ' A key of its own each run: the state that an earlier run saved holds another.
        Dim Key As String = Guid.NewGuid().ToString("N")
        Dim Reopened As String = Nothing, Saved As String = Nothing, Asked As Boolean = True, Cipher As String = Nothing
        Ui.Run(Sub()
                   Dim Host As New EditorHost
                   Ui.ShowAndActivate(Host)
                   ' The key and the text go into the first editor. Apply saves the file encrypted
                   ' with that key.
                   Dim Editor As Form = Host.Open(Secret)
                   Ui.Find(Of ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox)(Editor).Text = Key
                   Ui.Find(Of RichTextBox)(Editor).Text = "Meet at six."
                   Ui.Find(Of Button)(Editor, Function(b) b.Text = "&Apply").PerformClick()
                   ' Disposing the host closes the editor, and the next host opens the file fresh.
                   Host.Dispose()
                   Host = New EditorHost
                   Ui.ShowAndActivate(Host)
                   ' The key comes from the saved state. The text shows in the reopened editor
                   ' only if that key opens the file.
                   Dim Untouched As Form = Host.Open(Secret)
                   Reopened = Ui.Find(Of RichTextBox)(Untouched).Text
                   ' Closed unchanged, it asks nothing: loading the file with its key is no change.
                   Untouched.Close() : Application.DoEvents()
                   ' Asked is True if the editor did not close or if any SaveChangesForm appeared.
                   Asked = Not Untouched.IsDisposed OrElse Host.MdiChildren.OfType(Of ValreRa.NetzFrame.Desk.SaveChangesForm).Any()
                   ' Another file's key box leaves a wrong key in the state; the right key typed in, Yes keeps the message.
                   Ui.Find(Of ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox)(Host.Open(Other)).Text = "wrong"
                   ' After Other's box left "wrong" in the state, opening Secret gets that wrong
                   ' key.
                   Dim Wrong As Form = Host.Open(Secret)
                   ' Typing the right key into the box counts as a change, so closing brings up
                   ' the save prompt.
                   Ui.Find(Of ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox)(Wrong).Text = Key
                   Wrong.Close()
                   ' Yes saves the editor's content under the typed key, which the next host reads
                   ' back.
                   Ui.Find(Of Button)(Ui.WaitFor(Function() Host.MdiChildren.OfType(Of ValreRa.NetzFrame.Desk.SaveChangesForm).FirstOrDefault(Function(f) f.Visible)), Function(b) b.Text = "&Yes").PerformClick()
                   Host.Dispose()
                   Host = New EditorHost
                   Ui.ShowAndActivate(Host)
                   ' The reopened text must still be the message, so the saved key and the file
                   ' match.
                   Dim Last As Form = Host.Open(Secret)
                   Saved = Ui.Find(Of RichTextBox)(Last).Text
                   ' A key too short to encrypt with leaves the saved message as it was.
                   Cipher = File.ReadAllLines(Secret).Single(Function(l) l.StartsWith("1="))
                   ' The key "abc" is too short to encrypt with. Apply must leave both the cipher
                   ' line and the flag PrivateKey=True in the file unchanged.
                   Ui.Find(Of ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox)(Last).Text = "abc"
                   Ui.Find(Of RichTextBox)(Last).Text = "Lost."
                   Ui.Find(Of Button)(Last, Function(b) b.Text = "&Apply").PerformClick()
                   Host.Dispose()
               End Sub)
        Assert.Equal("Meet at six.", Reopened)
        Assert.False(Asked)
        Assert.Equal("Meet at six.", Saved)
        ' The file was saved with a private key, and the failed Apply did not clear that flag.
        Assert.Contains("PrivateKey=True", File.ReadAllText(Secret))
        ' The cipher line taken before the failed Apply is still one of the file's lines.
        Assert.Contains(Cipher, File.ReadAllLines(Secret))
    End Sub

#End Region

End Class

''' <summary>
''' A web proxy on loopback that serves the files of a folder by name, as the hosts that WebzDesk
''' loads desks from.
''' </summary>
Friend Class DeskServer
    Inherits PageServer

    Public Sub New(ByVal Folder As String)
        MyBase.New(Function(Url)
                       ' Only the last path segment is used. For example,
                       ' .../ValreRa.AlbeMex.Developer.Samples.Desk.dll maps to that name in
                       ' Folder, whatever the host is.
                       Dim FileName As String = Path.Combine(Folder, Url.Substring(Url.LastIndexOf("/"c) + 1))
                       ' A missing file gives Nothing, which PageServer answers with a 404.
                       Return If(File.Exists(FileName), File.ReadAllBytes(FileName), Nothing)
                   End Function)
    End Sub

End Class

''' <summary>
''' The GAC root (/windows/assembly/) that Syztem.Environment finds, made when missing and taken
''' away again with what the test put there.
''' </summary>
Friend Class GacRoot
    Implements IDisposable

    ''' <summary>
    ''' The trailing slash lets tests build paths by plain concatenation, such as GacRoot.Folder
    ''' &amp; "caspol.exe".
    ''' </summary>
    Public Const Folder As String = "/windows/assembly/"
    ''' <summary>
    ''' Field initializers run before the body of New, so this records whether the folder existed
    ''' before the constructor creates it.
    ''' </summary>
    Private ReadOnly mbooMade As Boolean = Not Directory.Exists(Folder)
    Private ReadOnly marrBefore As String()

    Public Sub New()
        Directory.CreateDirectory(Folder)
        ' This snapshot of the folder's top-level entries decides what Dispose removes when the
        ' folder already existed.
        marrBefore = Directory.GetFileSystemEntries(Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If mbooMade Then
            ' When this object created the folder, the whole /windows tree is deleted.
            Directory.Delete("/windows", True)
        Else
            ' Only top-level entries added since the snapshot are removed. Files added inside a
            ' folder that already existed stay.
            For Each Entry As String In Directory.GetFileSystemEntries(Folder).Except(marrBefore)
                If Directory.Exists(Entry) Then Directory.Delete(Entry, True) Else File.Delete(Entry)
            Next
        End If
    End Sub

End Class
