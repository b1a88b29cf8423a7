' Lets an administrator view and edit a server's WWD connection list and open or close its HTTP
' and HTTPS channels, using the two remoting proxies held by TwoProxy. On load, CheckServerData
' reads the parent Frame's ServerInfo when proxy 1 is connected, and CheckSSLEnabled asks the
' Frame for SSL state based on proxy 2's status. Both feed the private SetGUI switch, which
' enables the connections control and posts status text. Child-control events for testing, adding,
' finding and saving connections or toggling channels go to handlers that check proxy status
' first, and disable the GUI when proxy 1 is not connected. Server replies that carry messages
' pass through mobjMessageCatcher, and its events, like those of both controls, are forwarded to
' the base form's RaiseMessage and RaiseException.
Imports ValreRa.NetzFrame.Desk
Imports ValreRa.NetzFrame.Desk.FormHelpers
Imports ValreRa.NetzFrame.Desk.Controls
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Data.Memory
Imports ValreRa.NetzFrame.Data.Remoting.Client
Imports ValreRa.AlbeMex.Admin.Com
Imports ValreRa.AlbeMex.Admin.Interface
Imports ValreRa.AlbeMex.Admin.Desk.Controls
Imports ValreRa.AlbeMex.Connections


Partial Public NotInheritable Class WWDConnectionsForm

    ''' <summary>
    ''' Receives message lists returned by server calls through Listen and re-raises them as events.
    ''' The handlers near the end of the class turn those events into form messages and exceptions.
    ''' </summary>
    Private WithEvents mobjMessageCatcher As MessageCatcher

    ''' <summary>
    ''' Holds the connection list this form edits. CheckServerData fills it from ServerInfo, the
    ''' connections control replaces it, and UpdateWWDServer sends it to the server.
    ''' CheckServerForWWDConnection adds to it, so it must be set before a key is added or found.
    ''' </summary>
    Private mobjWWDConnections As WWDConnections

    ''' <summary>
    ''' Builds the designer controls only. mobjMessageCatcher stays Nothing here, so only the other
    ''' constructor supports the handlers that call Listen.
    ''' </summary>
    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Passes the caller's assembly location to the base form, then creates the message catcher
    ''' after the designer controls. If InitializeComponent throws, the catcher is never created and
    ''' the error is reported through RaiseException instead of being rethrown.
    ''' </summary>
    Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)

        'This call is required by the Windows Form Designer.
        Try
            InitializeComponent()

            mobjMessageCatcher = New MessageCatcher
            'Add any initialization after the InitializeComponent() call

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Checks HTTP/server data before SSL state, so the SSL status message is raised after the HTTP
    ''' one. CheckServerData may also set the HTTPS port from server state before the SSL check
    ''' updates the channel control.
    ''' </summary>
    Private Sub WWDConnectionsForm_Loaded() Handles MyBase.Loaded
        Try
            'If P1 is connected then look to see if server already has instance
            CheckServerData()

            'If P2 is connected then look to see if server already has instance,
            CheckSSLEnabled()

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the server's state, connection list and HTTP channel status through the parent Frame,
    ''' then sets both controls to match. If proxy 1 is not connected, all channel controls are
    ''' disabled and the connections control is turned off through TCPChannelFailed.
    ''' </summary>
    Private Sub CheckServerData()
        Try
            Cursor.Current = Windows.Forms.Cursors.WaitCursor
            If TwoProxy.P1Status = TwoProxy.Status.Connected Then
                ' Frame posts a message and returns Nothing when the parent is missing. This exit
                ' leaves the wait cursor set, because the reset to Default comes after it.
                Dim lobjFrame As Frame = Frame
                If lobjFrame Is Nothing Then
                    Exit Sub
                End If

                Dim lobjServerInfo As ServerInfo = lobjFrame.ServerInfo

                ' When OK is False, SetGUI(NoServerInfo) resets both controls and then disables
                ' the connections control.
                If lobjServerInfo.OK = True Then
                    SetStateFromServer(lobjServerInfo.StateFromServer)

                    ' The form field and the connections control are both given the list object
                    ' taken from ServerInfo.
                    mobjWWDConnections = lobjServerInfo.WWDConnections
                    WwdConnectionsControl1.WWDConnections = lobjServerInfo.WWDConnections
                    If lobjServerInfo.HTTPChannelIsOpen = True Then
                        ' The port is set before SetGUI so the channel control shows the server's
                        ' port when it switches to the open state.
                        WwdChannelControl1.HTTPChannelPort = lobjServerInfo.HTTPChannelPort
                        WwdChannelControl1.SetGUI(GUISetType.SetHTTPChannelOpen, True)
                        ' OverOne is False here, so the single-text RaiseMessage overload is used.
                        ' CheckSSLEnabled passes True instead.
                        SetGUI(GUISet.HTTPChannelOpen, False)
                    Else
                        WwdChannelControl1.SetGUI(GUISetType.SetHTTPChannelOpen, False)
                        SetGUI(GUISet.HTTPChannelClosed, False)
                    End If
                Else
                    SetGUI(GUISet.NoServerInfo)
                End If
            Else
                WwdChannelControl1.SetGUI(GUISetType.SetDisableAllGuis)
                SetGUI(GUISet.TCPChannelFailed)
            End If
            Cursor.Current = Windows.Forms.Cursors.Default
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reports HTTPS state from proxy 2's status and, when proxy 2 may connect, from the Frame's
    ''' SSLServerEnabled result. If the status matches none of the branches, nothing is changed.
    ''' </summary>
    Private Sub CheckSSLEnabled()
        Try
            Cursor.Current = Windows.Forms.Cursors.WaitCursor
            ' This comparison relies on the declared order of the Status enum: any status whose
            ' value is not below CanConnect goes on to query the Frame.
            If TwoProxy.P2Status >= TwoProxy.Status.CanConnect Then
                If Frame.SSLServerEnabled.Succeeded Then
                    WwdChannelControl1.SetGUI(GUISetType.SetHTTPSChannelOpen, True)
                    SetGUI(GUISet.HTTPSChannelOpen, True)
                Else
                    WwdChannelControl1.SetGUI(GUISetType.SetHTTPSChannelOpen, False)
                    SetGUI(GUISet.HTTPSChannelClosed, True)
                End If
            ElseIf TwoProxy.P2Status = TwoProxy.Status.TurnedOff Then
                SetGUI(GUISet.HTTPSChannelOFF, True)
            ElseIf TwoProxy.P2Status = TwoProxy.Status.NotConfigured Then
                SetGUI(GUISet.HTTPSChannelNotConfigured, True)
            End If
            Cursor.Current = Windows.Forms.Cursors.Default
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the HTTPS channel port from the "TwoProxy" section, key "Proxy2_ChannelPort", passing
    ''' -1 as the fallback argument. A Nothing state is handled like a failed proxy-1 channel, which
    ''' disables the connections control.
    ''' </summary>
    Friend Sub SetStateFromServer(ByVal State As ValreRa.NetzFrame.Data.HardDrive.State)
        Try
            If State Is Nothing = False Then
                WwdChannelControl1.HTTPSChannelPort = State.Int("TwoProxy", "Proxy2_ChannelPort", -1)
            Else
                SetGUI(GUISet.TCPChannelFailed)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Names the display states that SetGUI understands. Null and TCPChannelOpen have no Case in
    ''' SetGUI, so passing them changes nothing.
    ''' </summary>
    Private Enum GUISet
        Null
        TCPChannelOpen
        TCPChannelFailed
        HTTPChannelOpen
        HTTPChannelClosed
        HTTPChannelFailed
        HTTPSChannelOpen
        HTTPSChannelClosed
        HTTPChannelOFF
        HTTPSChannelOFF
        HTTPChannelNotConfigured
        HTTPSChannelNotConfigured
        HTTPSChannelFailed
        NoServerInfo
        Reset
    End Enum

    ''' <summary>
    ''' Maps a display state to the enabled state of the connections control, an optional
    ''' channel-control update, and a centred status message. OverOne = True sends the text through
    ''' the RaiseMessage overload whose first argument is Nothing. False uses the one-text overload.
    ''' For example, SetGUI(HTTPSChannelClosed, True) enables the control and calls
    ''' RaiseMessage(Nothing, "HTTPS channel is closed.", Center).
    ''' </summary>
    Private Sub SetGUI(ByVal GUISet As GUISet, Optional ByVal OverOne As Boolean = False)
        Try
            Select Case GUISet
                ' Only disables the connections control and posts no message. Callers that need
                ' the channel control disabled call SetDisableAllGuis themselves before this.
                Case GUISet.TCPChannelFailed
                    WwdConnectionsControl1.Enabled = False
                Case GUISet.HTTPChannelOpen
                    WwdConnectionsControl1.Enabled = True
                    If OverOne Then
                        RaiseMessage(Nothing, "HTTP channel is open.", HorizontalAlignment.Center)
                    Else
                        RaiseMessage("HTTP channel is open.", HorizontalAlignment.Center)
                    End If
                Case GUISet.HTTPChannelClosed
                    WwdConnectionsControl1.Enabled = True
                    If OverOne Then
                        RaiseMessage(Nothing, "HTTP channel is closed.", HorizontalAlignment.Center)
                    Else
                        RaiseMessage("HTTP channel is closed.", HorizontalAlignment.Center)
                    End If
                ' Unlike the other states, this one leaves the connections control's enabled state
                ' unchanged and ignores OverOne.
                Case GUISet.HTTPChannelFailed
                    RaiseMessage("HTTP channel failed to open.", HorizontalAlignment.Center)
                Case GUISet.HTTPSChannelOpen
                    WwdConnectionsControl1.Enabled = True
                    If OverOne Then
                        RaiseMessage(Nothing, "HTTPS channel is open.", HorizontalAlignment.Center)
                    Else
                        RaiseMessage("HTTPS channel is open.", HorizontalAlignment.Center)
                    End If
                Case GUISet.HTTPSChannelClosed
                    WwdConnectionsControl1.Enabled = True
                    If OverOne Then
                        RaiseMessage(Nothing, "HTTPS channel is closed.", HorizontalAlignment.Center)
                    Else
                        RaiseMessage("HTTPS channel is closed.", HorizontalAlignment.Center)
                    End If
                Case GUISet.HTTPChannelOFF
                    WwdConnectionsControl1.Enabled = True
                    WwdChannelControl1.SetGUI(GUISetType.SetHTTPChannelOFF)
                    If OverOne Then
                        RaiseMessage(Nothing, "HTTP channel is off.", HorizontalAlignment.Center)
                    Else
                        RaiseMessage("HTTP channel is off.", HorizontalAlignment.Center)
                    End If
                Case GUISet.HTTPSChannelOFF
                    WwdConnectionsControl1.Enabled = True
                    WwdChannelControl1.SetGUI(GUISetType.SetHTTPSChannelOFF)
                    If OverOne Then
                        RaiseMessage(Nothing, "HTTPS channel is off.", HorizontalAlignment.Center)
                    Else
                        RaiseMessage("HTTPS channel is off.", HorizontalAlignment.Center)
                    End If
                Case GUISet.HTTPChannelNotConfigured
                    WwdConnectionsControl1.Enabled = True
                    WwdChannelControl1.SetGUI(GUISetType.SetHTTPChannelNotConfigured)
                    If OverOne Then
                        RaiseMessage(Nothing, "HTTP channel has not been configured.", HorizontalAlignment.Center)
                    Else
                        RaiseMessage("HTTP channel has not been configured.", HorizontalAlignment.Center)
                    End If
                Case GUISet.HTTPSChannelNotConfigured
                    WwdConnectionsControl1.Enabled = True
                    WwdChannelControl1.SetGUI(GUISetType.SetHTTPSChannelNotConfigured)
                    If OverOne Then
                        RaiseMessage(Nothing, "HTTPS channel has not been configured.", HorizontalAlignment.Center)
                    Else
                        RaiseMessage("HTTPS channel has not been configured.", HorizontalAlignment.Center)
                    End If

                Case GUISet.HTTPSChannelFailed
                    WwdConnectionsControl1.Enabled = True
                    WwdChannelControl1.SetGUI(GUISetType.SetHTTPSChannelFailed)
                    If OverOne Then
                        RaiseMessage(Nothing, "HTTPS channel failed to connect.", HorizontalAlignment.Center)
                    Else
                        RaiseMessage("HTTPS channel failed to connect.", HorizontalAlignment.Center)
                    End If
                ' Reset runs first because it enables the connections control. The disable after
                ' it is what leaves the control off. Swapping the two lines would leave it
                ' enabled.
                Case GUISet.NoServerInfo
                    SetGUI(GUISet.Reset)
                    WwdConnectionsControl1.Enabled = False
                    RaiseMessage("No information returned from server.", HorizontalAlignment.Center)
                ' Enables the connections control and resets both child controls. NoServerInfo
                ' uses this before disabling.
                Case GUISet.Reset
                    WwdConnectionsControl1.Enabled = True
                    WwdChannelControl1.Reset()
                    WwdConnectionsControl1.Reset()
            End Select
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Tests a connection config on the server through proxy 1. The success flag goes back to the
    ''' connections control through the wrapper before any server messages are shown through the
    ''' catcher. While proxy 1 is down, the wrapper is never sent a value.
    ''' </summary>
    Private Sub WwdConnectionsControl1_TestButton_Click( _
        ByVal DBConnectConfig As DBConnectConfig, _
        ByVal MessageWrapper As BooleanMessageWrapper) _
        Handles WwdConnectionsControl1.TestButton_Click
        Try
            Cursor.Current = Windows.Forms.Cursors.WaitCursor
            If TwoProxy.P1Status = TwoProxy.Status.Connected Then
                Dim lobjM As BoolMessages = CType(TwoProxy.Proxy1, WWD_Administration).TestDBConnection(DBConnectConfig)
                MessageWrapper.Send(lobjM.Succeeded)
                mobjMessageCatcher.Listen(lobjM.Messages)
            Else
                WwdChannelControl1.SetGUI(GUISetType.SetDisableAllGuis)
                SetGUI(GUISet.TCPChannelFailed)
            End If
            Cursor.Current = Windows.Forms.Cursors.Default
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the edited list for a later OK or Apply, and passes it straight to the parent Frame.
    ''' DirectCast throws if the MDI parent is not a Frame, and that exception is caught and
    ''' reported below.
    ''' </summary>
    Private Sub WwdConnectionsControl1_UpdateWWDConnections( _
        ByVal WWDConnections As WWDConnections) _
        Handles WwdConnectionsControl1.UpdateWWDConnections
        Try
            mobjWWDConnections = WWDConnections
            DirectCast(MdiParent, Frame).UpdateWWDConnections(WWDConnections)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' UpdateWWDServer catches its own errors, so OK_Event still runs after a failed server update.
    ''' </summary>
    Private Sub OcaButtons1_OK() Handles OcaButtons1.OK
        Try
            UpdateWWDServer()
            OK_Event()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same order as OK: the server update runs first, then the base Apply event, even when the
    ''' update reports a failure.
    ''' </summary>
    Private Sub OcaButtons1_Apply() Handles OcaButtons1.Apply
        Try
            UpdateWWDServer()
            Apply_Event()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub OcaButtons1_Cancel() Handles OcaButtons1.Cancel
        Try
            Cancel_Event()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the current connection list to the server through proxy 1, passing True as the second
    ''' argument. Success shows the server's message, and failure raises it as an end-user
    ''' exception. With no list loaded it returns without contacting the server or changing the
    ''' cursor.
    ''' </summary>
    Private Sub UpdateWWDServer()
        Try
            If mobjWWDConnections Is Nothing Then
                Exit Sub
            End If
            Cursor.Current = Windows.Forms.Cursors.WaitCursor
            If TwoProxy.P1Status = TwoProxy.Status.Connected Then
                Dim lobjBoolM As BoolMessage = CType(TwoProxy.Proxy1, WWD_Administration).Update_WWDConnections(mobjWWDConnections, True)
                If lobjBoolM.Succeeded Then
                    RaiseMessage(lobjBoolM.Message, HorizontalAlignment.Center)
                Else
                    RaiseException(lobjBoolM.Message, NetzFrame.Syztem.ExceptionType.EndUserException)
                End If
            Else
                WwdChannelControl1.SetGUI(GUISetType.SetDisableAllGuis)
                SetGUI(GUISet.TCPChannelFailed)
            End If
            Cursor.Current = Windows.Forms.Cursors.Default
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the server, through proxy 1, to open an HTTP channel on the given port. The channel
    ''' control's open state follows the Succeeded flag. The server message goes through the
    ''' catcher, and the status line then shows open or failed.
    ''' </summary>
    Private Sub WwdChannelControl1_OpenHTTPChannel( _
      ByVal Port As Short) _
      Handles WwdChannelControl1.OpenHTTPChannel
        Try
            Cursor.Current = Windows.Forms.Cursors.WaitCursor
            If TwoProxy.P1Status = TwoProxy.Status.Connected Then
                RaiseMessage("Opening HTTP channel ...", HorizontalAlignment.Center)
                Dim lobjBoolM As BoolMessage = CType(TwoProxy.Proxy1, WWD_Administration).OpenHTTPChannel(Port)
                mobjMessageCatcher.Listen(lobjBoolM.Message)
                WwdChannelControl1.SetGUI(GUISetType.SetHTTPChannelOpen, lobjBoolM.Succeeded)
                If lobjBoolM.Succeeded Then
                    SetGUI(GUISet.HTTPChannelOpen, False)
                Else
                    SetGUI(GUISet.HTTPChannelFailed, False)
                End If
            Else
                WwdChannelControl1.SetGUI(GUISetType.SetDisableAllGuis)
                SetGUI(GUISet.TCPChannelFailed)
            End If
            Cursor.Current = Windows.Forms.Cursors.Default
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Connects proxy 2 first if it only has CanConnect status. The status is checked again
    ''' afterwards, so a successful ConnectP2 call lets the same click go on to open the channel.
    ''' </summary>
    Private Sub WwdChannelControl1_OpenHTTPS( _
        ByVal Port As Short) _
        Handles WwdChannelControl1.OpenHTTPSChannel
        Try
            Cursor.Current = Windows.Forms.Cursors.WaitCursor
            If TwoProxy.P2Status = TwoProxy.Status.CanConnect Then
                TwoProxy.ConnectP2()
            End If
            If TwoProxy.P2Status = TwoProxy.Status.Connected Then
                RaiseMessage("Enabling HTTPS channel ...", HorizontalAlignment.Center)
                ' The HTTPS channel is opened through the parent Frame, using proxy 2's domain
                ' host and the port given by the control.
                Dim lobjBoolM As BoolMessage = DirectCast(MdiParent, Frame).OpenHTTPSChannel(Port, TwoProxy.Proxy2_DomainHost)
                If lobjBoolM.Succeeded Then
                    SetGUI(GUISet.HTTPSChannelOpen, False)
                Else
                    SetGUI(GUISet.HTTPSChannelFailed, False)
                    ' On failure, the failed display state is set before the message is raised as
                    ' an exception of type Deplorable.
                    RaiseException(lobjBoolM.Message, ExceptionType.Deplorable)
                End If
                WwdChannelControl1.SetGUI(GUISetType.SetHTTPSChannelOpen, lobjBoolM.Succeeded)
                ' The port is written back to the "Server" state after every attempt, successful
                ' or not. SetStateFromServer reads this same key.
                State("Server").Int("TwoProxy", "Proxy2_ChannelPort", -1) = Port
            Else
                ' Reached when proxy 2 is not connected even after the connect attempt. The
                ' channel control is left unchanged.
                SetGUI(GUISet.HTTPSChannelFailed, False)
            End If
            Cursor.Current = Windows.Forms.Cursors.Default
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the HTTP channel through proxy 1. The open flag passed to the control is the inverse
    ''' of success: a successful close gives False, so the control shows closed, while a failed
    ''' close keeps it shown as open.
    ''' </summary>
    Private Sub WwdChannelControl1_CloseHTTPChannel() Handles WwdChannelControl1.CloseHTTPChannel
        Try
            Cursor.Current = Windows.Forms.Cursors.WaitCursor
            If TwoProxy.P1Status = TwoProxy.Status.Connected Then
                RaiseMessage("Closing HTTP channel ...", HorizontalAlignment.Center)
                Dim lobjBoolM As BoolMessage = CType(TwoProxy.Proxy1, WWD_Administration).CloseHTTPChannel()
                RaiseMessage(lobjBoolM.Message, HorizontalAlignment.Center)
                WwdChannelControl1.SetGUI(GUISetType.SetHTTPChannelOpen, Not lobjBoolM.Succeeded)
            Else
                WwdChannelControl1.SetGUI(GUISetType.SetDisableAllGuis)
                SetGUI(GUISet.TCPChannelFailed)
            End If
            Cursor.Current = Windows.Forms.Cursors.Default
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The HTTPS channel is closed through proxy 1 (the proxy whose status is checked here), not
    ''' proxy 2. The control's open flag is the inverse of the Succeeded flag, so a failed close
    ''' keeps it shown as open.
    ''' </summary>
    Private Sub WwdChannelControl1_CloseHTTPSChannel() Handles WwdChannelControl1.CloseHTTPSChannel
        Try
            Cursor.Current = Windows.Forms.Cursors.WaitCursor
            If TwoProxy.P1Status = TwoProxy.Status.Connected Then
                RaiseMessage("Resetting IIS (please wait) ...", HorizontalAlignment.Center)
                Dim lobjBoolM As BoolMessage = CType(TwoProxy.Proxy1, WWD_Administration).CloseHTTPSChannel()
                RaiseMessage(lobjBoolM.Message, HorizontalAlignment.Center)
                Dim lintPort As Short = State("Server").Int("TwoProxy", "Proxy2_ChannelPort", -1)
                WwdChannelControl1.SetGUI(GUISetType.SetHTTPSChannelOpen, Not lobjBoolM.Succeeded)
            Else
                WwdChannelControl1.SetGUI(GUISetType.SetDisableAllGuis)
                SetGUI(GUISet.TCPChannelFailed)
            End If
            Cursor.Current = Windows.Forms.Cursors.Default
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adding a key creates a local entry even when the server has no file or key for it.
    ''' </summary>
    Private Sub WwdConnectionsControl1_AddWWDConnectionCheckServer( _
        ByVal WWDKey As String) _
        Handles WwdConnectionsControl1.AddWWDConnectionCheckServer
        Try
            CheckServerForWWDConnection(WWDKey, True)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Finding a key adds it only if the server already holds a configuration for it.
    ''' </summary>
    Private Sub WwdConnectionsControl1_FindWWDConnectionCheckServer( _
      ByVal WWDKey As String) _
      Handles WwdConnectionsControl1.FindWWDConnectionCheckServer
        Try
            CheckServerForWWDConnection(WWDKey, False)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up a key's connection config on the server through proxy 1 and merges it into
    ''' mobjWWDConnections, then reassigns the list to the control so the display refreshes. For key
    ''' "Sales" with NoWWDKey and AddifNotFound True, the added entry is a DBConnectInitZFile named
    ''' "Sales.wwd.ini".
    ''' </summary>
    Private Sub CheckServerForWWDConnection( _
        ByVal WWDKey As String, _
        ByVal AddifNotFound As Boolean)
        Try
            Cursor.Current = Windows.Forms.Cursors.WaitCursor
            If TwoProxy.P1Status = TwoProxy.Status.Connected Then
                Dim lobjDBCReturn As DBConnectConfigReturn = CType(TwoProxy.Proxy1, WWD_Administration).WWDConnection(WWDKey)
                Select Case lobjDBCReturn.WWDKeyError
                    Case ErrorType.None
                        ' A config found on the server is added with the server's DBConnectConfig
                        ' and True as the third argument. The locally created entries below omit
                        ' that argument.
                        mobjWWDConnections.Add(WWDKey, lobjDBCReturn.DBConnectConfig, True)
                    Case ErrorType.NoINIFile
                        If AddifNotFound Then
                            mobjWWDConnections.Add(WWDKey, New DBConnectInitZFile(WWDKey & ".wwd.ini"))
                        End If
                    Case ErrorType.NoWWDKey
                        If AddifNotFound Then
                            mobjWWDConnections.Add(WWDKey, New DBConnectInitZFile(WWDKey & ".wwd.ini"))
                        End If
                    ' Any other error value is reported as an exception, but the control is still
                    ' refreshed on the next line.
                    Case Else
                        Dim lobjX As New Exception("lobjDBCReturn.WWDKeyError case error.")
                        RaiseException(lobjX)
                End Select
                WwdConnectionsControl1.WWDConnections = mobjWWDConnections
            Else
                WwdChannelControl1.SetGUI(GUISetType.SetDisableAllGuis)
                SetGUI(GUISet.TCPChannelFailed)
            End If
            Cursor.Current = Windows.Forms.Cursors.Default
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the admin proxy only when proxy 1's status is CanConnect. The new proxy is stored in
    ''' TwoProxy only after Configure and Open both return, so a failure leaves the existing Proxy1
    ''' in place.
    ''' </summary>
    Private Sub Create_NewProxy1() Handles MyBase.NewProxy1
        Try
            If TwoProxy.P1Status = TwoProxy.Status.CanConnect Then
                'Open Channel 1 to Admin
                Dim lobjProxy1 As New Server.Admin.Client.Proxy
                lobjProxy1.Configure(TwoProxy.Proxy1_DomainHost, TwoProxy.Proxy1_ChannelPort)
                lobjProxy1.Open()
                TwoProxy.Proxy1 = lobjProxy1
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as Create_NewProxy1, for the SSL admin proxy on proxy 2's host and port.
    ''' </summary>
    Private Sub Create_NewProxy2() Handles MyBase.NewProxy2
        Try
            If TwoProxy.P2Status = TwoProxy.Status.CanConnect Then
                'Open Channel 2 to SSL Admin
                Dim lobjProxy2 As New Server.SSL.Admin.Client.Proxy
                lobjProxy2.Configure(TwoProxy.Proxy2_DomainHost, TwoProxy.Proxy2_ChannelPort)
                lobjProxy2.Open()
                TwoProxy.Proxy2 = lobjProxy2
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the supplied proxy in TwoProxy before the check, so it stays stored even when
    ''' CanConnect returns False. The result goes back to the caller through the wrapper.
    ''' </summary>
    Private Sub Check_P1Connect(ByVal Check As BooleanMessageWrapper, ByVal Proxy1 As Proxy) Handles MyBase.CheckP1Connect
        Try
            TwoProxy.Proxy1 = Proxy1
            Check.Send( _
                CType(TwoProxy.Proxy1, WWD_Administration).CanConnect _
            )
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same as Check_P1Connect, but it casts to the SSL admin proxy type to ask whether it can
    ''' connect.
    ''' </summary>
    Private Sub Check_P2Connect(ByVal Check As BooleanMessageWrapper, ByVal Proxy2 As Proxy) Handles MyBase.CheckP2Connect
        Try
            TwoProxy.Proxy2 = Proxy2
            Check.Send( _
                CType(TwoProxy.Proxy2, Server.SSL.Admin.Client.Proxy).CanConnect _
            )
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Warning_Handler(ByVal Message As String) Handles MyBase.Warning
        Try
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Form_P1_Can_Connect() Handles MyBase.P1_CanConnect
        RaiseMessage("Administrator can connect.", HorizontalAlignment.Center)
    End Sub

    ''' <summary>
    ''' After a proxy-1 connection, the server data is loaded again so the controls match the newly
    ''' reachable server.
    ''' </summary>
    Private Sub Form_P1_Connected() Handles MyBase.P1_Connected
        Try
            RaiseMessage("Administrator connected.", HorizontalAlignment.Center)
            CheckServerData()
        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

    Private Sub Form_P1_FailedToConnect() Handles MyBase.P1_FailedToConnect
        RaiseMessage("Administrator failed to connect.", HorizontalAlignment.Center)
    End Sub

    Private Sub Form_P1TurnedOff() Handles MyBase.P1TurnedOff
        RaiseMessage("Administrator channel is turned off.", HorizontalAlignment.Center)
    End Sub

    Private Sub Form_P2_CanConnect() Handles MyBase.P2_CanConnect
        RaiseMessage("SSL Server administrator can connect.", HorizontalAlignment.Center)
    End Sub

    ''' <summary>
    ''' A Static local in an instance method keeps its value across calls for this form. The first
    ''' Connected event for proxy 2 is silent, and later ones post the message.
    ''' </summary>
    Private Sub Form_P2_Connected() Handles MyBase.P2_Connected
        Static InitialSSLCheck As Boolean
        If InitialSSLCheck Then
            RaiseMessage("SSL Server administrator connected.", HorizontalAlignment.Center)
        End If
        InitialSSLCheck = True
    End Sub

    Private Sub Form_P2_FailedToConnect() Handles MyBase.P2_FailedToConnect
        RaiseMessage("SSL Server administrator failed to connect.", HorizontalAlignment.Center)
    End Sub

    Private Sub Form_P2TurnedOff() Handles MyBase.P2TurnedOff
        RaiseMessage("SSL Server administrator channel is turned off.", HorizontalAlignment.Center)
    End Sub

    ''' <summary>
    ''' The handlers from here to the end of the forwarding block pass each child-control and
    ''' message-catcher event unchanged to the base form's matching RaiseMessage or RaiseException
    ''' overload.
    ''' </summary>
    Private Sub WwdChannelControl1_ExceptionMessage( _
        ByVal Message As String, _
        ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) _
        Handles WwdChannelControl1.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub

    Private Sub WwdChannelControl1_Message(ByVal What As String) Handles WwdChannelControl1.Message
        RaiseMessage(What, HorizontalAlignment.Center)
    End Sub

    Private Sub WwdConnectionsControl1_ExceptionMessage( _
        ByVal Message As String, _
        ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) _
        Handles WwdConnectionsControl1.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub

    Private Sub WwdConnectionsControl1_Message(ByVal What As String) Handles WwdConnectionsControl1.Message
        RaiseMessage(What, HorizontalAlignment.Center)
    End Sub

    Private Sub mobjMessageCatcher_ExceptionMessage( _
        ByVal Message As String, _
        ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) _
        Handles mobjMessageCatcher.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub

    Private Sub mobjMessageCatcher_Message(ByVal What As String) Handles mobjMessageCatcher.Message
        RaiseMessage(What, HorizontalAlignment.Center)
    End Sub

    Private Sub mobjMessageCatcher_ExceptionMessages( _
        ByVal Messages As System.Collections.Specialized.StringCollection) Handles mobjMessageCatcher.ExceptionMessages
        RaiseException(Messages)
    End Sub

    Private Sub mobjMessageCatcher_ExceptionURL(ByVal ErrorPageURL As String) Handles mobjMessageCatcher.ExceptionPage
        RaiseException(ErrorPageURL)
    End Sub

    ''' <summary>
    ''' Two- and three-text messages keep their parts separate by using the multi-argument
    ''' RaiseMessage overloads with centred alignment.
    ''' </summary>
    Private Sub mobjMessageCatcher_Message2(ByVal What As String, ByVal What2 As String) Handles mobjMessageCatcher.Message2
        RaiseMessage(What, What2, HorizontalAlignment.Center)
    End Sub

    Private Sub mobjMessageCatcher_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjMessageCatcher.Message3
        RaiseMessage(What, What2, What3, HorizontalAlignment.Center)
    End Sub

    Private Sub WwdConnectionsControl1_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles WwdConnectionsControl1.ExceptionMessages
        RaiseException(Messages)
    End Sub

    Private Sub WwdConnectionsControl1_ExceptionReflection( _
        ByVal Ex As System.Exception, _
        ByVal BustedObjectToReflect As Object) _
        Handles WwdConnectionsControl1.ExceptionReflection
        RaiseException(Ex, BustedObjectToReflect)
    End Sub

    Private Sub WwdConnectionsControl1_ExceptionURL(ByVal ErrorPageURL As String) Handles WwdConnectionsControl1.ExceptionURL
        RaiseException(ErrorPageURL)
    End Sub

    Private Sub mobjMessageCatcher_Exception(ByVal Ex As System.Exception) Handles mobjMessageCatcher.Exception
        RaiseException(Ex)
    End Sub

    Private Sub mobjMessageCatcher_ExceptionReflection( _
        ByVal Ex As System.Exception, _
        ByVal BustedObjectToReflect As Object) _
        Handles mobjMessageCatcher.ExceptionReflection
        RaiseException(Ex, BustedObjectToReflect)
    End Sub

    Private Sub WwdChannelControl1_Exception(ByVal Ex As System.Exception) Handles WwdChannelControl1.Exception
        RaiseException(Ex)
    End Sub

    Private Sub WwdConnectionsControl1_Exception(ByVal Ex As System.Exception) Handles WwdConnectionsControl1.Exception
        RaiseException(Ex)
    End Sub

    Private Sub WwdChannelControl1_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles WwdChannelControl1.ExceptionMessages
        RaiseException(Messages)
    End Sub

    Private Sub WwdChannelControl1_ExceptionReflection( _
        ByVal Ex As System.Exception, _
        ByVal BustedObjectToReflect As Object) _
        Handles WwdChannelControl1.ExceptionReflection
        RaiseException(Ex, BustedObjectToReflect)
    End Sub

    Private Sub WwdChannelControl1_ExceptionURL(ByVal ErrorPageURL As String) Handles WwdChannelControl1.ExceptionURL
        RaiseException(ErrorPageURL)
    End Sub

    ''' <summary>
    ''' Defers to the base loading logic; any exception from it is reported through RaiseException,
    ''' not thrown to the caller.
    ''' </summary>
    Protected Overrides Sub ImLoaded()
        Try
            MyBase.ImLoaded()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gives the MDI parent as a Frame. When the parent is Nothing, or the cast throws, the getter
    ''' posts a message or exception and falls through, returning Nothing. CheckServerData tests for
    ''' that result.
    ''' </summary>
    Private ReadOnly Property Frame() As Frame
        Get
            Try
                Dim lobjFrame As Frame = DirectCast(MdiParent, Frame)
                If lobjFrame Is Nothing = False Then
                    Return lobjFrame
                End If
                RaiseMessage("Frame not accessable.", HorizontalAlignment.Center)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property

    Private Sub Form_P1NotConfigured() Handles MyBase.P1NotConfigured
        Try
            RaiseMessage("Administrator channel not configured.", HorizontalAlignment.Center)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Form_P2NotConfigured() Handles MyBase.P2NotConfigured
        Try
            RaiseMessage("SSL administrator channel not configured.", HorizontalAlignment.Center)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the form and its controls once it has closed. Any error while disposing is reported
    ''' through RaiseException.
    ''' </summary>
    Private Sub WWDConnectionsForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Try
            Me.Dispose()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

End Class
