' Windows Forms tool that publishes the server's web files through an IIS virtual directory and
' then opens an IIS management console. On load it fills TextBox1 from stored settings and decides
' from the operating system type whether GroupBox2 is usable. Button1 runs CreateVirtualDirectory,
' which derives the parent of the install's bin folder, creates the "AlbeMex" web there, moves
' four web files up out of bin and records the outcome in the shared State object. Only on success
' does the click call ShowIISManager. Events from the helper objects and the base form are passed
' on to the form's RaiseException and RaiseMessage overloads.
Imports ValreRa.NetzFrame.Desk
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.IIS

Public Class ServerManagerForm : Inherits SDIForm

    ''' <summary>
    ''' Virtual-directory helper used by CreateVirtualDirectory; WithEvents lets the mobjVD_
    ''' handlers below relay its exceptions and messages.
    ''' </summary>
    Private WithEvents mobjVD As Virtual_Directory
    ''' <summary>
    ''' File helper for the existence checks, deletes and moves; WithEvents wires it to the
    ''' mobjFile_ handlers.
    ''' </summary>
    Private WithEvents mobjFile As ValreRa.NetzFrame.Data.HardDrive.File

#Region " Code "

#Region " Externals "
    ''' <summary>
    ''' Process helper that launches the management consoles in ShowIISManager; its events go to the
    ''' mobjProcess_ handlers.
    ''' </summary>
    Private WithEvents mobjProcess As ValreRa.NetzFrame.Syztem.Process
#End Region

