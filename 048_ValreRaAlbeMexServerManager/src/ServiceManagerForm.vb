' A Windows Forms utility that installs and removes a service with installutil, registers an OLE
' DB provider with regsvr32, and generates a symmetric key file that the user can save under
' another name. The form keeps a persisted State object: SetState loads the saved bind IP into the
' combo box, and WriteIPandMachineDomainName saves it back after installing, after validation and
' on closing. One shared Process object runs every external command. Its events, the key
' generator's events and the browser controls' events are all forwarded to the base form's
' RaiseMessage and RaiseException.
Imports Microsoft.Win32
Imports System.ComponentModel

Imports ValreRa.NetzFrame.Assembly
Imports ValreRa.NetzFrame.Assembly.Local
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Syztem.ExceptionHandler
Imports ValreRa.NetzFrame.Data
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Security.Encryption
Imports ValreRa.NetzFrame.Security.Encryption.Symmetric
Imports ValreRa.NetzFrame.Memory
Imports ValreRa.NetzFrame.Desk
Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Desk.Controls1
Imports ValreRa.NetzFrame.Desk.Controls2

Public NotInheritable Class ServiceManagerForm

#Region "My Variables"
    ''' <summary>
    ''' Persisted settings, read and written by section and key; "-1" is passed as the default and
    ''' treated as "not stored".
    ''' </summary>
    Private mobjState As ValreRa.NetzFrame.Data.HardDrive.State
    ''' <summary>
    ''' WithEvents, so assigning a new instance (as RemoveService does) moves the Process handlers
    ''' below to that instance.
    ''' </summary>
    Private WithEvents mobjProcess As ValreRa.NetzFrame.Syztem.Process
    Private WithEvents mobjKeyFileGen As Symmetric.KeyFileGenerator
#End Region

