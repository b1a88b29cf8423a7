Imports System.Data
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.IO
Imports System.Net
Imports ValreRa.NetzFrame.Data.base.Objects
Imports ValreRa.NetzFrame.Data.HardDrive.FileOpenMode
Imports ValreRa.NetzFrame.Registration
Imports ValreRa.NetzFrame.Security.Encryption
Imports ValreRa.AlbeMex.Admin.Interface
Imports ValreRa.AlbeMex.User.Client

''' <summary>
''' The AlbeMex service installed in a folder of its own (the test's build output with a settings
''' file binding it to loopback, a WWD key for the MariaDB of the database tests and the channel key file),
''' the registration and connection files in the GAC root as 024 puts them there, run by
''' mono-service and stopped with SIGTERM. The service connects to its own machine name, which Mono
''' resolves to the machine's network address: these tests run only in a network namespace of
''' their own, where that name is loopback (tests/run).
''' </summary>
Public Class AlbeMexService
    Implements IDisposable

    Public Const Key As String = "ValreRaTests"
    Public Const HTTPPort As Short = 8787
    ''' <summary>
    ''' The service's HTTP channel port. Every test that opens a client channel passes it to
    ''' OpenHTTPChannel and to Configure, and the port-clash test holds it with its own listener.
    ''' </summary>
    Public ReadOnly Location As String = Path.Combine(Path.GetTempPath(), "ValreRa.Tests.AlbeMex." & Guid.NewGuid.ToString("N")) & "/"
    Private Const mcstrGAC As String = "/windows/assembly/"
    ''' <summary>
    ''' This is the folder where Mono's registry emulation keeps the current user's program settings
    ''' for albemex. The constructor moves it aside and Dispose restores it, so a trial mark written
    ''' by one test does not reach the next.
    ''' </summary>
    Private Shared ReadOnly mstrRegistry As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "/.mono/registry/CurrentUser/software/vb and vba program settings/albemex"
    ''' <summary>
    ''' These are the GAC ini files that existed before the test, keyed by file name and holding
    ''' their bytes. Dispose writes these back; a name missing from this map means the file did not
    ''' exist and is deleted again.
    ''' </summary>
    Private ReadOnly mcolBefore As New Dictionary(Of String, Byte())
    Private mbooMadeGAC As Boolean
    Private mobjService As Diagnostics.Process

    Public Sub New(Optional ByVal TrialHoursElapsed As Integer = 0, Optional ByVal Enabled As Boolean = True)
        ' The constructor refuses to run unless every address of the machine name is loopback. An
        ' empty address list passes the loop unchecked.
        For Each lobjAddress As IPAddress In Dns.GetHostAddresses(System.Environment.MachineName)
            If Not IPAddress.IsLoopback(lobjAddress) Then Throw New InvalidOperationException("Run in a network namespace where the machine name is loopback (tests/run).")
        Next
        ' The key file that the service manager makes, at both ends of the HTTP channel (one for
        ' the test run: a client channel keeps the key it was registered with).
        If Not File.Exists(ValreRa.NetzFrame.Assembly.Local.Location & "ValreRa.AlbeMex.128.dat") Then
            ' The key file is made only when absent, so every service of one test run and the
            ' client in the test process share the same key.
            Call New Symmetric.KeyFileGenerator().Create(AlgorithmType.TripleDES, 128, ValreRa.NetzFrame.Assembly.Local.Location & "ValreRa.AlbeMex.128.dat")
        End If
        Directory.CreateDirectory(Location)
        ' Every top-level file of the build output is copied without overwrite, which cannot clash
        ' because Location is a new GUID-named folder. Subfolders are not copied.
        For Each lstrFile As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(lstrFile, Location & Path.GetFileName(lstrFile))
        Next
        ' The copied state file is removed so that the State made on Location is not built on the
        ' build output's copy.
        File.Delete(Location & "ValreRa.NetzFrame.Data.HardDrive.State.ini")
        Dim lobjState As New ValreRa.NetzFrame.Data.HardDrive.State(Location)
        lobjState.Str("ServerChannelConfig", "BindToIP") = "127.0.0.1"
        ' The key Key is listed among the active WWD connections with the value "*". Settings then
        ' writes the matching Key.wwd.ini file.
        lobjState.Str("ActiveWWDConnections", Key) = "*"
        lobjState.WriteToDisk()
        Settings(Enabled)

        ' Dispose deletes the GAC tree only when this constructor had to create it.
        mbooMadeGAC = Not Directory.Exists(mcstrGAC)
        Directory.CreateDirectory(mcstrGAC)
        For Each lstrFile As String In New String() {"ValreRa.NetzFrame.Registration.ini", "ValreRa.NetzFrame.Data.base.ini"}
            If File.Exists(mcstrGAC & lstrFile) Then mcolBefore(lstrFile) = File.ReadAllBytes(mcstrGAC & lstrFile)
            ' The ini files taken from Location overwrite any in the GAC root, after their old
            ' bytes have been kept in mcolBefore.
            File.Copy(Location & lstrFile, mcstrGAC & lstrFile, True)
        Next
        ' The trial's expiry mark in the registry, kept aside for the time of the test.
        If Directory.Exists(mstrRegistry & ".before") Then
            If Directory.Exists(mstrRegistry) Then Directory.Delete(mstrRegistry, True)
        ElseIf Directory.Exists(mstrRegistry) Then
            Directory.Move(mstrRegistry, mstrRegistry & ".before")
        End If
        ' With the default of 0, no registrar is made and the registry stays empty. A positive
        ' value starts a trial and then sets its elapsed hours, in that order.
        If TrialHoursElapsed > 0 Then
            Dim lobjRegistrar As New Registrar(Location)
            lobjRegistrar.ProductName = "AlbeMex"
            lobjRegistrar.DeviceName = "Server"
            lobjRegistrar.Start(CShort(120), True)
            lobjRegistrar.TotalHoursElapsed = TrialHoursElapsed
        End If

        ' -l names the lock file that Stop and Dispose read the service's process id from, and -d
        ' makes Location the working folder. Settings and the state file are therefore read from
        ' the copy, not from the build output.
        Dim lobjStart As New Diagnostics.ProcessStartInfo("mono-service", "-l:" & Location & "service.lock -d:" & Location & " ValreRa.AlbeMex.Service.exe")
        lobjStart.UseShellExecute = False
        ' MONO_EVENTLOG_TYPE points Mono's local event log store at Location/EventLog, the folder
        ' the EventLog property reads.
        lobjStart.EnvironmentVariables("MONO_EVENTLOG_TYPE") = "local:" & Location & "EventLog"
        mobjService = Diagnostics.Process.Start(lobjStart)
        ' This waits only for the started mono-service process. The service is found later by the
        ' process id in service.lock.
        mobjService.WaitForExit()
        Dim ldatUntil As Date = Now.AddSeconds(30)
        ' The service is polled every 200 ms for up to 30 seconds until its log shows the
        ' administration channel. A timeout is not thrown here; the tests' assertions fail
        ' instead, most of them with EventLog as their message.
        While Not EventLog.Contains("Administration channel is running on port : 888") AndAlso Now < ldatUntil
            Threading.Thread.Sleep(200)
        End While
    End Sub

    ''' <summary>The WWD key's settings file, as the administrator desk writes it.</summary>
    Public Sub Settings(ByVal Enabled As Boolean)
        ' The file is Location & "ValreRa.AlbeMex.wwd.ini"-style, named Key & ".wwd.ini". The
        ' constructor writes it before the service starts, and the wrong-key test passes Enabled
        ' as False so the service finds the connection disabled.
        Dim lobjFile As ValreRa.NetzFrame.Data.HardDrive.IDbConnectConfig = New ValreRa.NetzFrame.Data.HardDrive.DbConnectInitZFile(Location & Key & ".wwd.ini")
        lobjFile.Open(OpenOrCreateAndOpen)
        lobjFile.Server = "127.0.0.1"
        lobjFile.Database = "valrera"
        lobjFile.UserName = "valrera"
        lobjFile.Password(True) = "valrera"
        lobjFile.Enabled = Enabled
        lobjFile.DatabaseProductDescription = "MySQL Server"
        lobjFile.WriteToDisk()
    End Sub

    ''' <summary>
    ''' The method tries a TCP connection to loopback and closes it at once. Any exception, such as
    ''' a refused connection, reads as not listening.
    ''' </summary>
    Public Shared Function Listening(ByVal Port As Integer) As Boolean
        Try
            Using lobjClient As New Sockets.TcpClient("127.0.0.1", Port)
                Return True
            End Using
        Catch
            Return False
        End Try
    End Function

    ''' <summary>The administrator's TCP proxy (014), as the admin desk opens it.</summary>
    Public Function Admin() As WWD_Administration
        ' Each call makes and opens a new proxy on port 888, so a test that calls Admin() several
        ' times uses a separate connection each time.
        Dim lobjAdmin As New ValreRa.AlbeMex.Server.Admin.Client.Proxy
        lobjAdmin.Configure("127.0.0.1", 888)
        lobjAdmin.Open()
        Return lobjAdmin
    End Function

    ''' <summary>The user's client proxy (005) on the HTTP channel.</summary>
    Public Function Client(ByVal Errors As List(Of String)) As Proxy
        Dim lobjClient As New Proxy
        ' All three client events feed the one list, so an empty list means the proxy reported no
        ' exception, error message or message.
        AddHandler lobjClient.Exception, Sub(Ex) Errors.Add(Ex.Message)
        AddHandler lobjClient.ExceptionMessage, Sub(Message, aType) Errors.Add(Message)
        AddHandler lobjClient.Message, Sub(What) Errors.Add(What)
        lobjClient.Configure("127.0.0.1", HTTPPort, ProtocolType.HTTP, False)
        lobjClient.Open()
        Return lobjClient
    End Function

    Public ReadOnly Property EventLog() As String
        Get
            ' The method joins the text of every *.log file under EventLog, in any subfolder, with
            ' line feeds. It gives an empty string while the folder does not exist yet, so
            ' Contains checks on it simply fail.
            Dim lcolEntries As New List(Of String)
            If Directory.Exists(Location & "EventLog") Then
                For Each lstrFile As String In Directory.GetFiles(Location & "EventLog", "*.log", SearchOption.AllDirectories)
                    lcolEntries.Add(File.ReadAllText(lstrFile))
                Next
            End If
            Return String.Join(vbLf, lcolEntries)
        End Get
    End Property

    ''' <summary>SIGTERM, as a service is stopped under mono-service; True once it is gone.</summary>
    Public Function [Stop]() As Boolean
        ' The process id is read from the lock file written through mono-service's -l option. This
        ' throws if the lock file is missing.
        Dim lstrPid As String = File.ReadAllText(Location & "service.lock").Trim
        ' Only the kill command itself is waited for; the service's exit is then watched through
        ' /proc.
        Call Diagnostics.Process.Start("kill", "-TERM " & lstrPid).WaitForExit()
        Dim ldatUntil As Date = Now.AddSeconds(30)
        ' The loop polls every 200 ms for up to 30 seconds while /proc/<pid> exists. The result is
        ' True only once that folder is gone.
        While Directory.Exists("/proc/" & lstrPid) AndAlso Now < ldatUntil
            Threading.Thread.Sleep(200)
        End While
        Return Not Directory.Exists("/proc/" & lstrPid)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The service is stopped only if its lock file names a live process, so a test that
        ' already called Stop does not signal again.
        If File.Exists(Location & "service.lock") AndAlso Directory.Exists("/proc/" & File.ReadAllText(Location & "service.lock").Trim) Then [Stop]()
        For Each lstrFile As String In New String() {"ValreRa.NetzFrame.Registration.ini", "ValreRa.NetzFrame.Data.base.ini"}
            If mcolBefore.ContainsKey(lstrFile) Then File.WriteAllBytes(mcstrGAC & lstrFile, mcolBefore(lstrFile)) Else File.Delete(mcstrGAC & lstrFile)
        Next
        If mbooMadeGAC Then Directory.Delete("/windows", True)
        ' The registry written during the test, such as a trial mark, is removed before the saved
        ' ".before" folder is moved back.
        If Directory.Exists(mstrRegistry) Then Directory.Delete(mstrRegistry, True)
        If Directory.Exists(mstrRegistry & ".before") Then Directory.Move(mstrRegistry & ".before", mstrRegistry)
        ' Removing Location also removes the event log, the lock file and the copied binaries.
        Directory.Delete(Location, True)
    End Sub

End Class

<Trait("Run", "NetworkNamespace")> Public Class AlbeMexServerTests

    <Fact> Public Sub ServiceListensOnItsAdministrationPortAndStops()
        Using lobjService As New AlbeMexService
            ' Each assertion message carries the event log, so a failed start shows what the
            ' service logged.
            Assert.True(AlbeMexService.Listening(888), lobjService.EventLog)
            Assert.True(lobjService.Admin().CanConnect)
            ' A channel port that another program holds fails to open, and so does the next try,
            ' until the port is free.
            Dim lobjTaken As New Sockets.TcpListener(IPAddress.Any, AlbeMexService.HTTPPort)
            ' The listener binds the HTTP port on every interface before the service tries it.
            lobjTaken.Start()
            Assert.False(lobjService.Admin().OpenHTTPChannel(AlbeMexService.HTTPPort).Succeeded)
            ' A second try must fail the same way, so the first failure must not leave the service
            ' thinking the channel is open.
            Assert.False(lobjService.Admin().OpenHTTPChannel(AlbeMexService.HTTPPort).Succeeded)
            lobjTaken.Stop()
            ' Once the listener is stopped, the same request succeeds and the port answers.
            Assert.True(lobjService.Admin().OpenHTTPChannel(AlbeMexService.HTTPPort).Succeeded)
            Assert.True(AlbeMexService.Listening(AlbeMexService.HTTPPort))
            Assert.True(lobjService.Stop())
            ' After SIGTERM the administration port is closed and the service logs its stop
            ' message.
            Assert.False(AlbeMexService.Listening(888))
            Assert.Contains("AlbeMex Server has stopped.", lobjService.EventLog)
        End Using
    End Sub

    <Fact> Public Sub ClientRunsAQueryAndAStoredProcedureThroughTheServer()
        Using lobjService As New AlbeMexService
            Dim lobjAdmin As WWD_Administration = lobjService.Admin()
            Dim lbmOpen = lobjAdmin.OpenHTTPChannel(AlbeMexService.HTTPPort)
            Assert.True(lbmOpen.Succeeded, lbmOpen.Message & lobjService.EventLog)
            Dim lcolErrors As New List(Of String)
            Dim lobjClient As Proxy = lobjService.Client(lcolErrors)
            Dim lobjQuery As QueryProxy = lobjClient
            lobjQuery.Execute("CREATE OR REPLACE TABLE Part (Id INT AUTO_INCREMENT PRIMARY KEY, Name VARCHAR(20))", AlbeMexService.Key)
            ' CREATE OR REPLACE gives a new table each run, so the three rows get ids 1 (bolt), 2
            ' (nut) and 3 (nut).
            lobjQuery.Execute("INSERT INTO Part (Name) VALUES ('bolt'), ('nut'), ('nut')", AlbeMexService.Key)
            ' Grouping by name in order gives bolt with N = 1 as row 0 and nut with N = 2 as row
            ' 1.
            Dim lobjRows As DataTable = lobjQuery.ExecuteForDataTable("SELECT Name, COUNT(*) AS N FROM Part GROUP BY Name ORDER BY Name", AlbeMexService.Key)
            Assert.True(lobjRows IsNot Nothing, String.Join("|", lcolErrors) & lobjService.EventLog)
            Assert.Equal("bolt", lobjRows.Rows(0)("Name"))
            Assert.Equal(2L, CLng(lobjRows.Rows(1)("N")))

            lobjQuery.Execute("CREATE OR REPLACE PROCEDURE PartsNamed(IN pName VARCHAR(20)) SELECT Id, Name FROM Part WHERE Name = pName ORDER BY Id", AlbeMexService.Key)
            ' The procedure is built as a MySQLStoredProcedure for its typed parameter and passed
            ' to the proxy as a StoredProcedure.
            Dim lobjProcedure As MySQLStoredProcedure = New StoredProcedure("PartsNamed")
            lobjProcedure.Parameters.Add("pName", "nut", OleDbType.VarChar, 20, ParameterDirection.Input)
            Dim lintOutputs As Integer
            ' This counts how often the client raises StoredProcedureOutputs, once for the good
            ' call and never for the wrong-key call checked at the assert below.
            AddHandler lobjClient.StoredProcedureOutputs, Sub(Outputs) lintOutputs += 1
            lobjRows = DirectCast(lobjClient, StoredProcedureProxy).ExecuteForDataTable(CType(lobjProcedure, StoredProcedure), AlbeMexService.Key)
            Assert.True(lobjRows IsNot Nothing, String.Join("|", lcolErrors) & lobjService.EventLog)
            ' The procedure selects the two "nut" rows ordered by Id, so the ids are 2 and 3.
            Assert.Equal(New Object() {2, 3}, lobjRows.Rows.Cast(Of DataRow).Select(Function(Row) CObj(CInt(Row("Id")))).ToArray)
            Assert.Empty(lcolErrors)
            ' A call with a wrong key hands back no outputs, not those of the call before.
            Assert.Null(DirectCast(lobjClient, StoredProcedureProxy).ExecuteForDataTable(CType(lobjProcedure, StoredProcedure), "NoSuchKey"))
            Assert.Equal(1, lintOutputs)
            ' A file of neither desk type is refused as such, and no OK follows.
            DirectCast(lobjClient, DataDeskFileProxy).Execute(New String() {"notes.txt"})
            ' The error list held nothing before this call, so the joined text is exactly the one
            ' refusal message and nothing else.
            Assert.Equal("DataDeskSprocOrQueryPathFileName error.", String.Join("|", lcolErrors))
            ' Connections sent in key (read-only) mode are refused and not taken.
            Dim lobjReadOnly As New ValreRa.AlbeMex.Connections.WWDConnections(lobjService.Location, New ValreRa.NetzFrame.Data.HardDrive.State(lobjService.Location)) With {.DataMode = ValreRa.AlbeMex.Connections.DataMode.WWDKey}
            Dim lobjOff As ValreRa.NetzFrame.Data.HardDrive.DBConnectConfig = New ValreRa.NetzFrame.Data.HardDrive.DbConnectInitZFile(lobjService.Location & AlbeMexService.Key & ".wwd.ini")
            lobjOff.Open(ValreRa.NetzFrame.Data.HardDrive.FileOpenMode.Read)
            ' Enabled is changed only in memory, with no WriteToDisk, so the service's own file
            ' keeps the connection enabled.
            lobjOff.Enabled = False
            lobjReadOnly.Add(AlbeMexService.Key, lobjOff, True)
            Assert.False(lobjAdmin.Update_WWDConnections(lobjReadOnly).Succeeded)
            ' The query still answers 42 after the refused update, which shows the service kept
            ' its enabled connection.
            Assert.Equal(42L, CLng(lobjQuery.ExecuteForScalarValue("SELECT 42", AlbeMexService.Key)))
        End Using
    End Sub

    ''' <summary>The SSL Stub as IIS hosts it: it answers once the service's code enables it.</summary>
    <Fact> Public Sub SSLStubAnswersOnlyWhileEnabled()
        Using lobjService As New AlbeMexService
            ' The stub is made in the test process while the service runs, and it is reached
            ' through the AlbeMex interface as a client would reach it.
            Dim lobjStub As New ValreRa.AlbeMex.Server.SSL.Stub
            Dim lobjServer As ValreRa.AlbeMex.Interface.AlbeMex = lobjStub
            ' Enable(0) fails, and a query through the stub then answers Nothing. The reason shows
            ' up in the administrator's messages read through a new admin proxy.
            Assert.False(lobjStub.Enable(0).Succeeded)
            Assert.Null(lobjServer.ExecuteForDataTable("SELECT 42", AlbeMexService.Key))
            Assert.Contains("This AlbeMex channel has not been opened by the Administrator.", lobjService.Admin().Messages.Messages.Cast(Of String))
            ' Enable(32766) succeeds, and the same query returns 42 in row 0, column 0.
            Assert.True(lobjStub.Enable(32766).Succeeded)
            Assert.Equal(42L, CLng(lobjServer.ExecuteForDataTable("SELECT 42", AlbeMexService.Key).Rows(0)(0)))
        End Using
    End Sub

    <Fact> Public Sub AWrongKeyIsLoggedAndADisabledConnectionAnswersNothing()
        ' The arguments start no trial and write the connection file with Enabled False.
        Using lobjService As New AlbeMexService(0, False)
            Dim lobjAdmin As WWD_Administration = lobjService.Admin()
            Assert.True(lobjAdmin.OpenHTTPChannel(AlbeMexService.HTTPPort).Succeeded)
            Dim lobjClient As Proxy = lobjService.Client(New List(Of String))
            Dim lobjQuery As QueryProxy = lobjClient

            ' The right key on a disabled connection neither connects nor answers, and it is not
            ' counted as a wrong key.
            Assert.False(lobjClient.CanConnect(AlbeMexService.Key))
            Assert.Null(lobjQuery.ExecuteForDataTable("SELECT 1", AlbeMexService.Key))
            Assert.Empty(lobjAdmin.WrongKeysSent)

            Assert.False(lobjClient.CanConnect("NoSuchKey"))
            Assert.Null(lobjQuery.ExecuteForDataTable("SELECT 1", "NoSuchKey"))
            ' An entry passes if it ends with the wrong-key text or equals the whole server log
            ' file's text.
            Assert.Contains(lobjAdmin.WrongKeysSent, Function(Entry) Entry.EndsWith("=Wrong Key Sent : NoSuchKey") OrElse Entry = File.ReadAllText(lobjService.Location & "ValreRa.AlbeMex.Server.log"))
            Assert.Contains("Wrong Key Sent : NoSuchKey", File.ReadAllText(lobjService.Location & "ValreRa.AlbeMex.Server.log"))
            ' Clearing empties the administrator's list. The server log file is not checked again
            ' here.
            Assert.True(lobjAdmin.ClearWrongKeysSent().Succeeded)
            Assert.Empty(lobjAdmin.WrongKeysSent)
        End Using
    End Sub

    <Fact> Public Sub AnExpiredTrialClosesTheClientChannel()
        ' The trial is started with 120 * 24 = 2880 hours already elapsed, and the test expects
        ' the registration status Expired.
        Using lobjService As New AlbeMexService(120 * 24)
            Dim lobjAdmin As WWD_Administration = lobjService.Admin()
            ' Opening succeeds and the port answers at first. After RegistrationInfo reports
            ' Expired, the channel reports closed, the port no longer answers and a new client
            ' cannot connect.
            Assert.True(lobjAdmin.OpenHTTPChannel(AlbeMexService.HTTPPort).Succeeded)
            Assert.True(AlbeMexService.Listening(AlbeMexService.HTTPPort))
            Assert.Equal(Status.Expired, lobjAdmin.RegistrationInfo.Status)
            Assert.False(lobjAdmin.HTTPChannelIsOpen)
            Assert.False(AlbeMexService.Listening(AlbeMexService.HTTPPort))
            Assert.False(lobjService.Client(New List(Of String)).CanConnect(AlbeMexService.Key))
        End Using
    End Sub

End Class

''' <summary>
''' The AlbeMex managers as programs, in windows under the X display: the service manager's EULA
''' gate, key file and bind address, and the SSL server manager's virtual directory, as far as this
''' machine (no IIS, no Windows paths) lets them go.
''' </summary>
Public Class AlbeMexManagerTests

    Private Shared ReadOnly mstrLocation As String = ValreRa.NetzFrame.Assembly.Local.Location

    Private Shared Sub Click(ByVal Button As Button)
        ' The protected OnClick is called through reflection, which raises Click without the
        ' CanSelect check that PerformClick makes on hidden or disabled buttons.
        GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Button, {EventArgs.Empty})
    End Sub

    <Fact> Public Sub ServiceManagerOpensManageAfterTheEulaMakesAKeyFileAndSavesTheBindAddress()
        ' The key file is deleted so that the EULA path has to make it, and the test later expects
        ' a file of 16 bytes.
        File.Delete(mstrLocation & "ValreRa.AlbeMex.128.dat")
        Dim lstrBindTo As String = Nothing, lbooBefore, lbooAfter As Boolean
        Ui.RunProgram(AddressOf ValreRa.AlbeMex.Server.Manager.ServiceManagerForm.Main,
            Sub()
                Dim lobjForm As Form = Ui.WaitForForm(GetType(ValreRa.AlbeMex.Server.Manager.ServiceManagerForm))
                ' The Manage tab must be disabled before the EULA box is checked and enabled
                ' after.
                Dim lobjManage As TabPage = Ui.Find(Of TabPage)(lobjForm, Function(Page) Page.Name = "TabPage2")
                lbooBefore = lobjManage.Enabled
                Ui.Find(Of CheckBox)(lobjForm, Function(Box) Box.Text = "I Agree to EULA").Checked = True
                lbooAfter = lobjManage.Enabled

                ' Create New Key File; its Save As dialog is cancelled.
                Dim lobjCancel As New Timer With {.Interval = 200}
                ' Every 200 ms the timer looks for any open form other than the manager, such as
                ' the Save As dialog. It stops itself and sets Cancel on that form, which closes a
                ' modal form in Windows Forms.
                AddHandler lobjCancel.Tick, Sub()
                                                For Each lobjOpen As Form In Application.OpenForms.Cast(Of Form).Where(Function(Open) Open IsNot lobjForm).ToArray
                                                    lobjCancel.Stop()
                                                    lobjOpen.DialogResult = DialogResult.Cancel
                                                Next
                                            End Sub
                lobjCancel.Start()
                Click(Ui.Find(Of Button)(lobjForm, Function(Button) Button.Text = "Create New Key File"))

                Dim lobjBindTo As ValreRa.NetzFrame.Desk.Controls1.IPsComboBox = Ui.Find(Of ValreRa.NetzFrame.Desk.Controls1.IPsComboBox)(lobjForm)
                ' An address that is not valid is entered and validated, and the saved BindToIP is
                ' read with "-1" as the default. It must not be the invalid text.
                lobjBindTo.Text = "not an address"
                lobjForm.ValidateChildren()
                lstrBindTo = New ValreRa.NetzFrame.Data.HardDrive.State(mstrLocation).Str("ServerChannelConfig", "BindToIP", "-1")
                ' A valid address is then validated, and after the program ends it must be the
                ' saved BindToIP.
                lobjBindTo.Text = "127.0.0.1"
                lobjForm.ValidateChildren()
            End Sub)
        Assert.False(lbooBefore)
        Assert.True(lbooAfter)
        Assert.Equal(16, File.ReadAllBytes(mstrLocation & "ValreRa.AlbeMex.128.dat").Length)
        Assert.NotEqual("not an address", lstrBindTo)
        Assert.Equal("127.0.0.1", New ValreRa.NetzFrame.Data.HardDrive.State(mstrLocation).Str("ServerChannelConfig", "BindToIP", "-1"))
    End Sub

    <Fact> Public Sub SSLServerManagerLeavesItsFilesInBinWhenTheVirtualDirectoryCannotBeMade()
        Dim lstrButton As String = Nothing
        Ui.RunProgram(AddressOf ValreRa.AlbeMex.Server.SSL.ServerManagerForm.Main,
            Sub()
                Dim lobjForm As Form = Ui.WaitForForm(GetType(ValreRa.AlbeMex.Server.SSL.ServerManagerForm))
                Dim lobjCreate As Button = Ui.Find(Of Button)(lobjForm, Function(Button) Button.Text = "Create Virtual Directory")
                ' No IIS is present here, so the click leaves the button reading "Create Failed".
                ' The web files must still be in the program's folder.
                Click(lobjCreate)
                lstrButton = lobjCreate.Text
            End Sub)
        Assert.Equal("Create Failed", lstrButton)
        For Each lstrFile As String In New String() {"default.htm", "web.config", "WebBrowser.Background.gif", "AlbeMexLogo.jpg"}
            Assert.True(File.Exists(mstrLocation & lstrFile), lstrFile)
        Next
    End Sub

End Class