#Region " Code "
    ''' <summary>
    ''' Settings store created in the constructor, read in the Load handler and written once a
    ''' virtual directory has been created.
    ''' </summary>
    Private mobjState As ValreRa.NetzFrame.Data.HardDrive.State


    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread, so Main carries STAThread.
    ''' </summary>
    <System.STAThread()> _
    Public Shared Sub Main()
        Application.Run(New ServerManagerForm)
    End Sub

    ''' <summary>
    ''' Controls are built first, then the helpers; all of them exist before Load fires, because
    ''' Load runs only when Application.Run shows the form. Any constructor failure is reported
    ''' through RaiseException rather than thrown to Main.
    ''' </summary>
    Public Sub New()
        MyBase.New(ValreRa.NetzFrame.Assembly.Local.Location)

        Try
            Me.InitializeComponent()

            Me.DeviceName = "SSL Server Manager"

            ' The store is tied to CallerAssemblyLocation, so settings are read from and written
            ' to the same place on every run from one install.
            Me.mobjState = New State(Me.CallerAssemblyLocation)

            Me.mobjVD = New Virtual_Directory
            Me.mobjProcess = New ValreRa.NetzFrame.Syztem.Process
            Me.mobjFile = New ValreRa.NetzFrame.Data.HardDrive.File
        Catch Ex As System.Exception
            Me.RaiseException(Ex)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the stored service host, with the machine name as the fallback, and then decides
    ''' whether the virtual-directory controls are available.
    ''' </summary>
    Private Sub ServerManagerForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Me.TextBox1.Text = Me.mobjState.Str("SSLServer", "WWDServiceHost", System.Environment.MachineName)

            ' First pass: the six listed Windows types get a tooltip and an enabled GroupBox2; any
            ' other type is disabled and gets a status message.
            Select Case Me.OSType
                Case OSType.Windows2000Advanced, OSType.Windows2000Professional, OSType.Windows2000Server, OSType.Windows2003Advanced, OSType.Windows2003Server, OSType.WindowsXP
                    Me.ToolTip1.SetToolTip(Button1, "Requires IIS 4 or better to be installed.")
                    Me.GroupBox2.Enabled = True
                Case Else
                    Me.GroupBox2.Enabled = False
                    Me.RaiseMessage("Requires IIS 4 or better to be installed.")
            End Select

            ' Second pass overrides the first, because SetButton sets Visible as well as Enabled.
            ' For example, Windows2003Server is enabled by the first pass and then hidden here,
            ' while an unlisted type is disabled above but enabled and shown by Case Else.
            Select Case Me.OSType
                Case OSType.Windows2000Advanced
                    Me.SetButton(False)
                Case OSType.Windows2000Professional
                    Me.SetButton(True)
                Case OSType.Windows2000Server
                    Me.SetButton(True)
                Case OSType.Windows2003Advanced
                    Me.SetButton(False)
                Case OSType.Windows2003Server
                    Me.SetButton(False)
                Case OSType.WindowsUnknown
                    Me.SetButton(False)
                Case OSType.WindowsXP
                    Me.SetButton(True)
                Case Else
                    Me.SetButton(True)
            End Select
        Catch Ex As System.Exception
            Me.RaiseException(Ex)
        End Try
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click

        Try
            Me.ShowHelp()
        Catch Ex As Exception
            Me.RaiseException(Ex)
        End Try

    End Sub

    ''' <summary>
    ''' Ties visibility to usability, so GroupBox2 is never shown while disabled.
    ''' </summary>
    Private Sub SetButton(ByVal IsOn As Boolean)
        Try
            Me.GroupBox2.Enabled = IsOn
            Me.GroupBox2.Visible = IsOn
        Catch Ex As System.Exception
            Me.RaiseException(Ex)
        End Try
    End Sub


    ''' <summary>
    ''' The status line is cleared and the question-mark icon is shown while creation runs. On
    ''' success Button1 is disabled so it cannot run twice. On failure it stays enabled, so the user
    ''' can try again.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Try
            Me.RaiseMessage("")
            Me.OK_NO_PictureBox1.QuestionMark()

            If Me.CreateVirtualDirectory Then
                Me.ShowIISManager()
                Me.Button1.Text = "OK"
                Me.RaiseMessage("Virtual directory for SSL has been created.")
                Me.OK_NO_PictureBox1.OK()
                Me.Button1.Enabled = False

            Else
                Me.Button1.Text = "Create Failed"
                Me.RaiseMessage("Virtual directory for SSL has failed to be created.")
                Me.OK_NO_PictureBox1.No()
            End If
        Catch Ex As Exception
            Me.RaiseException(Ex)
        End Try
    End Sub


    ''' <summary>
    ''' Looks for an IIS console on every fixed logical drive and opens it; if none is found,
    ''' Computer Management opens instead.
    ''' </summary>
    Private Sub ShowIISManager()

        Try
            Dim Done As Boolean

            ' GetLogicalDrives returns roots such as "C:\", so appending "windows\system32\..."
            ' gives a full path.
            Dim strDrives As String() = System.IO.Directory.GetLogicalDrives()
            Dim s As String

            For Each s In strDrives
                ' A:\ and B:\ are skipped so that floppy drives are never probed.
                If Not s.StartsWith("A:\") And Not s.StartsWith("B:\") Then

                    ' The inetsrv6 console is preferred over inetsrv on each drive. The loop does
                    ' not stop after a hit, so a console is started for every drive where one
                    ' exists.
                    If Me.mobjFile.Exists(s & "windows\system32\inetsrv6\iis6.msc") Then
                        Me.mobjProcess.Run(s & "windows\system32\inetsrv6\iis6.msc /s", , ProcessWindowStyle.Normal)
                        Done = True

                    ElseIf Me.mobjFile.Exists(s & "windows\system32\inetsrv\iis.msc") Then
                        Me.mobjProcess.Run(s & "windows\system32\inetsrv\iis.msc /s", , ProcessWindowStyle.Normal)
                        Done = True

                    End If
                End If
            Next s

            ' Done stays False only when no drive had either console.
            If Not Done Then
                Me.mobjProcess.Run("compmgmt.msc /s", False, ProcessWindowStyle.Normal)
            End If

        Catch Ex As Exception
            Me.RaiseException(Ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the web was created and the files were moved. Every failure,
    ''' including a missing bin folder, ends in False, which sends Button1_Click to its failure
    ''' branch.
    ''' </summary>
    Private Function CreateVirtualDirectory() As Boolean

        Try
            Dim Path As String = ValreRa.NetzFrame.Assembly.Local.Location
            Dim p As Integer
            Dim NewPath As String

            ' The path must end with "\bin\", since the trim below cuts the last four characters
            ' "bin\".
            If Not Path.EndsWith("\bin\") Then
                Throw New System.Exception("AlbeMex Server must be installed in a \bin directory.")
            End If

            ' Worked example: "C:\AlbeMex\bin\" has length 15, and Substring(0, 11) gives
            ' "C:\AlbeMex\", the folder one level above bin.
            p = Path.Length
            NewPath = Path.Substring(0, p - 4)

            ' The virtual directory named "AlbeMex" is rooted at the parent folder, not at bin, so
            ' the web files must be moved there for the web to serve them.
            If Me.mobjVD.CreateWeb("AlbeMex", NewPath) Then

                ' Old copies in the parent are deleted first, so that each Move below has a free
                ' target.
                If Me.mobjFile.Exists(NewPath & "default.htm") Then
                    Me.mobjFile.Delete(NewPath & "default.htm")
                End If
                If Me.mobjFile.Exists(NewPath & "web.config") Then
                    Me.mobjFile.Delete(NewPath & "web.config")
                End If
                If Me.mobjFile.Exists(NewPath & "WebBrowser.Background.gif") Then
                    Me.mobjFile.Delete(NewPath & "WebBrowser.Background.gif")
                End If
                If Me.mobjFile.Exists(NewPath & "AlbeMexLogo.jpg") Then
                    Me.mobjFile.Delete(NewPath & "AlbeMexLogo.jpg")
                End If

                ' The files leave bin, so all four must be present in bin for these moves to
                ' succeed.
                Me.mobjFile.Move(Path & "default.htm", NewPath & "default.htm")
                Me.mobjFile.Move(Path & "web.config", NewPath & "web.config")
                Me.mobjFile.Move(Path & "WebBrowser.Background.gif", NewPath & "WebBrowser.Background.gif")
                Me.mobjFile.Move(Path & "AlbeMexLogo.jpg", NewPath & "AlbeMexLogo.jpg")

                ' The flag is written only after CreateWeb and the moves have gone through, so it
                ' marks a completed setup.
                Me.mobjState.Bool("Administrator", "VirtualDirectoryHasBeenCreated", False) = True

                Return True
            Else
                Return False
            End If
        Catch Ex As System.Exception
            ' The exception is reported here and turned into False, so Button1_Click never sees
            ' it.
            Me.RaiseException(Ex)
            Return False
        End Try
    End Function

    Private Sub Warning_Handler(ByVal Message As String) Handles MyBase.Warning
        Try
        Catch Ex As System.Exception
            Me.RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' The mobjProcess_ handlers pass each helper event's arguments unchanged to the matching form
    ''' overload, so helper errors appear the same way as the form's own errors.
    ''' </summary>
    Private Sub mobjProcess_Exception(ByVal Ex As System.Exception) Handles mobjProcess.Exception
        Me.RaiseException(Ex)
    End Sub

    Private Sub mobjProcess_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjProcess.ExceptionMessage
        Me.RaiseException(ErrorMessage, ExceptionType)
    End Sub

    Private Sub mobjProcess_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjProcess.ExceptionMessages
        Me.RaiseException(ErrorMessages)
    End Sub

    Private Sub mobjProcess_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjProcess.ExceptionPage
        Me.RaiseException(ErrorPageURL)
    End Sub

    Private Sub mobjProcess_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjProcess.ExceptionReflection
        Me.RaiseException(Ex, BustedObjectToReflect)
    End Sub

    Private Sub mobjProcess_Message(ByVal What As String) Handles mobjProcess.Message
        Me.RaiseMessage(What)
    End Sub

    Private Sub mobjProcess_Message2(ByVal What As String, ByVal What2 As String) Handles mobjProcess.Message2
        Me.RaiseMessage(What, What2)
    End Sub

    Private Sub mobjProcess_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjProcess.Message3
        Me.RaiseMessage(What, What2, What3)
    End Sub

    ''' <summary>
    ''' The mobjVD_ handlers relay virtual-directory events in the same way, including failures
    ''' raised inside CreateWeb.
    ''' </summary>
    Private Sub mobjVD_Exception(ByVal Ex As System.Exception) Handles mobjVD.Exception
        Me.RaiseException(Ex)
    End Sub

    Private Sub mobjVD_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjVD.ExceptionMessage
        Me.RaiseException(ErrorMessage, ExceptionType)
    End Sub

    Private Sub mobjVD_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjVD.ExceptionMessages
        Me.RaiseException(ErrorMessages)
    End Sub

    Private Sub mobjVD_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjVD.ExceptionPage
        Me.RaiseException(ErrorPageURL)
    End Sub

    Private Sub mobjVD_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjVD.ExceptionReflection
        Me.RaiseException(Ex, BustedObjectToReflect)
    End Sub

    Private Sub mobjVD_Message(ByVal What As String) Handles mobjVD.Message
        Me.RaiseMessage(What)
    End Sub

    Private Sub mobjVD_Message2(ByVal What As String, ByVal What2 As String) Handles mobjVD.Message2
        Me.RaiseMessage(What, What2)
    End Sub

    Private Sub mobjVD_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjVD.Message3
        Me.RaiseMessage(What, What2, What3)
    End Sub

    ''' <summary>
    ''' Status-icon errors and messages join the same reporting path.
    ''' </summary>
    Private Sub OK_NO_PictureBox1_Exception(ByVal Ex As System.Exception) Handles OK_NO_PictureBox1.Exception
        Me.RaiseException(Ex)
    End Sub

    Private Sub OK_NO_PictureBox1_Message(ByVal What As String) Handles OK_NO_PictureBox1.Message
        Me.RaiseMessage(What)
    End Sub

    ''' <summary>
    ''' The mobjFile_ handlers relay file-helper events from the deletes and moves in
    ''' CreateVirtualDirectory.
    ''' </summary>
    Private Sub mobjFile_Exception(ByVal Ex As System.Exception) Handles mobjFile.Exception
        Me.RaiseException(Ex)
    End Sub

    Private Sub mobjFile_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjFile.ExceptionMessage
        Me.RaiseException(ErrorMessage, ExceptionType)
    End Sub

    Private Sub mobjFile_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjFile.ExceptionMessages
        Me.RaiseException(ErrorMessages)
    End Sub

    Private Sub mobjFile_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjFile.ExceptionPage
        Me.RaiseException(ErrorPageURL)
    End Sub

    Private Sub mobjFile_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjFile.ExceptionReflection
        Me.RaiseException(Ex, BustedObjectToReflect)
    End Sub

    Private Sub mobjFile_Message(ByVal What As String) Handles mobjFile.Message
        Me.RaiseMessage(What)
    End Sub

    Private Sub mobjFile_Message2(ByVal What As String, ByVal What2 As String) Handles mobjFile.Message2
        Me.RaiseMessage(What, What2)
    End Sub

    Private Sub mobjFile_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjFile.Message3
        Me.RaiseMessage(What, What2, What3)
    End Sub

    ''' <summary>
    ''' The base form's own exceptions go to the base two-argument overload with True, not back
    ''' through the Me overloads used above.
    ''' </summary>
    Private Sub Frame_Exception(ByVal Ex As System.Exception) Handles MyBase.Exception
        MyBase.RaiseException(Ex, True)
    End Sub

    Private Sub Frame_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles MyBase.ExceptionMessage
        Me.RaiseException(Message, ExceptionType)
    End Sub

    ''' <summary>
    ''' The collection is split up, and each entry is reported on its own as a Normal exception.
    ''' </summary>
    Private Sub Frame_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles MyBase.ExceptionMessages
        Dim s As String

        For Each s In Messages
            Me.RaiseException(s, NetzFrame.Syztem.ExceptionType.Normal)
        Next s
    End Sub

    ''' <summary>
    ''' The reflected object is dropped; only the exception is passed on, in the same way as in
    ''' Frame_Exception.
    ''' </summary>
    Private Sub Frame_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles MyBase.ExceptionReflection
        MyBase.RaiseException(Ex, True)
    End Sub

    ''' <summary>
    ''' A reset event passes its ErrorMessage mode back to the RaiseException overload that takes
    ''' it.
    ''' </summary>
    Private Sub Frame_ExceptionReset(ByVal Mode As ValreRa.NetzFrame.Desk.ErrorMessage) Handles MyBase.ExceptionReset
        Me.RaiseException(Mode)
    End Sub

    Private Sub Frame_ExceptionURL(ByVal ErrorPageURL As String) Handles MyBase.ExceptionURL
        Me.RaiseException(ErrorPageURL)
    End Sub


#End Region

#End Region

End Class