#Region "Main"
    ''' <summary>
    ''' Entry point; the STA apartment is required for the WinForms dialogs and web browser
    ''' controls.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        Application.Run(New ServiceManagerForm())
    End Sub
#End Region

#Region "My Constructor"
    Public Sub New()
        ' The base form gets the assembly location, which later becomes CallerAssemblyLocation and
        ' is used to locate the state and HTML files.
        MyBase.New(ValreRa.NetzFrame.Assembly.Local.Location)
        Try
            InitializeComponent()
            Me.DeviceName = "Service Manager"
            ' Instantiate Objects
            mobjState = New ValreRa.NetzFrame.Data.HardDrive.State(Me.CallerAssemblyLocation)
            ' Created after InitializeComponent; if an earlier step throws, these fields stay
            ' Nothing and the catch only reports it, so later handlers would fail on them.
            mobjKeyFileGen = New ValreRa.NetzFrame.Security.Encryption.Symmetric.KeyFileGenerator()
            mobjProcess = New ValreRa.NetzFrame.Syztem.Process()
        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "Load"
    ''' <summary>
    ''' Sets the form's starting UI state; the second tab stays disabled until CheckBox1 is ticked.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.TabPage2.Enabled = False
            Me.ToolTip1.SetToolTip(Label1, "Multiple AlbeMex Servers Can Be Installed (Only one supported in this version)")
            Me.ToolTip1.SetToolTip(Label2, "Set port to connect with AlbeMex Administrator")
            Me.ToolTip1.SetToolTip(Button5, "Register vfpoledb.dll to local machine.")
            Me.ToolTip1.SetToolTip(Button4, "Generate a new key file and copy to client.")
        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "Loaded"
    Private Sub ServiceManagerForm_Loaded() Handles MyBase.Loaded
        Try
            ' The file names are appended by plain concatenation, so CallerAssemblyLocation must
            ' already end with a path separator for these pages to resolve.
            WebBrowserWithControls1.WebBrowser.Navigate(Me.CallerAssemblyLocation + "ValreRa_Co_Software_EULA.htm")
            WebBrowserWithControls2.WebBrowser.Navigate(Me.CallerAssemblyLocation + "WWD_Server_Connection_Software_Required.htm")
        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "SetState"
    ''' <summary>
    ''' Loads the stored bind IP; with nothing stored, the combo box keeps its designer text, for
    ''' example the "Select IP" placeholder.
    ''' </summary>
    Private Sub ServiceManagerForm_SetState() Handles MyBase.SetState
        Try
            ' "-1" is the default passed in, so this comparison tells a stored address from a
            ' missing key.
            If mobjState.Str("ServerChannelConfig", "BindToIP", "-1") <> "-1" Then
                Me.IPsComboBox1.Text = mobjState.Str("ServerChannelConfig", "BindToIP", "-1")
            End If
        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "Button2"
    ''' <summary>
    ''' Install button: clears the status line, runs the installer, then saves the IP and domain
    ''' name.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            Me.RaiseMessage("", HorizontalAlignment.Center)
            InstallService()
            ' Still runs when InstallService fails, because InstallService catches its own
            ' exceptions and does not rethrow them.
            WriteIPandMachineDomainName()
        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "Button3"
    ''' <summary>
    ''' Remove button: clears the status line and uninstalls the service.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            Me.RaiseMessage("", HorizontalAlignment.Center)
            RemoveService()
        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "Button5"
    ''' <summary>
    ''' Registers the OLE DB provider DLL from a path built from the drive letter typed into
    ''' TextBox2.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Try
            Dim SystemDrive As String = Me.TextBox2.Text.Trim
            ' Rejects anything but one letter, such as "" or "C:" or "CD"; " c " passes once
            ' trimmed.
            If SystemDrive.Length <> 1 OrElse Not Char.IsLetter(SystemDrive, 0) Then
                Me.RaiseMessage("System drive must be a single letter.", HorizontalAlignment.Center)
                Exit Sub
            End If
            ' For input "D" the command becomes "regsvr32 D:\progra~1\...\vfpoledb.dll"; the path
            ' uses short names, so it contains no spaces that would need quoting.
            Dim FileName As String = "regsvr32 " + SystemDrive + ":\progra~1\common~1\system\oledb~1\vfpoledb.dll"
            mobjProcess.Run(FileName, False, ProcessWindowStyle.Normal)
        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "MenuItem2"
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Try
            Me.ShowHelp()
        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "IPsComboBox1"
    ''' <summary>
    ''' Cancelling the event keeps focus on the combo box, so the user cannot leave it until a
    ''' usable address is entered.
    ''' </summary>
    Private Sub IPsComboBox1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles IPsComboBox1.Validating
        Try
            Dim IP As String = CType(sender, IPsComboBox).Text.Trim
            ' The placeholder text counts as no selection.
            If IP = "Select IP" Then
                e.Cancel = True
                Me.RaiseMessage("IP selection required.", HorizontalAlignment.Center)
                Exit Sub
            End If
            Try
                Dim Address As System.Net.IPAddress = System.Net.IPAddress.Parse(IP)
                If Address IsNot Nothing Then
                    Me.RaiseMessage("OK", HorizontalAlignment.Center)
                End If
            Catch
                ' Any parse failure is reported as a format problem, whatever exception type was
                ' thrown.
                e.Cancel = True
                Me.RaiseMessage("IP format incorrect.", HorizontalAlignment.Center)
            End Try
        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs only after Validating has passed, so an address that failed to parse is never saved
    ''' here.
    ''' </summary>
    Private Sub IPsComboBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles IPsComboBox1.Validated
        Try
            WriteIPandMachineDomainName()
        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "Closing"
    ''' <summary>
    ''' Saves the settings on every close, whether or not anything changed.
    ''' </summary>
    Private Sub ServiceManagerForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            WriteIPandMachineDomainName()
        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "WriteIPandMachineDomainName"
    ''' <summary>
    ''' Persists the bind IP and the machine domain name, writing to disk only when at least one
    ''' value was set.
    ''' </summary>
    Private Sub WriteIPandMachineDomainName()
        Dim IsDirty As Boolean
        Try
            ' The placeholder is never saved, so a stored IP is not replaced by "Select IP".
            If IPsComboBox1.Text <> "Select IP" Then
                mobjState.Str("ServerChannelConfig", "BindToIP", "-1") = IPsComboBox1.Text
                IsDirty = True
            End If
            ' An empty domain name leaves the stored value untouched.
            Dim MachineDomainName As String = Me.MachineDomainName
            If MachineDomainName <> "" Then
                mobjState.Str("Server", "MachineDomainName", "-1", True) = MachineDomainName
                IsDirty = True
            End If
            ' With no IP chosen and an empty domain name, nothing is written to disk.
            If IsDirty = True Then
                mobjState.WriteToDisk()
            End If
        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "Methods"
