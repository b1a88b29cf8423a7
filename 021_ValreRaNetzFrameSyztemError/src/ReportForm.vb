' Shows an error report that arrives as one or more settings files named on the command line, then
' sends it to a report server or, after a failed attempt, hands it to the mail program. Form_Load
' passes each path to ReadErrorFile, which loads the ErrorReport section into DeveloperInfo and
' the form fields, deletes the file and appends the report text. The form closes if nothing was
' appended. The splash control's Send runs a stored procedure through a Proxy whose events fill
' mintSprocReturn and mobjSprocOuts, and SetGUI turns that result into the next screen state.
' WWD_URL and WWDKey read mobjIni, so they depend on ReadErrorFile having loaded a file first.
Imports ValreRa.NetzFrame.Syztem.WebzDesk
Imports ValreRa.NetzFrame.Desk
Imports ValreRa.NetzFrame.Data.Memory
Imports ValreRa.NetzFrame.Data.Remoting.Channels.Proxy
Imports ValreRa.AlbeMex.User.Client
Imports ValreRa.AlbeMex.User.Com
Imports ValreRa.NetzFrame.Data.base.Objects
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Security.Encryption.Symmetric
Imports ValreRa.NetzFrame.Syztem.[Error]

''' <summary>
''' Report window built on SDIForm; most handlers catch their own exceptions and pass them to
''' RaiseException.
''' </summary>
<Serializable()> _
Public Class ReportForm
    Inherits ValreRa.NetzFrame.Desk.SDIForm

    ''' <summary>
    ''' Set once the server prints a message; after that, leaving the Send button keeps that message
    ''' in the status line.
    ''' </summary>
    Dim mbooSent As Boolean
    ''' <summary>
    ''' When True, Send opens the mail program instead of calling the server; only the
    ''' CantConnectToWWD state sets it.
    ''' </summary>
    Dim mbooEmail As Boolean
    ''' <summary>
    ''' Return code of the server's stored procedure: 1 means received and 2 means a solution came
    ''' back. It starts at 0, which Send treats as an unreachable server.
    ''' </summary>
    Dim mintSprocReturn As Short
    ''' <summary>
    ''' Settings file from the most recent ReadErrorFile call; WWD_URL and WWDKey read it again when
    ''' Send runs.
    ''' </summary>
    Dim mobjIni As InitZFile

    ''' <summary>
    ''' mailto prefix from EmailString, to which EmailErrorMessage appends the escaped report.
    ''' </summary>
    Dim mstrMailToString As String

    Dim mobjSprocOuts As SprocOutputs

    ''' <summary>
    ''' Raw report text, with its pieces separated by "|". It is "-1" when the file has no ErrorText
    ''' key and Nothing before any file is read.
    ''' </summary>
    Dim mstrErrorText As String
    ''' <summary>
    ''' True only when the file carried a LicenseKey that is neither "-1" nor empty.
    ''' </summary>
    Dim mbooIsCustomerSoftware As Boolean

    ''' <summary>
    ''' Screen states for SetGUI; Null has no case there, so passing it ends in the "GUISet case
    ''' error." exception.
    ''' </summary>
    Private Enum GUISet
        Null
        ViewError
        EmailSent
        ReportReceived
        SolutionReturned
        CantConnectToWWD
        Reset
    End Enum

    ''' <summary>
    ''' Because the field is WithEvents, assigning a new Proxy hooks the Handles-clause forwarders
    ''' below to it; Send adds the Print, output and return handlers by hand.
    ''' </summary>
    Private WithEvents mobjWWDProxy As Proxy
    ''' <summary>
    ''' A failure in InitializeComponent goes to RaiseException instead of escaping the constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try

    End Sub
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Every argument is taken as a report file path. With two files, the later file's
            ' settings replace the earlier ones, while both texts stay in the box.
            Dim strCommandLineArguments() As String = Process.CommandLineArgs()
            If strCommandLineArguments Is Nothing = False Then
                Dim strCommandLineString As String
                For Each strCommandLineString In strCommandLineArguments
                    Me.ReadErrorFile(strCommandLineString)
                Next
            End If

            ' If nothing was appended, no report could be read, so the window closes at once.
            If Me.EditRichTextBox1.Text.Trim = "" Then
                Me.Close()
            End If
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub
    Private Function ReadErrorFile(ByVal FilePathName As String) As String
        Try

            ' Separator placed between the "|" pieces of the report.
            Const strLineBreak As String = "-----------------------------------------------------------------------------------------------------------------------------"

            ' Two reports in a row open two viewers for the one file, which the first takes away:
            ' the second has nothing to show and closes.
            If Not IO.File.Exists(FilePathName) Then Exit Function
            mobjIni = New InitZFile(FilePathName, False)
            mobjIni.Open(FileOpenMode.Read)

            Dim objMe As DeveloperInfo
            ' Each missing key comes back as "-1", which the rest of the form treats as "not
            ' given".
            objMe.LicenseKey = mobjIni.Str("ErrorReport", "LicenseKey", "-1")
            objMe.CompanyName = mobjIni.Str("ErrorReport", "CompanyName", "-1")
            objMe.ErrorReportEmailAddress = mobjIni.Str("ErrorReport", "ErrorReportEmailAddress", "-1")
            objMe.ErrorReportKey = mobjIni.Str("ErrorReport", "ErrorReportKey", "-1")
            objMe.ErrorReportMessage = mobjIni.Str("ErrorReport", "ErrorReportMessage", "-1")
            objMe.ErrorReportURL = mobjIni.Str("ErrorReport", "ErrorReportURL", "-1")

            ' IIf evaluates both branches, so EmailString runs twice. The result uses the address
            ' from the file when one was given, otherwise the fixed one.
            mstrMailToString = IIf(Not objMe.ErrorReportEmailAddress = "-1", Me(objMe.ErrorReportEmailAddress), Me("ErrorReport@ValreRa.example"))
            If Not objMe.ErrorReportMessage = "-1" Then
                ShowDeveloperMessage(objMe.ErrorReportMessage)
            End If

            mstrErrorText = mobjIni.Str("ErrorReport", "ErrorText", "-1")
            Me.DeveloperInfo = objMe
            ' And evaluates both comparisons; the flag is True only for a key other than "-1" and
            ' "".
            mbooIsCustomerSoftware = IIf(Not objMe.LicenseKey = "-1" And Not objMe.LicenseKey = "", True, False)
            IO.File.Delete(FilePathName)
            Dim intCurrentLine As Integer, intLineCount As Integer
            Dim strSingleLine As String

            If mstrErrorText <> "-1" Then
                Dim strAllLines As String = mstrErrorText
                Dim strSplitA() As String = strAllLines.Split("|")
                ' intLineCount is the last index, not a count. For "a|b|c" it is 2, the loop runs
                ' from 0 to 2, and separators follow only "a" and "b".
                intLineCount = strSplitA.Length - 1
                For intCurrentLine = 0 To intLineCount
                    ' strSingleLine starts as Nothing, which &= treats as an empty string. For
                    ' example, "a|b" becomes "a", newline, separator, newline, "b", newline.
                    strSingleLine &= strSplitA(intCurrentLine) & vbNewLine
                    If intCurrentLine < intLineCount Then
                        strSingleLine &= strLineBreak & vbNewLine
                    End If
                Next intCurrentLine
                Me.EditRichTextBox1.AppendText(strSingleLine)

            End If
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Puts the file's ErrorReportMessage in the splash control's developer box and brings it to
    ''' the front; a Nothing text leaves the box untouched.
    ''' </summary>
    Private Sub ShowDeveloperMessage(ByVal ErrorText As String)
        Try
            If ErrorText Is Nothing Then
                Exit Sub
            End If
            Me.ErrorReportSplashControl1.DeveloperTextBox.Text = ErrorText
            Me.ErrorReportSplashControl1.DeveloperTextBox.Enabled = True
            Me.ErrorReportSplashControl1.DeveloperTextBox.Visible = True
            Me.ErrorReportSplashControl1.DeveloperTextBox.BringToFront()
        Catch ex As Exception
            Me.RaiseException(ex)

        End Try
    End Sub
    Private Sub AppendSolution()
        Try
            If mobjSprocOuts Is Nothing = False Then
                Const strLineBreak As String = "-----------SOLUTION--------------------------------------------------------------------------------------------------"
                Me.EditRichTextBox1.AppendText(strLineBreak & vbNewLine)
                Me.EditRichTextBox1.AppendText(mobjSprocOuts("@pSolution").Ob.ToString)
            End If

        Catch ex As Exception
            Me.RaiseException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Moves the form to one screen state; any value without a case throws, and the catch below
    ''' reports it.
    ''' </summary>
    Private Sub SetGUI(ByVal GUISet As GUISet)
        Try
            Select Case GUISet
                Case GUISet.ViewError
                    Me.ErrorReportSplashControl1.Visible = False

                Case GUISet.Reset
                    Me.ErrorReportSplashControl1.Visible = True

                Case GUISet.EmailSent
                    Me.RaiseMessage("The error report is in your e-mail program, ready to send.", HorizontalAlignment.Center)

                Case GUISet.ReportReceived
                    Me.RaiseMessage("The error report was received. Thank you.", HorizontalAlignment.Center)

                ' The solution is appended first and the splash is hidden through the ViewError
                ' case, so the text box with the solution is in view when the message shows.
                Case GUISet.SolutionReturned
                    Me.AppendSolution()
                    Me.SetGUI(GUISet.ViewError)
                    Me.RaiseMessage("A solution to the error was returned.", HorizontalAlignment.Center)

                Case GUISet.CantConnectToWWD
                    ' The next Send e-mails the report instead.
                    mbooEmail = True
                    Me.RaiseMessage("The error report server can't be reached: Send e-mails the report.", HorizontalAlignment.Center)

                ' Reached by GUISet.Null, which no case handles.
                Case Else
                    Throw New Exception("GUISet case error.")

            End Select

        Catch ex As Exception
            Me.RaiseException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Reset brings back the splash control and its buttons after View hid them.
    ''' </summary>
    Private Sub LinkLabel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkLabel1.Click
        Try
            SetGUI(GUISet.Reset)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closing without sending drops the report, whose file ReadErrorFile already deleted.
    ''' </summary>
    Private Sub ErrorReportSplashControl1_DontSend() Handles ErrorReportSplashControl1.DontSend
        Try
            Me.Close()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    Private Sub ErrorReportSplashControl1_Send() Handles ErrorReportSplashControl1.Send
        Try
            ' A never-set mstrErrorText is Nothing, which VB compares equal to "", so when no
            ' report was read this goes to the Else branch.
            If mbooEmail = False And mstrErrorText <> "" Then
                Dim objStoredProcedure As SQLServerStoredProcedure = New StoredProcedure("ErrorReport")
                objStoredProcedure.Parameters.Add("@pMachineDomainName", Me.MachineDomainName, SqlDbType.VarChar, 150, ParameterDirection.Input)
                objStoredProcedure.Parameters.Add("@pReport", mstrErrorText, SqlDbType.VarChar, 5000, ParameterDirection.Input)
                ' The output parameter is seeded with the report text; the server's reply comes
                ' back through SprocOuts as "@pSolution".
                objStoredProcedure.Parameters.Add("@pSolution", mstrErrorText, SqlDbType.VarChar, 5000, ParameterDirection.Output)
                ' The return value comes back through SprocReturn into mintSprocReturn, which the
                ' checks below read.
                objStoredProcedure.Parameters.Add("RTN", Nothing, SqlDbType.Int, 4, ParameterDirection.ReturnValue)
                mobjWWDProxy = New Proxy
                AddHandler mobjWWDProxy.Print, AddressOf Me.SprocPrint
                AddHandler mobjWWDProxy.StoredProcedureOutputs, AddressOf Me.SprocOuts
                AddHandler mobjWWDProxy.StoredProcedureReturn, AddressOf Me.SprocReturn
                ' Uses port 443 over TCP; the host comes from WWD_URL and the key passed to
                ' Execute comes from WWDKey.
                mobjWWDProxy.Configure(WWD_URL.Trim, CShort(443), ProtocolType.Tcp, True)
                mobjWWDProxy.Open()
                mobjWWDProxy.Execute(objStoredProcedure, WWDKey())
                ' The codes are checked right after Execute, so they see whatever SprocReturn
                ' stored by then. A code still at 0 switches to e-mail, and any code other than 0,
                ' 1 or 2 leaves the screen unchanged.
                If mintSprocReturn = 0 Then
                    SetGUI(GUISet.CantConnectToWWD)
                    Exit Sub
                End If
                If mintSprocReturn = 1 Then
                    SetGUI(GUISet.ReportReceived)
                    Exit Sub
                End If
                If mintSprocReturn = 2 Then
                    SetGUI(GUISet.SolutionReturned)
                    Exit Sub
                End If
            Else
                ' This branch is also reached when mbooEmail is False but there is no text; in
                ' that case only the message below shows.
                If mbooEmail = True Then
                    Me.EmailErrorMessage()
                    Me.SetGUI(GUISet.EmailSent)
                    Exit Sub
                End If
                Me.RaiseMessage("No error report to send.", HorizontalAlignment.Center)
            End If

        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the mailto link with the report URL-escaped into the body; with an empty report it
    ''' does nothing.
    ''' </summary>
    Private Sub EmailErrorMessage()
        Try

            If mstrErrorText = "" Then Exit Sub

            Dim objProcess As New System.Diagnostics.Process
            ' For example, "a b|c" is appended as "a%20b%7Cc" after "body=Error Report:", so the
            ' mail program gets the whole text as one body.
            objProcess.StartInfo.FileName = mstrMailToString & Uri.EscapeDataString(mstrErrorText)
            objProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            objProcess.Start()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the outputs for AppendSolution; each call replaces the previous set.
    ''' </summary>
    Private Sub SprocOuts(ByVal aSprocOutputs As SprocOutputs)
        Try
            mobjSprocOuts = aSprocOutputs
        Catch ex As Exception
            Me.RaiseException(ex)

        End Try
    End Sub
    ''' <summary>
    ''' CShort throws on a value that is not numeric or lies outside the Short range; the catch then
    ''' leaves mintSprocReturn as it was.
    ''' </summary>
    Private Sub SprocReturn(ByVal aRtn As Object)
        Try
            mintSprocReturn = CShort(aRtn)
        Catch ex As Exception
            Me.RaiseException(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Any server print also sets mbooSent, which stops MouseLeave_SendButton from clearing the
    ''' printed text.
    ''' </summary>
    Private Sub SprocPrint(ByVal aPrintMessage As PrintMessage)
        Try
            Me.RaiseMessage(aPrintMessage.Text, HorizontalAlignment.Center)
            mbooSent = True
        Catch ex As Exception
            Me.RaiseException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Default property, so Me(address) in ReadErrorFile calls it. It returns the mailto prefix
    ''' with a fixed subject and a body that EmailErrorMessage completes.
    ''' </summary>
    Friend Default ReadOnly Property [EmailString](ByVal EmailAddress As String) As String
        Get
            Try
                Return "mailto:" & EmailAddress & "?subject=Software Application Error Report&body=Error Report:"
            Catch ex As Exception
                Me.RaiseException(ex)

            End Try
        End Get
    End Property

    ''' <summary>
    ''' A non-empty GetSetting value under AlbeMex/TestURL overrides everything. Otherwise the
    ''' file's WWDdomainHost key wins, falling back to ErrorReportURL when one was given, or else to
    ''' a fixed host.
    ''' </summary>
    Private Function WWD_URL() As String
        Try
            Dim strWWDIniSetting As String = GetSetting("AlbeMex", "TestURL", "WWD_URL", "")
            If Not strWWDIniSetting = "" Then
                Return strWWDIniSetting
            End If
            Dim strURL As String
            If Me.DeveloperInfo.ErrorReportURL = "-1" Or Me.DeveloperInfo.ErrorReportURL = Nothing Then
                strURL = mobjIni.Str("ErrorReport", "WWDdomainHost", "x.valrera.example")
            Else
                strURL = mobjIni.Str("ErrorReport", "WWDdomainHost", Me.DeveloperInfo.ErrorReportURL)
            End If
            Return strURL
        Catch ex As Exception
            Me.RaiseException(ex)

        End Try
    End Function
    ''' <summary>
    ''' Without an ErrorReportKey, the key is the decrypted WWDXKey entry, or the decryption of ""
    ''' when no file is loaded. With an ErrorReportKey, WWDXKey is returned as stored, with
    ''' ErrorReportKey as its fallback.
    ''' </summary>
    Private Function WWDKey() As String
        Try
            Dim strWWDKey As String
            If Me.DeveloperInfo.ErrorReportKey = "-1" Or Me.DeveloperInfo.ErrorReportKey Is Nothing Then
                Dim objWWDKey As New AlgorithmForText
                If mobjIni Is Nothing = False Then
                    strWWDKey = mobjIni.Str("ErrorReport", "WWDXKey", "")
                Else
                    strWWDKey = ""
                End If
                Return objWWDKey.Decrypt(strWWDKey)
            Else
                strWWDKey = mobjIni.Str("ErrorReport", "WWDXKey", Me.DeveloperInfo.ErrorReportKey)
                Return strWWDKey
            End If
        Catch ex As Exception
            Me.RaiseException(ex)

        End Try
    End Function
    Private Sub ErrorReportSplashControl1_View() Handles ErrorReportSplashControl1.View
        Try
            Me.SetGUI(GUISet.ViewError)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub
    Private Sub ErrorReportSplashControl1_MouseEnter_ViewButton() Handles ErrorReportSplashControl1.MouseEnter_ViewButton
        ' Code 2 means a solution was appended, so the hint points to it.
        If mintSprocReturn <> 2 Then
            Me.RaiseMessage("See the contents of the error report.", HorizontalAlignment.Center)
            Exit Sub
        End If
        Me.RaiseMessage("See a solution to fix error.", HorizontalAlignment.Center)
    End Sub
    Private Sub ErrorReportSplashControl1_MouseLeave_ViewButton() Handles ErrorReportSplashControl1.MouseLeave_ViewButton
        Me.RaiseMessage("", HorizontalAlignment.Center)
    End Sub

    Private Sub ErrorReportSplashControl1_MouseEnter_SendButton() Handles ErrorReportSplashControl1.MouseEnter_SendButton
        Try
            ' With no CompanyName in the file, the hint names ValreRa Co.
            If Me.DeveloperInfo.CompanyName = "-1" Or Me.DeveloperInfo.CompanyName = Nothing Then
                Me.RaiseMessage("Send the error report to ValreRa Co.", HorizontalAlignment.Center)
            Else
                Me.RaiseMessage("Send the error report to " & Me.DeveloperInfo.CompanyName, HorizontalAlignment.Center)
            End If
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps a server-printed message visible after the pointer leaves Send.
    ''' </summary>
    Private Sub ErrorReportSplashControl1_MouseLeave_SendButton() Handles ErrorReportSplashControl1.MouseLeave_SendButton
        If mbooSent = False Then
            Me.RaiseMessage("", HorizontalAlignment.Center)
        End If
    End Sub

    Private Sub ErrorReportSplashControl1_MouseEnter_DontSendButton() Handles ErrorReportSplashControl1.MouseEnter_DontSendButton
        Me.RaiseMessage("Close error window.", HorizontalAlignment.Center)
    End Sub
    Private Sub ErrorReportSplashControl1_MouseLeave_DontSendButton() Handles ErrorReportSplashControl1.MouseLeave_DontSendButton
        Me.RaiseMessage("", HorizontalAlignment.Center)
    End Sub

    Private Sub ErrorReportSplashControl1_Exception(ByVal Ex As System.Exception) Handles ErrorReportSplashControl1.Exception
        Me.RaiseException(Ex)
    End Sub

    Private Sub LinkLabel1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkLabel1.MouseEnter
        Try
            Me.RaiseMessage("Show buttons.", HorizontalAlignment.Center)
        Catch ex As Exception
            Me.RaiseException(ex)

        End Try
    End Sub

    Private Sub LinkLabel1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkLabel1.MouseLeave
        Try
            Me.RaiseMessage("", HorizontalAlignment.Center)
        Catch ex As Exception
            Me.RaiseException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' The handlers from here down forward each proxy event to the matching RaiseException,
    ''' RaiseMessage or RaiseWarning overload of the form.
    ''' </summary>
    Private Sub mobjWWDProxy_Exception(ByVal ex As System.Exception) Handles mobjWWDProxy.Exception
        Me.RaiseException(ex)
    End Sub
    Private Sub mobjWWDProxy_Message(ByVal What As String) Handles mobjWWDProxy.Message
        Me.RaiseMessage(What, HorizontalAlignment.Center)
    End Sub

    ''' <summary>
    ''' Links that the rich text box detects in the report open through Process.Start.
    ''' </summary>
    Private Sub EditRichTextBox1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles EditRichTextBox1.LinkClicked
        Try
            System.Diagnostics.Process.Start(e.LinkText)
        Catch ex As Exception
            Me.RaiseException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Records an entry for an unhandled exception under this form's event source name.
    ''' </summary>
    Private Sub ReportForm_Exception(ByVal Ex As System.Exception) Handles MyBase.Exception
        EventLog.WriteEntry("ValreRa.NetzFrame.Syztem.Error.ReportForm", "Unhandled exception.", EventLogEntryType.Error)
    End Sub
    Private Sub mobjWWDProxy_Exception2(ByVal Message As String, ByVal ExceptionType As Syztem.ExceptionType) Handles mobjWWDProxy.Exception2
        Me.RaiseException(Message, ExceptionType)
    End Sub
    Private Sub mobjWWDProxy_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As Syztem.ExceptionType) Handles mobjWWDProxy.ExceptionMessage
        Me.RaiseException(ErrorMessage, ExceptionType)
    End Sub
    Private Sub mobjWWDProxy_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjWWDProxy.ExceptionMessages
        Me.RaiseException(ErrorMessages)
    End Sub
    Private Sub mobjWWDProxy_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjWWDProxy.ExceptionPage
        Me.RaiseException(ErrorPageURL)
    End Sub
    Private Sub mobjWWDProxy_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjWWDProxy.ExceptionReflection
        Me.RaiseException(Ex, BustedObjectToReflect)
    End Sub
    Private Sub mobjWWDProxy_Message2(ByVal What As String, ByVal What2 As String) Handles mobjWWDProxy.Message2
        Me.RaiseMessage(What, What2, HorizontalAlignment.Center)
    End Sub
    Private Sub mobjWWDProxy_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjWWDProxy.Message3
        Me.RaiseMessage(What, What2, What3, HorizontalAlignment.Center)
    End Sub
    Private Sub mobjWWDProxy_Warning(ByVal Message As String) Handles mobjWWDProxy.Warning
        Me.RaiseWarning(Message)
    End Sub

End Class
