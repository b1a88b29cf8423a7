' Edits and tests the settings of an administration form with two channels, a TCP channel held as
' Proxy1 and an SSL channel held as Proxy2, plus notification options and product registration.
' Each box writes its trimmed value into in-memory State when it is validated. The TCP host and
' port go to State("Client"), and the SSL host, SSL port and notification fields go to
' State("Server"). SetTCPproxy and SetHTTPSproxy copy those values into TwoProxy before each test
' and on OK or Apply. Every visible reaction passes through SetGUI, and handlers report failures
' through RaiseException.
Imports ValreRa.AlbeMex.Admin.Com
Imports ValreRa.AlbeMex.Server.Admin.Client
Imports ValreRa.AlbeMex.Server.SSL.Admin.Client
Imports ValreRa.AlbeMex.Admin.Interface
Imports ValreRa.NetzFrame.Desk
Imports ValreRa.NetzFrame.Data.Remoting.Client
Imports ProxyStatus = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status
Imports ValreRa.NetzFrame.Desk.Controls1
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.PayDesk.AlbeMex.Admin.Client
''' <summary>
''' OptionsForm
''' </summary>
''' <remarks></remarks>
Partial Public NotInheritable Class OptionsForm
    Inherits OCATwoProxyDocStateMDIChild

    ''' <summary>
    ''' Display states understood by SetGUI. Each of the 21 members has its own Case in SetGUI, so
    ''' the Case Else there is reached only by an integer cast to GUISet that matches no member.
    ''' Some members, such as TestTCP and TestSSL, only look at a port box and then call SetGUI
    ''' again with the matching On or Off state.
    ''' </summary>
    Public Enum GUISet As Integer
        [Null] = 0
        TryingToConnectToTCP = 1
        TryingToConnectToSSL = 2
        Proxy1IsOff = 3
        Proxy2IsOff = 4
        Proxy1IsOn = 5
        Proxy2IsOn = 6
        Proxy1NotConfigured = 7
        Proxy2NotConfigured = 8
        ConnectedToTCP = 9
        ConnectedToSSL = 10
        NotConnectedToTCP = 11
        NotConnectedToSSL = 12
        Trial = 13
        TrialHasExpired = 14
        Registered = 15
        JustRegistered = 16
        FailedToRegister = 17
        ClearMessage = 18
        TestTCP = 19
        TestSSL = 20
    End Enum
    ''' <summary>
    ''' Registration client, created and opened lazily by the PayDeskProxy property. It is declared
    ''' WithEvents so the mobjPayDeskProxy_* handlers below attach as soon as it is assigned.
    ''' </summary>
    Private WithEvents mobjPayDeskProxy As ValreRa.PayDesk.AlbeMex.Admin.Client.Proxy
    ''' <summary>
    ''' True only while Button1_Click runs a TCP test. While it is set, SetGUI ignores any
    ''' ConnectedToSSL request, so an SSL success cannot overwrite the TCP result being shown.
    ''' </summary>
    Private mbooTestingTCP As Boolean

    ''' <summary>
    ''' Is instanced just like a Form() is instanced.
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Public Sub New()
        ' Designer-style constructor; it passes nothing to the base form, unlike the overload
        ' below.
        MyBase.New()

        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

    End Sub
    ''' <summary>
    ''' Is instanced with a string. The CallerAssemblyLocation  is used to retrieve the caller assembly's path.
    ''' The assembly is used to retrieve the LocalState and RemoteState of the form.
    ''' </summary>
    ''' <param name="CallerAssemblyLocation" >The callers assembly path.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Public Sub New(ByVal CallerAssemblyLocation As String)
        ' The base form receives the caller's assembly path before the controls are built, so its
        ' state lookups are ready when InitializeComponent raises any control events.
        MyBase.New(CallerAssemblyLocation)

        Try
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' OptionsForm_Loaded
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_Loaded() Handles Me.Loaded
        ' Only assigns hover help to the host, notification and SMTP boxes; the port boxes get
        ' their hints from MouseMessage instead.
        Try
            ToolTip1.SetToolTip(TextBox1, "The AlbeMex server on your network.")
            ToolTip1.SetToolTip(TextBox7, "The AlbeMex SSL server on your network.")
            ToolTip1.SetToolTip(CheckBox1, "Check to send notification to computer on local network.")
            ToolTip1.SetToolTip(TextBox3, "Type in computer to be notified on local network.")
            ToolTip1.SetToolTip(CheckBox2, "Check to send notification by email.")
            ToolTip1.SetToolTip(TextBox4, "Type in email address to be notified.")
            ToolTip1.SetToolTip(TextBox5, "Type in local SMTP email server for email.")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' OptionsForm_SetState
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_SetState() Handles Me.SetState
        ' Loads the TCP fields from local state, with an empty host and port 888 when no value is
        ' stored. Setting the Text of TextBox1 or TextBox2 raises TextChanged when the text
        ' differs, which runs TCP_TextChanged and refreshes the Button1 display through
        ' SetGUI(TestTCP).
        Try
            'Local State
            TextBox1.Text = State("Client").Str("TwoProxy", "Proxy1_DomainHost", "")
            TextBox2.Text = State("Client").Int("TwoProxy", "Proxy1_ChannelPort", 888).ToString
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' SetStateFromServer
    ''' </summary>
    ''' <param name="State" >The state remote from the dAdmin server.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Friend Sub SetStateFromServer(ByVal State As State)

        ' The State parameter hides the form's own State property, so every read below uses the
        ' object passed in, not State("Client") or State("Server").
        Try

            ' A Nothing state changes no field. It only resets both test buttons to their default
            ' captions and clears the message.
            If Not State Is Nothing Then
                'Local State
                CheckBox1.Checked = State.Bool("AdminOptionsForm", "Checkbox1_Checked", False)
                ' Each missing key falls back to the given default, so a state without these
                ' entries leaves both checkboxes unchecked and the three text boxes empty.
                CheckBox2.Checked = State.Bool("AdminOptionsForm", "Checkbox2_Checked", False)
                TextBox3.Text = State.Str("AdminOptionsForm", "TextBox3_Text", "")
                TextBox4.Text = State.Str("AdminOptionsForm", "TextBox4_Text", "")
                TextBox5.Text = State.Str("AdminOptionsForm", "TextBox5_Text", "")

                'Remote State

                TextBox6.Text = State.Str("TwoProxy", "Proxy2_ChannelPort", "").ToString
                ' The SSL port and host are both read as strings with an empty default. The
                ' assignments raise SSL_TextChanged, which re-evaluates Button2 unless Proxy2 is
                ' turned off.
                TextBox7.Text = State.Str("TwoProxy", "Proxy2_DomainHost", "")

            Else
                SetGUI(GUISet.Null)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' OptionsForm_SetWinGUI
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_SetWinGUI() Handles Me.SetWinGUI
        ' Runs after state is applied to rebuild the enabled flags. It then asks TwoProxy to
        ' recompute its status, which can raise the connection events handled near the end of the
        ' form.
        Try
            ' Button1 can test only when a TCP host is present; an empty host disables it.
            If TextBox1.Text = "" Then
                Button1.Enabled = False
            Else
                Button1.Enabled = True
            End If

            ' With a port present, TestSSL chooses Proxy2IsOn or Proxy2IsOff from whether the text
            ' is "0". With no port, the box is made editable so the user can type one.
            If TextBox6.Text <> "" Then
                SetGUI(GUISet.TestSSL)
            Else
                TextBox6.ReadOnly = False
            End If
            If TextBox7.Text = "" Then
                Button2.Enabled = False
            Else
                Button2.Enabled = True
            End If
            ' Called last, so the status events it may trigger run against buttons that already
            ' reflect the loaded text.
            TwoProxy.SetStatus()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Create_NewProxy1
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub Create_NewProxy1() Handles Me.NewProxy1
        Try

            ' Builds the TCP client only when the status is exactly Configured, that is, when a
            ' host and port are known but no proxy has been attached yet. Any other status,
            ' including ones above Configured, leaves Proxy1 unchanged.
            If TwoProxy.P1Status = ProxyStatus.Configured Then 'TCP Status='4'
                ' The concrete TCP admin client is configured from TwoProxy's current host and
                ' port. It must be opened before it is handed to TwoProxy.
                Dim mobjOptionsProxy As New ValreRa.AlbeMex.Server.Admin.Client.Proxy
                mobjOptionsProxy.Configure(TwoProxy.Proxy1_DomainHost, TwoProxy.Proxy1_ChannelPort)
                mobjOptionsProxy.Open()

                TwoProxy.Proxy1(False) = mobjOptionsProxy
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Create_NewProxy2
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub Create_NewProxy2() Handles Me.NewProxy2
        Try
            ' Mirror of Create_NewProxy1 for the SSL channel. It uses the SSL admin client class
            ' and Proxy2's host and port, under the same exact-Configured condition.
            If TwoProxy.P2Status = ProxyStatus.Configured Then 'SSL Status='4'
                Dim mobjOptionsProxy As New ValreRa.AlbeMex.Server.SSL.Admin.Client.Proxy
                mobjOptionsProxy.Configure(TwoProxy.Proxy2_DomainHost, TwoProxy.Proxy2_ChannelPort)
                mobjOptionsProxy.Open()

                TwoProxy.Proxy2(False) = mobjOptionsProxy
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' SetProxyState
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub SetProxyState()
        Try
            ' TCP first, then SSL. If the TCP copy throws, that method reports the error itself,
            ' so the SSL copy still runs.
            SetTCPproxy()
            SetHTTPSproxy()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' SetTCPproxy
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub SetTCPproxy()
        Try
            ' Only writes when the stored port differs from TwoProxy's current value, so an
            ' unchanged setting does not reassign the proxy port. The stored value defaults to 888
            ' when absent.
            If TwoProxy.Proxy1_ChannelPort <> State("Client").Int("TwoProxy", "Proxy1_ChannelPort", 888) Then
                ' CShort narrows the stored integer. Values reach State only after Port_Validating
                ' has proved they fit in a Short, so a value such as 888 converts unchanged.
                TwoProxy.Proxy1_ChannelPort = CShort(State("Client").Int("TwoProxy", "Proxy1_ChannelPort", 888))
            End If
            ' A missing host key yields "-1" here, while OptionsForm_SetState shows an empty box
            ' for the same missing key.
            If TwoProxy.Proxy1_DomainHost <> State("Client").Str("TwoProxy", "Proxy1_DomainHost", "-1") Then
                TwoProxy.Proxy1_DomainHost = State("Client").Str("TwoProxy", "Proxy1_DomainHost", "-1")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' SetHTTPSproxy
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub SetHTTPSproxy()
        Try
            ' Same compare-then-assign rule as SetTCPproxy, but read from State("Server"), with
            ' 443 as the port default and "-1" as the host default.
            If TwoProxy.Proxy2_ChannelPort <> State("Server").Int("TwoProxy", "Proxy2_ChannelPort", 443) Then
                TwoProxy.Proxy2_ChannelPort = CShort(State("Server").Int("TwoProxy", "Proxy2_ChannelPort", 443))
            End If
            If TwoProxy.Proxy2_DomainHost <> State("Server").Str("TwoProxy", "Proxy2_DomainHost", "-1") Then
                TwoProxy.Proxy2_DomainHost = State("Server").Str("TwoProxy", "Proxy2_DomainHost", "-1")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' TextBox1_Validating
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">CancelEventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TextBox1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox1.Validating
        Try
            ' A blank or whitespace-only host cancels validation, which keeps focus in TextBox1
            ' and stops TextBox1_Validated from storing the value.
            If CType(sender, TextBox).Text.Trim = "" Then
                ' Button1 is disabled at once, but typing into TextBox1 later raises
                ' TCP_TextChanged. That can enable it again through SetGUI(TestTCP) whenever the
                ' port is not "0".
                e.Cancel = True

                Button1.Enabled = False
                RaiseMessage("Local Domain Host cannot be blank.", System.Windows.Forms.HorizontalAlignment.Center)
            Else
                Button1.Enabled = True
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' TextBox1_Validated
    ''' </summary>
    ''' <param name="sender" >The calling object.</param>
    ''' <param name="e" >EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Try
            'Local State
            'Change the State of the This Form in RAM for TCP
            Dim strDomainHost As String = CType(sender, TextBox).Text.Trim
            ' Writes only to the in-memory local state. TwoProxy picks the host up later, through
            ' SetTCPproxy on a test, OK or Apply.
            State("Client").Str("TwoProxy", "Proxy1_DomainHost") = strDomainHost
            ' Validated runs only after Validating did not cancel, so a blank host has normally
            ' been stopped before this point.
            If strDomainHost <> "" Then
                Button1.Enabled = True
            Else
                Button1.Enabled = False
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Port_Validating
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">CancelEventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub Port_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox2.Validating, TextBox6.Validating
        Try
            Dim strProxyPort As String = CType(sender, TextBox).Text.Trim
            ' Shared by both port boxes. The text must convert to a Short, so "", "abc" and
            ' "70000" all cancel with a message, while "0", "888" and "-5" pass.
            Try
                ' The result is discarded; the conversion exists only to throw on text that cannot
                ' become a Short.
                Dim intPort As Short = CShort(strProxyPort)
            Catch ex As Exception
                e.Cancel = True
                RaiseMessage("Must be numeric value.", System.Windows.Forms.HorizontalAlignment.Center)
            End Try
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' TextBox2_Validated
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Try

            Dim intPort As Integer
            Dim strProxyPort As String
            Try
                strProxyPort = CType(sender, TextBox).Text.Trim
                ' Port_Validating has already proved the text converts to a Short, so CInt
                ' succeeds here for any value that reached this handler.
                intPort = CInt(strProxyPort)
                ' The port is stored before the display changes, so a later SetTCPproxy sees the
                ' new value even if SetGUI fails.
                State("Client").Int("TwoProxy", "Proxy1_ChannelPort", 888) = intPort
                ' A positive port turns the channel on and 0 turns it off. A negative port such as
                ' -5 is stored but leaves the buttons as they were.
                If intPort > 0 Then
                    SetGUI(GUISet.Proxy1IsOn)
                ElseIf intPort = 0 Then
                    SetGUI(GUISet.Proxy1IsOff)
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        Catch ex As Exception
            Throw New Exception("Integer conversion error.")
        End Try
    End Sub
    ''' <summary>
    ''' TextBox3_Validated
    ''' </summary>
    ''' <param name="sender" >The calling object.</param>
    ''' <param name="e" >EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Try
            ' Notification target stored in the server-side state, trimmed, as read back by
            ' SetStateFromServer.
            State("Server").Str("AdminOptionsForm", "TextBox3_Text") = CType(sender, TextBox).Text.Trim
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' TextBox4_Validated
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Try
            ' Email address for notifications, stored trimmed in the server-side state.
            State("Server").Str("AdminOptionsForm", "TextBox4_Text") = CType(sender, TextBox).Text.Trim
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' TextBox5_Validated
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Try
            ' SMTP server name, stored trimmed in the server-side state under the key
            ' SetStateFromServer reads.
            State("Server").Str("AdminOptionsForm", "TextBox5_Text") = CType(sender, TextBox).Text.Trim
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' TextBox6_Validated
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Try

            Try
                ' Same flow as TextBox2_Validated but for the SSL port in State("Server"). Here a
                ' conversion failure becomes a generic exception that the outer Catch reports.
                Dim strProxyPort As String = CType(sender, TextBox).Text.Trim
                Dim intPort As Integer = CInt(strProxyPort)
                State("Server").Int("TwoProxy", "Proxy2_ChannelPort", -1) = intPort
                If intPort > 0 Then
                    SetGUI(GUISet.Proxy2IsOn)
                ElseIf intPort = 0 Then
                    SetGUI(GUISet.Proxy2IsOff)
                End If
            Catch ex As Exception
                ' When this is thrown, the Button2 update below is skipped and only the error
                ' message is raised.
                Throw New Exception("Integer conversion error.")
            End Try

            ' After the port change, Button2 is enabled again whenever an SSL host exists, even if
            ' Proxy2IsOff just disabled it because the port is 0.
            If TextBox7.Text <> "" Then
                Button2.Enabled = True
            Else
                Button2.Enabled = False
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' TextBox7_Validating
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">CancelEventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TextBox7_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox7.Validating
        Try
            ' Unlike TextBox1, a blank SSL host does not cancel validation. Focus can leave the
            ' box, and TextBox7_Validated then stores an empty host.
            If CType(sender, TextBox).Text.Trim = "" Then
                Button2.Enabled = False
                RaiseMessage("SSL Domain Host is blank.", System.Windows.Forms.HorizontalAlignment.Center)
            Else
                Button2.Enabled = True
            End If

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' TextBox7_Validated
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        Try
            'Remote State
            Dim strDomainHost As String = CType(sender, TextBox).Text.Trim
            ' Stored in the server-side state, so the SSL host is picked up by SetHTTPSproxy, not
            ' SetTCPproxy.
            State("Server").Str("TwoProxy", "Proxy2_DomainHost") = strDomainHost
            If strDomainHost <> "" Then
                Button2.Enabled = True
            Else
                Button2.Enabled = False
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' CheckBox1_Validated
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub CheckBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.Validated
        Try
            ' Checkbox state is saved only on validation, that is, when focus leaves the checkbox,
            ' not on each click.
            State("Server").Bool("AdminOptionsForm", "Checkbox1_Checked") = CType(sender, CheckBox).Checked
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' CheckBox2_Validated
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub CheckBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.Validated
        Try
            ' Same save-on-validation rule for the email notification checkbox.
            State("Server").Bool("AdminOptionsForm", "Checkbox2_Checked") = CType(sender, CheckBox).Checked
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Button1_Click
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' The flag brackets the test so SetGUI drops ConnectedToSSL requests raised meanwhile,
            ' for example by the P2 connection handlers below.
            mbooTestingTCP = True
            TestTCPConnection()
            ' The flag is cleared only when TestTCPConnection returns normally. That method
            ' reports its own errors instead of throwing them.
            mbooTestingTCP = False
        Catch ex As Exception
            ' A failure escaping the test shows the not-connected state before the error is
            ' reported.
            SetGUI(GUISet.NotConnectedToTCP)
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Button2_Click
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            ' No flag is set for the SSL test, so TCP results raised during it are displayed.
            TestSSLConnection()
        Catch ex As Exception
            ' A failure escaping the test shows the not-connected state for SSL before the error
            ' is reported.
            SetGUI(GUISet.NotConnectedToSSL)
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' TestTCPConnection
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TestTCPConnection()
        Try
            ' Copies the edited host and port into TwoProxy first, so the status checked below
            ' reflects the latest saved settings.
            SetTCPproxy()
            ' Configured and any higher status attempt a connection. The caption shows
            ' "Working..." until ConnectP1 returns, and the outcome then selects the success or
            ' failure display.
            If TwoProxy.P1Status >= ProxyStatus.Configured Then
                SetGUI(GUISet.TryingToConnectToTCP)
                If TwoProxy.ConnectP1 = True Then
                    SetGUI(GUISet.ConnectedToTCP)
                Else
                    SetGUI(GUISet.NotConnectedToTCP)
                End If
            ElseIf TwoProxy.P1Status = ProxyStatus.TurnedOff Then 'Turned Off, Client Side.
                ' The remaining branches only describe why no attempt was made. A status matched
                ' by none of the four branches leaves the display as it was.
                SetGUI(GUISet.Proxy1IsOff)
            ElseIf TwoProxy.P1Status = ProxyStatus.NotConfigured Then
                SetGUI(GUISet.Proxy1NotConfigured)
            ElseIf TwoProxy.P1Status = ProxyStatus.NotConnected Then
                SetGUI(GUISet.NotConnectedToTCP)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' TestSSLConnection
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TestSSLConnection()
        Try
            ' SSL counterpart of TestTCPConnection. It copies the settings from State("Server")
            ' before reading P2Status.
            SetHTTPSproxy()
            ' The same ordering holds: Configured or higher tries ConnectP2, and the lower
            ' statuses only explain why no attempt was made.
            If TwoProxy.P2Status >= ProxyStatus.Configured Then
                SetGUI(GUISet.TryingToConnectToSSL)
                If TwoProxy.ConnectP2 = True Then
                    SetGUI(GUISet.ConnectedToSSL)
                Else
                    SetGUI(GUISet.NotConnectedToSSL)
                End If
            ElseIf TwoProxy.P2Status = ProxyStatus.TurnedOff Then 'Turned Off, Client Side.
                SetGUI(GUISet.Proxy2IsOff)
            ElseIf TwoProxy.P2Status = ProxyStatus.NotConfigured Then
                SetGUI(GUISet.Proxy2NotConfigured)
            ElseIf TwoProxy.P2Status = ProxyStatus.NotConnected Then
                SetGUI(GUISet.NotConnectedToSSL)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' SetGUI
    ''' </summary>
    ''' <param name="GUISet">The state of the GUI.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Friend Sub SetGUI( _
                     ByVal GUISet As GUISet, _
                     Optional ByVal MachineDomainName As String = Nothing)

        Try
            ' Only ConnectedToSSL is filtered, and only during a TCP test. Every other state,
            ' including NotConnectedToSSL, is still applied.
            If mbooTestingTCP = True And GUISet = GUISet.ConnectedToSSL Then
                Return
            End If
            ' The form is raised above other windows on every applied state change, including
            ' ClearMessage.
            Me.TopMost = True
            Select Case GUISet
                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.ClearMessage
                    RaiseMessage("", System.Windows.Forms.HorizontalAlignment.Center)
                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.Null

                    'Reset Connect TabPage
                    Button1.Text = "&Test Connection"
                    Button2.Text = "Test &SSL Connection"
                    'Reset State
                    RaiseMessage("", System.Windows.Forms.HorizontalAlignment.Center)

                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.TryingToConnectToTCP

                    Button1.Text = "Working..."

                    'Set State
                    RaiseMessage("Connecting to AlbeMex server...", System.Windows.Forms.HorizontalAlignment.Center)
                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.TryingToConnectToSSL
                    Button2.Text = "Working..."
                    'Set State
                    RaiseMessage("Connecting to AlbeMex SSL server...", System.Windows.Forms.HorizontalAlignment.Center)
                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.ConnectedToTCP

                    'Reset Connect TabPage
                    Button1.Text = "&Succeeded"
                    'Set State
                    RaiseMessage("Connected to AlbeMex server.", System.Windows.Forms.HorizontalAlignment.Center)

                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.Registered

                    ' Once registered, the registration tab is removed and the first tab is
                    ' selected. The Trial case below adds it back when only two pages remain.
                    TabControl1.TabPages.Remove(TabPage4)
                    TabControl1.SelectedIndex = 0

                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.JustRegistered

                    Label5.Text = "Registration Status : Registered"
                    Button3.Text = "Done"
                    Button3.Enabled = False
                    ' MachineDomainName defaults to Nothing. VB string concatenation treats
                    ' Nothing as empty, so without a name the text starts at " registered".
                    RaiseMessage(MachineDomainName + " registered, Thanks.", System.Windows.Forms.HorizontalAlignment.Center)

                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.FailedToRegister

                    Label5.Text = "Registration Status : Failed"
                    Button3.Text = "Failed"
                    Button3.Enabled = False
                    ' Button3_Click passes no MachineDomainName, so this message starts directly
                    ' with "Failed to register.".
                    RaiseMessage(MachineDomainName + "Failed to register.", "Please call customer service.", System.Windows.Forms.HorizontalAlignment.Center)
                    ' The parent must be a Frame; any other parent makes the cast throw, and the
                    ' error is reported by the Catch below.
                    CType(Me.MdiParent, Frame).ShowSupportHelp()

                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.Trial

                    ' A count of 2 means the registration tab was removed earlier by the
                    ' Registered state, so it is appended again for trial users.
                    If TabControl1.TabPages.Count = 2 Then
                        TabControl1.TabPages.Add(TabPage4)
                    End If

                    Label5.Text = "Registration Status : Trial"
                    RaiseMessage("Connected to AlbeMex server.", System.Windows.Forms.HorizontalAlignment.Center)

                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.NotConnectedToTCP

                    ' The "Try Again" caption appears only when a TCP host is present. With a
                    ' blank host, only the message changes.
                    If TextBox1.Text.Trim <> "" Then
                        Button1.Text = "Failed (&Try Again)"
                    End If
                    RaiseMessage("Not Connected to AlbeMex server.", System.Windows.Forms.HorizontalAlignment.Center)
                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.ConnectedToSSL

                    'Reset Connect TabPage
                    Button2.Text = "&Succeeded"
                    'Set State
                    RaiseMessage("Connected to AlbeMex SSL server.", System.Windows.Forms.HorizontalAlignment.Center)

                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.NotConnectedToSSL

                    If TextBox7.Text.Trim <> "" Then
                        Button2.Text = "Failed (&Try Again)"
                    End If
                    RaiseMessage("Not Connected to AlbeMex SSL server.", System.Windows.Forms.HorizontalAlignment.Center)

                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.TrialHasExpired

                    TabControl1.SelectedTab = TabPage4
                    Label5.Text = "Registration Status : Expired"
                    RaiseMessage("Please buy a AlbeMex Server license.", System.Windows.Forms.HorizontalAlignment.Center)

                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.Proxy1IsOff
                    Button1.Text = "&Off"
                    Button1.Enabled = False
                    RaiseMessage("AlbeMex server connection is turned off.", System.Windows.Forms.HorizontalAlignment.Center)
                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.Proxy2IsOff
                    Button2.Text = "&Off"
                    Button2.Enabled = False
                    RaiseMessage("AlbeMex SSL server connection is turned off.", System.Windows.Forms.HorizontalAlignment.Center)
                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.Proxy1IsOn
                    Button1.Enabled = True
                    Button1.Text = "&Test Connection"
                Case ValreRa.AlbeMex.Server.Admin.Desk.OptionsForm.GUISet.Proxy2IsOn
                    Button2.Enabled = True
                    Button2.Text = "Test &SSL Connection"
                    'Give the user another chance at setting the correct domain host and channel port
                Case GUISet.TestTCP
                    ' "0" in the port box means the channel is off. Any other text, including an
                    ' empty box, counts as on and enables Button1.
                    If TextBox2.Text.Trim = "0" Then
                        SetGUI(GUISet.Proxy1IsOff)
                    Else
                        SetGUI(GUISet.Proxy1IsOn)
                    End If
                Case GUISet.TestSSL
                    ' Same rule for the SSL port: "0" turns Button2 off, and anything else turns
                    ' it on.
                    If TextBox6.Text.Trim = "0" Then
                        SetGUI(GUISet.Proxy2IsOff)
                    Else
                        SetGUI(GUISet.Proxy2IsOn)
                    End If
                Case GUISet.Proxy1NotConfigured
                    RaiseMessage("Administrator channel has not been configured.", System.Windows.Forms.HorizontalAlignment.Center)
                Case GUISet.Proxy2NotConfigured
                    RaiseMessage("SSL administrator channel has not been configured.", System.Windows.Forms.HorizontalAlignment.Center)
                Case Else
                    ' Reached only by a GUISet value outside the defined members. The exception is
                    ' reported by the Catch below, not rethrown.
                    Throw New Exception("Connected As IsConnected case error.")
            End Select

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' OcaButtons1_OK
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OcaButtons1_OK() Handles OcaButtons1.OK
        Try
            ' Edits are pushed into TwoProxy before the base OK handling runs, so OK always acts
            ' on the values saved in State.
            SetProxyState()
            OK_Event()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' OcaButtons1_Cancel
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OcaButtons1_Cancel() Handles OcaButtons1.Cancel
        Try
            ' Cancel skips SetProxyState, so TwoProxy keeps the host and port it had before this
            ' dialog's edits.
            Cancel_Event()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' OcaButtons1_Apply
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OcaButtons1_Apply() Handles OcaButtons1.Apply
        Try
            ' Apply pushes the edits into TwoProxy the same way OK does, before the base apply
            ' logic runs.
            SetProxyState()
            Apply_Event()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' TextBox2_DoubleClick
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TextBox2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.DoubleClick
        Try
            ' Double-clicking restores the default TCP port, the same 888 used as the fallback in
            ' SetTCPproxy. The text change also runs TCP_TextChanged.
            TextBox2.Text = "888"
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' TextBox6_DoubleClick
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TextBox6_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.DoubleClick
        Try
            ' Double-clicking restores 443, matching the SSL fallback in SetHTTPSproxy, and runs
            ' SSL_TextChanged.
            TextBox6.Text = "443"
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' TextBox_MouseEnter
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TextBox_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.MouseEnter
        Try
            ' Only the SSL port box is wired to these hover handlers. The hint depends on its
            ' trimmed text at the moment the mouse enters.
            MouseMessage(CType(sender, TextBox).Text.Trim)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' TextBox_MouseLeave
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TextBox_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.MouseLeave
        Try
            MouseMessage("")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' MouseMessage
    ''' </summary>
    ''' <param name="Text">The text of the port box.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub MouseMessage(ByVal Text As String)
        Try
            ' An empty box clears the message. A value other than "0", for example "443", shows
            ' how to turn the channel off, and "0" shows how to turn it on again.
            If Text = "" Then
                RaiseMessage("", System.Windows.Forms.HorizontalAlignment.Center)
            ElseIf Text <> "0" Then
                RaiseMessage("Input 0 to turn off channel.", System.Windows.Forms.HorizontalAlignment.Center)
            Else
                RaiseMessage("Input channel port number or double-click to turn on channel.", System.Windows.Forms.HorizontalAlignment.Center)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' OptionsForm_CheckP1Connect
    ''' </summary>
    ''' <param name="Check">Receives whether the channel can connect.</param>
    ''' <param name="Proxy1">The TCP proxy.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_CheckP1Connect(ByVal Check As BooleanMessageWrapper, ByVal Proxy1 As ValreRa.NetzFrame.Data.Remoting.Client.Proxy) Handles Me.CheckP1Connect
        Try
            ' Answers the base form's connection check by reading CanConnect from the TCP proxy.
            ' If the cast fails, the error is reported and Check receives nothing.
            Check.Send(CType(Proxy1, WWD_Administration).CanConnect)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' OptionsForm_CheckP2Connect
    ''' </summary>
    ''' <param name="Check">Receives whether the channel can connect.</param>
    ''' <param name="Proxy2">The SSL proxy.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_CheckP2Connect(ByVal Check As BooleanMessageWrapper, ByVal Proxy2 As ValreRa.NetzFrame.Data.Remoting.Client.Proxy) Handles Me.CheckP2Connect
        Try
            ' Same check for Proxy2, which must be the SSL admin client created in
            ' Create_NewProxy2.
            Check.Send(CType(Proxy2, ValreRa.AlbeMex.Server.SSL.Admin.Client.Proxy).CanConnect)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' TabControl1_SelectedIndexChanged
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Try
            ' Selecting the tab at index 2 refreshes the registration status label. Every tab
            ' change, including that one, then clears the status message.
            If TabControl1.SelectedIndex = 2 Then
                'Get state of Server Registration
                RegistrationTabPage_Click()
            End If
            SetGUI(GUISet.ClearMessage)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' RegistrationTabPage_Click
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub RegistrationTabPage_Click()
        Try
            ' Registration data comes from the parent Frame. An Unknown status gets its own fixed
            ' text, and any other status is shown by its enum name through ToString.
            Dim objInfo As ValreRa.NetzFrame.Registration.Info = CType(Me.MdiParent, Frame).RegInfo
            If objInfo.Status <> ValreRa.NetzFrame.Registration.Status.Unknown Then
                Label5.Text = "Registration Status : " + objInfo.Status.ToString
            Else
                Label5.Text = "Registration Status : Unknown"
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Warning_Handler
    ''' </summary>
    ''' <param name="Message">The warning message.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub Warning_Handler(ByVal Message As String) Handles MyBase.Warning
        ' Warnings raised by the base form are received here and produce no display.
        Try

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' OptionsForm_P1_CanConnect
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_P1_CanConnect() Handles Me.P1_CanConnect
        Try
            ' Both CanConnect and Connected show the same TCP success state.
            SetGUI(GUISet.ConnectedToTCP)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' OptionsForm_P1_Connected
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_P1_Connected() Handles Me.P1_Connected
        Try
            ' Same success display as P1_CanConnect; no separate caption exists for an established
            ' link.
            SetGUI(GUISet.ConnectedToTCP)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' OptionsForm_P1_FailedToConnect
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_P1_FailedToConnect() Handles Me.P1_FailedToConnect
        Try
            ' A failed TCP connection sets the "Try Again" caption when a host exists, as in
            ' SetGUI's NotConnectedToTCP case.
            SetGUI(GUISet.NotConnectedToTCP)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' OptionsForm_P1TurnedOff
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_P1TurnedOff() Handles Me.P1TurnedOff
        Try
            ' Turning Proxy1 off disables Button1 and shows the "&Off" caption.
            SetGUI(GUISet.Proxy1IsOff)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' OptionsForm_P2_CanConnect
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_P2_CanConnect() Handles Me.P2_CanConnect
        Try
            ' During a TCP test, SetGUI drops this request because of mbooTestingTCP.
            SetGUI(GUISet.ConnectedToSSL)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' OptionsForm_P2_Connected
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_P2_Connected() Handles Me.P2_Connected
        Try
            ' Dropped the same way while a TCP test is running.
            SetGUI(GUISet.ConnectedToSSL)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' OptionsForm_P2_FailedToConnect
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_P2_FailedToConnect() Handles Me.P2_FailedToConnect
        Try
            ' Not filtered by mbooTestingTCP, so an SSL failure is shown even during a TCP test.
            SetGUI(GUISet.NotConnectedToSSL)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' OptionsForm_P2TurnedOff
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_P2TurnedOff() Handles Me.P2TurnedOff
        Try
            ' Turning Proxy2 off disables Button2 and shows the "&Off" caption.
            SetGUI(GUISet.Proxy2IsOff)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' OptionsForm_BothPsCanConnect
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_BothPsCanConnect() Handles Me.BothPsCanConnect
        ' The combined notices write the message directly instead of going through SetGUI, so they
        ' neither change captions nor raise the form.
        RaiseMessage("Both channels connected.", System.Windows.Forms.HorizontalAlignment.Center)
    End Sub
    ''' <summary>
    ''' OptionsForm_BothPsFailedToConnect
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_BothPsFailedToConnect() Handles Me.BothPsFailedToConnect
        RaiseMessage("Both channels faied to connect.", System.Windows.Forms.HorizontalAlignment.Center)
    End Sub
    ''' <summary>
    ''' OptionsForm_BothPsTurnedOff
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_BothPsTurnedOff() Handles Me.BothPsTurnedOff
        RaiseMessage("Both channels are turned off.", System.Windows.Forms.HorizontalAlignment.Center)
    End Sub
    ''' <summary>
    ''' OptionsForm_P1NotConfigured
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_P1NotConfigured() Handles Me.P1NotConfigured
        ' Same wording as SetGUI's Proxy1NotConfigured case but in the present tense. It goes
        ' straight to the message area.
        RaiseMessage("Administrator channel is not configured.", System.Windows.Forms.HorizontalAlignment.Center)
    End Sub
    ''' <summary>
    ''' OptionsForm_P2NotConfigured
    ''' </summary>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub OptionsForm_P2NotConfigured() Handles Me.P2NotConfigured
        RaiseMessage("SSL administrator channel is not configured.", System.Windows.Forms.HorizontalAlignment.Center)
    End Sub
    ''' <summary>
    ''' TCP_TextChanged
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub TCP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged, TextBox1.TextChanged
        Try

            ' Any edit to the TCP host or port re-evaluates Button1 from the port text, so a port
            ' of "0" keeps the test disabled.
            SetGUI(GUISet.TestTCP)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' SSL_TextChanged
    ''' </summary>
    ''' <param name="sender">The calling object.</param>
    ''' <param name="e">EventArgs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub SSL_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged, TextBox7.TextChanged
        Try
            ' SSL edits are ignored while Proxy2 is turned off, so Button2 keeps its "&Off" state
            ' until the status changes.
            If TwoProxy.P2Status <> ProxyStatus.TurnedOff Then
                SetGUI(GUISet.TestSSL)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' mobjPayDeskProxy_Exception
    ''' </summary>
    ''' <param name="Ex">The exception.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub mobjPayDeskProxy_Exception(ByVal Ex As System.Exception) Handles mobjPayDeskProxy.Exception
        ' Errors and messages from the registration client are relayed unchanged to the form's own
        ' reporting.
        RaiseException(Ex)
    End Sub
    ''' <summary>
    ''' mobjPayDeskProxy_ExceptionMessage
    ''' </summary>
    ''' <param name="ErrorMessage">The error message.</param>
    ''' <param name="ExceptionType">The exception type.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub mobjPayDeskProxy_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjPayDeskProxy.ExceptionMessage
        RaiseException(ErrorMessage, ExceptionType)
    End Sub
    ''' <summary>
    ''' mobjPayDeskProxy_ExceptionMessages
    ''' </summary>
    ''' <param name="ErrorMessages">The error messages.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub mobjPayDeskProxy_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjPayDeskProxy.ExceptionMessages
        RaiseException(ErrorMessages)
    End Sub
    ''' <summary>
    ''' mobjPayDeskProxy_Message
    ''' </summary>
    ''' <param name="What">The message.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub mobjPayDeskProxy_Message(ByVal What As String) Handles mobjPayDeskProxy.Message
        ' One-, two- and three-line messages from the registration client are shown centred, like
        ' the form's own messages.
        RaiseMessage(What, System.Windows.Forms.HorizontalAlignment.Center)

    End Sub
    ''' <summary>
    ''' mobjPayDeskProxy_Message2
    ''' </summary>
    ''' <param name="What">The first line of the message.</param>
    ''' <param name="What2">The second line of the message.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub mobjPayDeskProxy_Message2(ByVal What As String, ByVal What2 As String) Handles mobjPayDeskProxy.Message2
        RaiseMessage(What, What2, System.Windows.Forms.HorizontalAlignment.Center)

    End Sub
    ''' <summary>
    ''' mobjPayDeskProxy_Message3
    ''' </summary>
    ''' <param name="What">The first line of the messagfe.</param>
    ''' <param name="What2">The second line of the message.</param>
    ''' <param name="What3">The third line of the message.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub mobjPayDeskProxy_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjPayDeskProxy.Message3
        RaiseMessage(What, What2, What3, System.Windows.Forms.HorizontalAlignment.Center)
    End Sub

    ''' <summary>
    ''' Warnings from the registration client are received and not displayed.
    ''' </summary>
    Private Sub mobjPayDeskProxy_Warning(ByVal Message As String) Handles mobjPayDeskProxy.Warning
    End Sub

    Private ReadOnly Property PayDeskProxy() As ValreRa.PayDesk.AlbeMex.Admin.Client.Proxy
        Get
            Try
                ' The client is created and opened on first use, then reused. If creation or Open
                ' throws, the error is reported and the getter returns Nothing.
                If mobjPayDeskProxy Is Nothing Then
                    mobjPayDeskProxy = New ValreRa.PayDesk.AlbeMex.Admin.Client.Proxy
                    mobjPayDeskProxy.Open()
                End If
                Return mobjPayDeskProxy
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Button3_Click
    ''' </summary>
    ''' <param name="sender">The calling object</param>
    ''' <param name="e">The eventargs from the calling object.</param>
    ''' <remarks>No Webdocumentation</remarks>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try

            ' Registration needs the machine domain name from the parent Frame's ServerInfo. An
            ' empty name goes straight to the failure display without contacting the registration
            ' client.
            Dim objIS As ServerInfo = CType(Me.MdiParent, Frame).ServerInfo
            If objIS.MachineDomainName <> "" Then

                ' The key typed in TextBox8 is sent trimmed. If PayDeskProxy returned Nothing,
                ' this call throws and the Catch below reports it.
                Dim objRR As RegistrationResult = PayDeskProxy.Register(NetzFrame.Payment.ProductType.ServerWWD, TextBox8.Text.Trim, objIS.MachineDomainName)
                ' A RegKey of "-1" is treated as a refusal from the registration service.
                If objRR.RegKey <> "-1" Then

                    ' The returned keys and the typed key are handed to the parent Frame. Success
                    ' is then judged by the Frame's IsRegistered flag, not by the reply alone.
                    CType(Me.MdiParent, Frame).Registered(objRR.RegKey, objRR.PKey, TextBox8.Text.Trim)
                    ' On success the Registered state removes the registration tab.
                    If CType(Me.MdiParent, Frame).IsRegistered = True Then
                        SetGUI(GUISet.Registered)
                    Else
                        SetGUI(GUISet.FailedToRegister)
                        CType(Me.MdiParent, Frame).ShowSupportHelp()
                    End If
                Else
                    SetGUI(GUISet.FailedToRegister)
                End If
            Else
                SetGUI(GUISet.FailedToRegister)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
End Class