#Region "Installs The Service"
    ''' <summary>
    ''' Runs installutil on the service executable, then chooses the follow-up by operating system
    ''' type.
    ''' </summary>
    Private Sub InstallService()
        Try
            ' The returned text is not used; failures arrive as exceptions or through the Process
            ' event handlers.
            Dim StartupText As String = mobjProcess.Run("installutil ValreRa.AlbeMex.Service.exe", False, ProcessWindowStyle.Normal)
            Me.Button2.Text = "OK"
            Dim Result As Boolean
            ' Win98, WinNT4 and Win2000 get manual instructions. Win200Server, Win2003Server,
            ' WinVista and every type not listed get the services console opened for them.
            Select Case MyBase.OSType
                Case ValreRa.NetzFrame.Syztem.OSType.Win200Server, ValreRa.NetzFrame.Syztem.OSType.Win2003Server, ValreRa.NetzFrame.Syztem.OSType.WinVista : Result = True
                Case ValreRa.NetzFrame.Syztem.OSType.Win98, ValreRa.NetzFrame.Syztem.OSType.WinNT4, ValreRa.NetzFrame.Syztem.OSType.Win2000 : Result = False
                Case Else : Result = True
            End Select

            ' Success here only means Run returned without throwing; installutil's own exit status
            ' is not checked.
            If Result = True Then
                Me.RaiseMessage("AlbeMex Service has been installed.", HorizontalAlignment.Center)
                mobjProcess.Run("services.msc /s", False, ProcessWindowStyle.Normal)
            Else
                Me.RaiseMessage("AlbeMex Service has been installed.", "Open Services on Control Panel and start AlbeMex.", HorizontalAlignment.Center)
            End If
        Catch ex As Exception
            ' Button text doubles as a status indicator: "OK" on success, "Install Failed" here.
            Me.Button2.Text = "Install Failed"
            Me.RaiseMessage("AlbeMex Service has failed to install.", HorizontalAlignment.Center)
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region
#Region "RemoveService Does"
    ''' <summary>
    ''' Uninstalls the service with installutil /u and shows the outcome on Button3 and the status
    ''' line.
    ''' </summary>
    Private Sub RemoveService()
        Try
            ' Replaces the shared Process instance; because the field is WithEvents, its Message
            ' and ExceptionMessage handlers carry over to the new one.
            mobjProcess = New ValreRa.NetzFrame.Syztem.Process()
            mobjProcess.Run("installutil /u ValreRa.AlbeMex.Service.exe", False, ProcessWindowStyle.Normal)
            Me.Button3.Text = "OK"
            Me.RaiseMessage("AlbeMex Service has been removed.", HorizontalAlignment.Center)
        Catch ex As Exception
            Me.Button3.Text = "Remove Failed"
            Me.RaiseMessage("AlbeMex Service has failed to be removed.", HorizontalAlignment.Center)
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region
#End Region

