''' <summary>
''' Serves as the main window of the server admin desk. It builds two remote proxies kept in
''' TwoProxy: Proxy1 for the administration interface and Proxy2 for the SSL admin client. It turns
''' their connection and registration status into the window title, the menu state and an options
''' child form. Connection events from the base form drive the flow: once Proxy1 connects, SetGUI
''' reads the server state and registration info, updates the title and menu, then shows the options
''' form and starts Proxy2. Proxies are normally used only after a Connected check, and almost every
''' member hands its own exceptions to RaiseException.
''' </summary>
Public Class Frame

    ''' <summary>
    ''' Passes the local assembly location to the base constructor before the designer code runs. A
    ''' failure inside InitializeComponent is reported rather than thrown, so construction goes on
    ''' with whatever controls were built.
    ''' </summary>
    Public Sub New()
        MyBase.New(ValreRa.NetzFrame.Assembly.Local.Location)
        'Required by the Windows Form Designer
        Try
            InitializeComponent()
        Catch ex As Exception
            RaiseException(ex)
        End Try
        'Add any initialization after the InitializeComponent() call
        AddHandler MenuItem9.Click, AddressOf MenuItem9_Click
        AddHandler MenuItem16.Click, AddressOf MenuItem16_Click
    End Sub

    ''' <summary>
    ''' Set only by Registered: True when the key written to the server reads back unchanged, False
    ''' when it does not. Exposed through IsRegistered.
    ''' </summary>
    Private mbooIsRegistered As Boolean

    'At Loading
    Private Sub Frame1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' These display names feed every connection status message below, for example
            ' "Administrator failed to connect.".
            Proxy1Name = "Administrator"
            Proxy2Name = "SSL Administrator"
            AddWindowsMenu(True)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Frame_Loaded() Handles MyBase.Loaded
        Try
            ' Runs after Load, so the proxy names are already set. The welcome form is shown
            ' first. SetGUI with only the Proxy1 status then either opens the options form as not
            ' connected, retries ConnectP1, or, if already connected, connects Proxy2.
            ShowChildForm(New WelcomeForm(Me.CallerAssemblyLocation))
            SetGUI(TwoProxy.P1Status)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    'When Connected
    Private Sub Frame_P1_Connected() Handles Me.P1_Connected
        Try
            ' The parameterless overload is the full refresh; it reads StateFromServer and RegInfo
            ' through Proxy1, so it is meant to run once Proxy1 is connected.
            SetGUI()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub Frame_P2_Connected() Handles Me.P2_Connected
        Try
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Frame_CheckP1Connect(ByVal Check As ValreRa.NetzFrame.Data.Com.BooleanMessageWrapper, ByVal Proxy1 As ValreRa.NetzFrame.Data.Remoting.Client.Proxy) Handles Me.CheckP1Connect
        Try
            ' Answers the base form's connectivity probe by casting the generic proxy to the
            ' administration interface and sending its CanConnect result back through the wrapper.
            Check.Send(CType(Proxy1, ValreRa.AlbeMex.Admin.Interface.WWD_Administration).CanConnect)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub Frame_CheckP2Connect(ByVal Check As ValreRa.NetzFrame.Data.Com.BooleanMessageWrapper, ByVal Proxy2 As ValreRa.NetzFrame.Data.Remoting.Client.Proxy) Handles Me.CheckP2Connect
        Try
            ' The same probe for Proxy2, cast to the SSL admin client proxy type; a proxy of
            ' another type makes the cast throw, which is then reported.
            Check.Send(CType(Proxy2, ValreRa.AlbeMex.Server.SSL.Admin.Client.Proxy).CanConnect)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Server-side state read and written through Proxy1. The getter makes no status check; if the
    ''' call fails, the error is reported and the getter returns Nothing. The setter writes only
    ''' while Proxy1 is Connected and otherwise lets SetGUI react to the current status.
    ''' </summary>
    Protected Friend Property StateFromServer() As ValreRa.NetzFrame.Data.HardDrive.State
        Get
            Try
                Return CType(TwoProxy.Proxy1, ValreRa.AlbeMex.Admin.Interface.WWD_Administration).StateFromServer
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
        Set(ByVal Value As ValreRa.NetzFrame.Data.HardDrive.State)
            Try
                If TwoProxy.P1Status = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connected Then
                    CType(TwoProxy.Proxy1, ValreRa.AlbeMex.Admin.Interface.WWD_Administration).StateFromServer() = Value
                Else
                    SetGUI(TwoProxy.P1Status)
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Set
    End Property
    Private Sub Frame_UpdateState(ByVal MultiState As ValreRa.NetzFrame.Data.HardDrive.MultiState) Handles Me.UpdateState
        Try
            ' The MultiState argument is not read; the "Server" entry of the base form's State
            ' collection is pushed to the server instead, the reverse of the copy that SetGUI
            ' makes.
            StateFromServer = [State]("Server")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Friend ReadOnly Property RegInfo() As ValreRa.NetzFrame.Registration.Info
        Get
            Try
                ' If Proxy1 is still Connecting, ConnectP1 is tried first, so a registration query
                ' made early can still succeed. If Proxy1 is not Connected afterwards, SetGUI
                ' reacts to the status and the getter returns Nothing.
                If TwoProxy.P1Status = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connecting Then TwoProxy.ConnectP1()
                If TwoProxy.P1Status = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connected Then
                    Return CType(TwoProxy.Proxy1, ValreRa.AlbeMex.Admin.Interface.WWD_Administration).RegistrationInfo
                Else
                    SetGUI(TwoProxy.P1Status)
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Same pattern as RegInfo but without the connect attempt: only a Connected Proxy1 is queried,
    ''' otherwise the getter returns Nothing.
    ''' </summary>
    Friend ReadOnly Property ServerInfo() As ValreRa.AlbeMex.Admin.Com.ServerInfo
        Get
            Try
                If TwoProxy.P1Status = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connected Then
                    Return CType(TwoProxy.Proxy1, ValreRa.AlbeMex.Admin.Interface.WWD_Administration).ServerInfo
                Else
                    SetGUI(TwoProxy.P1Status)
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Asks the server through Proxy1 to open an HTTPS channel on the given port and host, and
    ''' returns the server's BoolMessage. When Proxy1 is not Connected the function returns Nothing.
    ''' </summary>
    Friend Function OpenHTTPSChannel(ByVal Port As Int16, ByVal DomainHost As String) As ValreRa.NetzFrame.Data.Com.BoolMessage
        Try
            If TwoProxy.P1Status = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connected Then
                Return CType(TwoProxy.Proxy1, ValreRa.AlbeMex.Admin.Interface.WWD_Administration).OpenHTTPSChannel(Port, DomainHost)
            Else
                SetGUI(TwoProxy.P1Status)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Reads Enabled from Proxy2, the SSL admin client, only while Proxy2 is Connected; in every
    ''' other case the getter returns Nothing.
    ''' </summary>
    Friend ReadOnly Property SSLServerEnabled() As ValreRa.NetzFrame.Data.Com.BoolMessage
        Get
            Try
                If TwoProxy.P2Status = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connected Then
                    Return CType(TwoProxy.Proxy2, ValreRa.AlbeMex.Server.SSL.Admin.Client.Proxy).Enabled
                Else
                    SetGUI(TwoProxy.P1Status)
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Sends the connection list to the server through Proxy1; nothing is sent unless Proxy1 is
    ''' Connected.
    ''' </summary>
    Friend Sub UpdateWWDConnections(ByVal WWDConnections As ValreRa.AlbeMex.Connections.WWDConnections)
        Try
            If TwoProxy.P1Status = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connected Then
                CType(TwoProxy.Proxy1, ValreRa.AlbeMex.Admin.Interface.WWD_Administration).Update_WWDConnections(WWDConnections)
            Else
                SetGUI(TwoProxy.P1Status)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    'Set screen GUI
    Friend Sub SetGUI()
        Try
            ' Layout is suspended so the title, menu and options form changes are applied together
            ' before it resumes.
            SuspendLayout()
            State("Server") = StateFromServer 'so that no extra call is done
            ' Passes the fetched RegInfo along, so the registration step and the connection step
            ' share one query result.
            SetGUI(TwoProxy.P1Status, RegInfo)
            ResumeLayout()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub SetGUI(ByVal Status As ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status, ByVal RegInfo As ValreRa.NetzFrame.Registration.Info)
        Try
            ' Registration is applied before connection status. The registration step may disable
            ' the menu or open forms, and the connection step then opens or updates the options
            ' form for the connection state.
            SetGUI(RegInfo.Status)
            SetGUI(Status)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Registered and Trial enable the WW&amp;D menu, while an expired trial and a system error
    ''' disable it. A corrupted registration file changes only the title and leaves the menu as it
    ''' was; any other status strips the bracketed suffix.
    ''' </summary>
    Private Sub SetGUI(ByVal RegistrationStatus As ValreRa.NetzFrame.Registration.Status)
        Try
            Select Case RegistrationStatus
                Case ValreRa.NetzFrame.Registration.Status.Registered
                    ' The title is cut at its first "[" and a new bracket is appended. For
                    ' example, "AlbeMex : Administrator [ System Error ]" becomes
                    ' "AlbeMex : Administrator [ Registered Server ]". The base title must
                    ' therefore never contain "[".
                    Me.Text = CStr(IIf(InStr(Me.Text, "[") > 0, Me.Text.Split("[")(0), Me.Text)).Trim & " [ Registered Server ]"
                    SetMenu(True)
                Case ValreRa.NetzFrame.Registration.Status.Trial
                    ' The trial suffix reads the RegInfo property rather than a parameter, so each
                    ' Trial refresh makes another call through Proxy1. With 30 days left the title
                    ' ends "[ 120 Day Trial Server - 30 Days Left ]".
                    Me.Text = CStr(IIf(InStr(Me.Text, "[") > 0, Me.Text.Split("[")(0), Me.Text)).Trim & " [ 120 Day Trial Server - " & RegInfo.TrialDaysLeft.ToString & " Days Left ]"
                    SetMenu(True)
                Case ValreRa.NetzFrame.Registration.Status.TrialHasExpired
                    Me.Text = CStr(IIf(InStr(Me.Text, "[") > 0, Me.Text.Split("[")(0), Me.Text)).Trim & " [ 120 Day Trial Server - Trial Has Expired ]"
                    SetMenu(False)
                    ' An expired trial opens the options form even if it is closed, then the
                    ' PayDesk child so the user can register.
                    ShowOptionsForm(RegInfo, True)
                    ShowPayDesk()
                Case ValreRa.NetzFrame.Registration.Status.SystemError
                    Me.Text = CStr(IIf(InStr(Me.Text, "[") > 0, Me.Text.Split("[")(0), Me.Text)).Trim & " [ System Error ]"
                    SetMenu(False)
                Case ValreRa.NetzFrame.Registration.Status.RegistrtionFileCorrupted
                    Me.Text = CStr(IIf(InStr(Me.Text, "[") > 0, Me.Text.Split("[")(0), Me.Text)).Trim & " [ Registration File Corrupted ]"
                Case Else
                    ResetMeText()
            End Select
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Drops any bracketed suffix, so "AlbeMex : Administrator [ System Error ]" becomes "AlbeMex :
    ''' Administrator"; a title without "[" is only trimmed.
    ''' </summary>
    Private Sub ResetMeText()
        Try
            Me.Text = CStr(IIf(InStr(Me.Text, "[") > 0, Me.Text.Split("[")(0), Me.Text)).Trim
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Maps a Proxy1 status to a UI action. Running, NotConfigured, Disposed and Disconnected all
    ''' show the options form in its not-connected layout, opening it if needed and skipping server
    ''' state. Connecting retries ConnectP1, and other statuses do nothing.
    ''' </summary>
    Private Sub SetGUI(ByVal Status As ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status, Optional ByVal CheckP2 As Boolean = True)
        Try
            Select Case Status
                Case ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Running, ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.NotConfigured, ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Disposed, ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Disconnected
                    ShowOptionsForm(OptionsForm.GUISet.NotConnectedToTCP, True, False)
                Case ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connected
                    ' With CheckP2 False, a Connected status leaves Proxy2 and the options form
                    ' untouched; every call in this class uses the default True.
                    If CheckP2 Then
                        ' Any Proxy2 status whose enum value is at or above Connecting starts
                        ' ConnectP2, so this test depends on the member order of TwoProxy.Status.
                        If TwoProxy.P2Status >= ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connecting Then
                            TwoProxy.ConnectP2()
                        End If
                        ' OpenOptionsIfClosed is False here, so the options form is updated only
                        ' if it is already the active child, and server state is copied into it.
                        ShowOptionsForm(OptionsForm.GUISet.ConnectedToTCP, False, True)
                    End If
                Case ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connecting
                    TwoProxy.ConnectP1()
            End Select
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Translates a registration status into an options form layout. SystemError maps to Null, and
    ''' any status not listed leaves InitialGUISet at the enum's zero value. The form is touched
    ''' only when the result differs from Null.
    ''' </summary>
    Private Sub ShowOptionsForm(ByVal RegInfo As ValreRa.NetzFrame.Registration.Info, ByVal OpenOptionsIfClosed As Boolean)
        Try
            Dim GetServerState As Boolean = True
            Dim InitialGUISet As OptionsForm.GUISet
            Select Case RegInfo.Status
                Case ValreRa.NetzFrame.Registration.Status.Registered : InitialGUISet = OptionsForm.GUISet.Registered
                Case ValreRa.NetzFrame.Registration.Status.Trial : InitialGUISet = OptionsForm.GUISet.Trial
                Case ValreRa.NetzFrame.Registration.Status.TrialHasExpired : InitialGUISet = OptionsForm.GUISet.TrialHasExpired
                Case ValreRa.NetzFrame.Registration.Status.SystemError
                    InitialGUISet = OptionsForm.GUISet.Null
                    GetServerState = False
            End Select
            If InitialGUISet <> OptionsForm.GUISet.Null Then ShowOptionsForm(InitialGUISet, OpenOptionsIfClosed, GetServerState)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub ShowOptionsForm(ByVal GUISet As OptionsForm.GUISet, ByVal OpenOptionsIfClosed As Boolean, ByVal GetServerState As Boolean)
        Try
            ' An existing options form is recognised only when it is the active MDI child and its
            ' Tag is "OPT". An options form behind another child is not found, so a new one may be
            ' opened.
            Dim fmChild As Form = Me.ActiveMdiChild
            If Not fmChild Is Nothing AndAlso CStr(CType(fmChild, Control).Tag) = "OPT" Then
                ' Server state comes from the base State collection filled by SetGUI; it is not
                ' fetched from the server here.
                If GetServerState Then CType(fmChild, OptionsForm).SetStateFromServer([State]("Server"))
                CType(fmChild, OptionsForm).SetGUI(GUISet)
            Else
                If OpenOptionsIfClosed Then
                    Dim Options As New OptionsForm(Me.CallerAssemblyLocation)
                    ' A new form gets server state only while Proxy1 is Connected, whatever
                    ' GetServerState says.
                    If TwoProxy.P1Status = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connected Then Options.SetStateFromServer([State]("Server"))
                    Options.SetGUI(GUISet)
                    Me.ShowChildForm(Options)
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Friend Sub ShowSupportHelp()
        Try
            ShowChildForm(New ValreRa.NetzFrame.Desk.SupportMDIChild(Me.CallerAssemblyLocation))
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub New_Proxy1() Handles Me.NewProxy1
        Try
            ' Raised by the base form when Proxy1 must be created. Only in the Connecting status
            ' is a proxy built, configured with the host and port held by TwoProxy, opened, and
            ' then stored. Because it is stored after Open, an Open that throws leaves
            ' TwoProxy.Proxy1 unchanged.
            If TwoProxy.P1Status = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connecting Then
                Dim Proxy1 As Server.Admin.Client.Proxy
                Proxy1 = New Server.Admin.Client.Proxy
                Proxy1.Configure(TwoProxy.Proxy1_DomainHost, TwoProxy.Proxy1_ChannelPort)
                Proxy1.Open()
                TwoProxy.Proxy1 = Proxy1
            Else
                SetGUI(TwoProxy.P1Status)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub New_Proxy2() Handles Me.NewProxy2
        Try
            ' Builds Proxy2 the same way from its own host and port. Unlike New_Proxy1, other
            ' statuses are ignored and SetGUI is not called.
            If TwoProxy.P2Status = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connecting Then
                Dim Proxy2 As Server.SSL.Admin.Client.Proxy
                Proxy2 = New Server.SSL.Admin.Client.Proxy
                Proxy2.Configure(TwoProxy.Proxy2_DomainHost, TwoProxy.Proxy2_ChannelPort)
                Proxy2.Open()
                TwoProxy.Proxy2 = Proxy2
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#Region "Menu Responders"
    ''' <summary>
    ''' Enables or disables the first top-level menu whose text contains "WW&amp;D" (the ampersand
    ''' marks the access key). The loop stops at that match, so later items are untouched; if none
    ''' matches, nothing changes.
    ''' </summary>
    Private Sub SetMenu(ByVal Onn As Boolean)
        Try
            Dim MenuItem As MenuItem
            For Each MenuItem In MainMenu1.MenuItems
                If InStr(MenuItem.Text, "WW&D") > 0 Then
                    MenuItem.Enabled = Onn
                    Exit For
                End If
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        Try
            ' RegInfo is fetched from the server on each click, so the options form opens in the
            ' layout for the current registration status.
            ShowOptionsForm(RegInfo, True)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Try
            ShowChildForm(New ValreRa.AlbeMex.Client.Shared.Desk.AboutForm(Me.CallerAssemblyLocation))
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Try
            ShowChildForm(New WWDConnectionsForm(Me.CallerAssemblyLocation))
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Try
            If TwoProxy.P1Status = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connected Then
                ' Shows the server's reply message; without a connection a fixed notice is shown
                ' instead. MenuItem10 and MenuItem17 use the same check.
                RaiseMessage(CType(TwoProxy.Proxy1, ValreRa.AlbeMex.Admin.Interface.WWD_Administration).ResetWrongKeyWarning.Message)
            Else
                RaiseMessage("Not connected to AlbeMex server.")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends the server's list of wrongly sent keys back through the wrapper. It has no Try block,
    ''' so a failed remote call propagates to the code that raised the form's event.
    ''' </summary>
    Private Sub RefreshMessages(ByVal StringsWrapper As ValreRa.NetzFrame.Data.Com.StringsMessageWrapper)
        If TwoProxy.P1Status = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connected Then
            StringsWrapper.Send(CType(TwoProxy.Proxy1, ValreRa.AlbeMex.Admin.Interface.WWD_Administration).WrongKeysSent)
        Else
            RaiseMessage("Not connected to AlbeMex server.")
        End If
    End Sub
    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim fmWrongKeys As New WrongWWDKeysReceivedForm
            ' Of the two RefreshMessages overloads, AddHandler binds the one whose parameter type
            ' matches the signature of this form's RefreshMessages event.
            AddHandler fmWrongKeys.RefreshMessages, AddressOf RefreshMessages
            ShowChildForm(fmWrongKeys)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim fmMessages As New WWDServerMessagesForm
            AddHandler fmMessages.RefreshMessages, AddressOf RefreshMessages
            ShowChildForm(fmMessages)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        Try
            If TwoProxy.P1Status = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connected Then
                RaiseMessage(CType(TwoProxy.Proxy1, ValreRa.AlbeMex.Admin.Interface.WWD_Administration).ClearWrongKeysSent.Message)
            Else
                RaiseMessage("Not connected to AlbeMex server.")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        Try
            Me.Close()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends the server's message list back through the wrapper. Like the other overload, it has no
    ''' Try block of its own.
    ''' </summary>
    Private Sub RefreshMessages(ByVal Boos As ValreRa.NetzFrame.Data.Com.BoolMessagesWrapper)
        If TwoProxy.P1Status = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connected Then
            Boos.Send(CType(TwoProxy.Proxy1, ValreRa.AlbeMex.Admin.Interface.WWD_Administration).Messages)
        Else
            RaiseMessage("Not connected to AlbeMex server.")
        End If
    End Sub
    Private Sub MenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem17.Click
        Try
            If TwoProxy.P1Status = ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy.Status.Connected Then
                ' No return value of ClearMessages is read, so unlike MenuItem10 no server reply
                ' is shown.
                CType(TwoProxy.Proxy1, ValreRa.AlbeMex.Admin.Interface.WWD_Administration).ClearMessages()
            Else
                RaiseMessage("Not connected to AlbeMex server.")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub MenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem18.Click
        Try
            ShowPayDesk()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub ShowPayDesk()
        Try
            ' A value of "-1" is treated as a domain name not yet set, and a warning is raised
            ' instead of opening PayDesk. ServerInfo is read again, through Proxy1, when the form
            ' is filled below.
            Dim MachineDomainName As String = ServerInfo.MachineDomainName
            If MachineDomainName <> "-1" Then
                Dim fmPayDesk As New PayDesk.User.Desk.MDIChild
                ' PayDesk reports a completed purchase through Registered, and its privacy and
                ' support requests open child forms of this frame.
                AddHandler fmPayDesk.Registered, AddressOf Registered
                AddHandler fmPayDesk.ShowPrivacyPolicy, AddressOf ShowPrivacyPolicy
                AddHandler fmPayDesk.ShowSupportHelp, AddressOf ShowSupportHelp
                fmPayDesk.MachineDomainName = ServerInfo.MachineDomainName
                ShowChildForm(fmPayDesk)
            Else
                RaiseException("MachineDomainName has not been configured by service manager.", NetzFrame.Syztem.ExceptionType.Warning)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the key through EncryptedRegistrationKey with PKey and the email address as
    ''' arguments, then reads the property back without arguments. Only an exact match counts as
    ''' success. Success sets the flag and switches the title and menu to Registered without another
    ''' server query. No status check comes first.
    ''' </summary>
    Friend Sub Registered(ByVal RegKey As String, ByVal PKey As String, ByVal RegisteredEmailAddress As String)
        Try
            CType(TwoProxy.Proxy1, ValreRa.AlbeMex.Admin.Interface.WWD_Administration).EncryptedRegistrationKey(PKey, RegisteredEmailAddress) = RegKey
            If CType(TwoProxy.Proxy1, ValreRa.AlbeMex.Admin.Interface.WWD_Administration).EncryptedRegistrationKey = RegKey Then
                mbooIsRegistered = True : Me.SetGUI(NetzFrame.Registration.Status.Registered)
            Else
                mbooIsRegistered = False
                RaiseMessage("Registration failed.", "Please contact support.")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Friend ReadOnly Property IsRegistered() As Boolean
        Get
            Return mbooIsRegistered
        End Get
    End Property

    Private Sub ShowPrivacyPolicy()
        Try
            ShowChildForm(New PrivacyPolicyForm(Me.CallerAssemblyLocation))
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' This handler and the following ones up to P2NotConfigured only report base-form connection
    ''' events as messages built from the proxy names; none of them changes the GUI.
    ''' </summary>
    Private Sub Frame1_BothPsCanConnect() Handles Me.BothPsCanConnect
        Try
            RaiseMessage("Both connections made.")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub Frame1_BothPsTurnedOff() Handles Me.BothPsTurnedOff
        Try
            RaiseMessage("Both connections turned off.")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Frame1_P1_CanConnect() Handles Me.P1_CanConnect
        Try
            RaiseMessage(Me.Proxy1Name & " can connect.")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub Frame1_P1TurnedOff() Handles Me.P1TurnedOff
        Try
            RaiseMessage(Me.Proxy1Name & " turned off.")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub Frame1_P2_CanConnect() Handles Me.P2_CanConnect
        Try
            RaiseMessage(Me.Proxy2Name & " can connect.")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub Frame1_P2TurnedOff() Handles Me.P2TurnedOff
        Try
            RaiseMessage(Me.Proxy2Name & " turned off.")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Frame_P1NotConfigured() Handles Me.P1NotConfigured
        Try
            RaiseMessage(Me.Proxy1Name & " not configured.")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Frame_P2NotConfigured() Handles Me.P2NotConfigured
        Try
            RaiseMessage(Me.Proxy2Name & " not configured.")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' If forwarding the exception throws, the failure is written to the Windows event log instead
    ''' and is not rethrown. Frame_Exception handles the same event, so each Exception event reaches
    ''' RaiseException through both handlers.
    ''' </summary>
    Private Sub TopException(ByVal Ex As System.Exception) Handles Me.Exception
        Try
            RaiseException(Ex, True)
        Catch logEx As Exception
            System.Diagnostics.EventLog.WriteEntry("ValreRa.AlbeMex.Server.Admin.Desk.Frame", logEx.Message, EventLogEntryType.Error)
        End Try
    End Sub

    Private Sub Me_Show_Help(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        Try
            ShowHelp()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        Try
            CloseAll()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Frame_P1_FailedToConnect() Handles Me.P1_FailedToConnect
        Try
            RaiseMessage(Me.Proxy1Name & " failed to connect.")
            ' A Proxy1 failure also opens the options form in its not-connected layout without
            ' server state, while a Proxy2 failure below only raises a message.
            ShowOptionsForm(OptionsForm.GUISet.NotConnectedToTCP, True, False)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub Frame_P2_FailedToConnect() Handles Me.P2_FailedToConnect
        Try
            RaiseMessage(Nothing, Me.Proxy2Name & " failed to connect.")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Frame_PickAProxy() Handles Me.PickAProxy
        Try
            ' When the base form asks for a proxy choice, the full refresh runs, which queries
            ' through Proxy1.
            SetGUI()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub SupportHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem19.Click
        Try
            ShowSupportHelp()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub MenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem21.Click
        Try
            ' Process.Start with a file name opens it with whatever program the shell associates
            ' with its extension; if none exists, the exception is reported.
            System.Diagnostics.Process.Start("valrera_albemex_administrator_smartzsbase_desk.wdzk")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Warning_Handler(ByVal Message As String) Handles Me.Warning
        Try
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub Frame_Exception(ByVal Ex As Exception) Handles Me.Exception
        ' Forwards with the same True flag as TopException, but has no event-log fallback.
        RaiseException(Ex, True)
    End Sub
    Private Sub Frame_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles Me.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub
    Private Sub Frame_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles Me.ExceptionMessages
        Dim Message As String
        ' Each message in the collection is raised on its own as Critical.
        For Each Message In Messages
            RaiseException(Message, NetzFrame.Syztem.ExceptionType.Critical, True)
        Next
    End Sub
    Private Sub Frame_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles Me.ExceptionReflection
        ' The object passed for reflection is not used; only the exception is forwarded.
        RaiseException(Ex, True)
    End Sub
    Private Sub Frame_ExceptionReset(ByVal Mode As ValreRa.NetzFrame.Desk.ErrorMessage) Handles Me.ExceptionReset
        RaiseException(Mode)
    End Sub
    Private Sub Frame_ExceptionURL(ByVal ErrorPageURL As String) Handles Me.ExceptionURL
        RaiseException(ErrorPageURL)
    End Sub
#End Region

End Class