#Region "HideMultiInstance"
    ''' <summary>
    ''' Enables the second tab only while CheckBox1 is ticked, matching its disabled start in
    ''' Form_Load.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Try
            If CheckBox1.Checked Then
                Me.TabPage2.Enabled = True
            Else
                Me.TabPage2.Enabled = False
            End If
        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "Button4"
    ''' <summary>
    ''' Creates a new key file next to the assembly, then lets the user save a copy somewhere else.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Try
            Me.RaiseMessage("", HorizontalAlignment.Center)
            ' Uses the same fixed name every time, so each click replaces the key file from the
            ' previous run.
            Dim OutputFileName As String = ValreRa.NetzFrame.Assembly.Local.Location + "ValreRa.AlbeMex.128.dat"
            ' TripleDES with a size of 128; the key is written to OutputFileName before the save
            ' dialog opens.
            mobjKeyFileGen.Create(AlgorithmType.TripleDES, 128, OutputFileName)
            Dim mySaveDialog As New SaveFileDialog
            mySaveDialog.FileName = OutputFileName
            mySaveDialog.Filter = "AlbeMex Encryption (*.dat)|*.dat"
            ' Cancelling still leaves the new key file in the assembly folder.
            If mySaveDialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            mySaveDialog.CheckFileExists = True
            ' Compares full paths case-insensitively, so "C:\App\X.DAT" and "c:\app\x.dat" count
            ' as the same file and no copy is attempted onto itself.
            If Not String.Equals(IO.Path.GetFullPath(mySaveDialog.FileName), IO.Path.GetFullPath(OutputFileName), StringComparison.OrdinalIgnoreCase) Then
                If IO.File.Exists(mySaveDialog.FileName) Then
                    ' Deleted first because File.Copy without the overwrite flag throws if the
                    ' target exists.
                    IO.File.Delete(mySaveDialog.FileName)
                End If
                IO.File.Copy(OutputFileName, mySaveDialog.FileName)
            End If
            Me.RaiseMessage("OK", HorizontalAlignment.Center)
        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "Warnings"
    ''' <summary>
    ''' Receives the base form's warnings and takes no action on them.
    ''' </summary>
    Private Sub Warning_Handler(ByVal Message As String) Handles MyBase.Warning
        Try
        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "MyClass Events"
    'System.Process
    Private Sub mobjProcess_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjProcess.ExceptionMessage
        ' Process errors are raised to the base form and also shown on the status line with their
        ' type as a prefix, for example "NullReference Error : ...".
        MyBase.RaiseException(Message, ExceptionType)
        Me.RaiseMessage(ExceptionType.ToString + " Error : " + Message, HorizontalAlignment.Center)
    End Sub
    Private Sub mobjProcess_Message(ByVal What As String) Handles mobjProcess.Message
        Me.RaiseMessage(What, HorizontalAlignment.Center)
    End Sub
    'Key Generator
    Private Sub mobjKeyFileGen_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjKeyFileGen.ExceptionMessage
        ' Key generator errors are only raised, not shown on the status line as Process errors
        ' are.
        MyBase.RaiseException(Message, ExceptionType)
    End Sub
    Private Sub mobjKeyFileGen_Message(ByVal What As String) Handles mobjKeyFileGen.Message
        Me.RaiseMessage(What, HorizontalAlignment.Center)
    End Sub

    'User Control WebBrowser
    Private Sub WebBrowserWithControls1_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles WebBrowserWithControls1.ExceptionMessage
        ' Both browser controls forward their messages and errors to the form unchanged.
        Me.RaiseException(Message, ExceptionType)
    End Sub
    Private Sub WebBrowserWithControls1_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles WebBrowserWithControls1.ExceptionMessages
        Me.RaiseException(Messages)
    End Sub
    Private Sub WebBrowserWithControls1_ExceptionURL(ByVal ErrorPageURL As String) Handles WebBrowserWithControls1.ExceptionURL
        Me.RaiseException(ErrorPageURL)
    End Sub
    Private Sub WebBrowserWithControls1_Message(ByVal What As String) Handles WebBrowserWithControls1.Message
        Me.RaiseMessage(What, HorizontalAlignment.Center)
    End Sub

    Private Sub WebBrowserWithControls2_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles WebBrowserWithControls2.ExceptionMessage
        Me.RaiseException(Message, ExceptionType)
    End Sub
    Private Sub WebBrowserWithControls2_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles WebBrowserWithControls2.ExceptionMessages
        Me.RaiseException(Messages)
    End Sub
    Private Sub WebBrowserWithControls2_ExceptionURL(ByVal ErrorPageURL As String) Handles WebBrowserWithControls2.ExceptionURL
        Me.RaiseException(ErrorPageURL)
    End Sub
    Private Sub WebBrowserWithControls2_Message(ByVal What As String) Handles WebBrowserWithControls2.Message
        Me.RaiseMessage(What, HorizontalAlignment.Center)
    End Sub

    ''' <summary>
    ''' Passes the key generator's other exception events straight to the matching base form
    ''' overloads.
    ''' </summary>
    Private Sub mobjKeyFileGen_Exception(ByVal Ex As System.Exception) Handles mobjKeyFileGen.Exception
        Me.RaiseException(Ex)
    End Sub
    Private Sub mobjKeyFileGen_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjKeyFileGen.ExceptionMessages
        Me.RaiseException(ErrorMessages)
    End Sub
    Private Sub mobjKeyFileGen_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjKeyFileGen.ExceptionPage
        Me.RaiseException(ErrorPageURL)
    End Sub
    Private Sub mobjKeyFileGen_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjKeyFileGen.ExceptionReflection
        Me.RaiseException(Ex, BustedObjectToReflect)
    End Sub
    Private Sub mobjKeyFileGen_Message2(ByVal What As String, ByVal What2 As String) Handles mobjKeyFileGen.Message2
        Me.RaiseMessage(What, What2, HorizontalAlignment.Center)
    End Sub
    Private Sub mobjKeyFileGen_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjKeyFileGen.Message3
        Me.RaiseMessage(What, What2, What3, HorizontalAlignment.Center)
    End Sub
#End Region

#Region "Exceptions"
    ''' <summary>
    ''' Handles the base form's own exception events by calling RaiseException again with the extra
    ''' True argument.
    ''' </summary>
    Private Sub Frame_Exception(ByVal Ex As System.Exception) Handles MyBase.Exception
        MyBase.RaiseException(Ex, True)
    End Sub
    Private Sub Frame_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles MyBase.ExceptionMessage
        Me.RaiseException(Message, ExceptionType)
    End Sub
    ''' <summary>
    ''' Each string in the collection is raised separately, all tagged with
    ''' ExceptionType.NullReference whatever their cause.
    ''' </summary>
    Private Sub Frame_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles MyBase.ExceptionMessages
        For Each strItem As String In Messages
            MyBase.RaiseException(strItem, ExceptionType.NullReference, True)
        Next strItem
    End Sub
    Private Sub Frame_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles MyBase.ExceptionReflection
        MyBase.RaiseException(Ex, True)
    End Sub
    ''' <summary>
    ''' Hands the reset mode back to the base form's RaiseException overload.
    ''' </summary>
    Private Sub Frame_ExceptionReset(ByVal Mode As ErrorMessage) Handles MyBase.ExceptionReset
        Me.RaiseException(Mode)
    End Sub
    Private Sub Frame_ExceptionURL(ByVal ErrorPageURL As String) Handles MyBase.ExceptionURL
        Me.RaiseException(ErrorPageURL)
    End Sub
#End Region

End Class
