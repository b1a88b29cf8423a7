Imports System.Runtime.Remoting.Metadata.W3cXsd2001
Imports System.Runtime.Remoting.Metadata
Imports System.Runtime.Remoting
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Http
Imports System.Runtime.Remoting.Channels.Tcp
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.Com
Imports System.ComponentModel.Design
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Data
Imports ValreRa.NetzFrame.Data.Remoting
Imports ValreRa.AlbeMex.Connections
Imports ValreRa.AlbeMex.Admin.Interface
Imports ValreRa.NetzFrame.Registration

''' <summary>
''' HostManager brings a server host up and down and relays everything its helper objects report
''' through the base class's RaiseException, RaiseMessage and RaiseWarning. The constructor loads a
''' State object from the caller location, and that state then feeds the channel setup, the boot
''' sequence and the debug flag. Configure must run before Open, because Open publishes the Host
''' type over the TCP channel that Configure creates. BootHost starts registration checking, opens
''' an admin proxy on the local machine, gives it the state and connections, and starts a service,
''' while CloseHost closes the TCP channel and, if the proxy was opened, its HTTP and HTTPS
''' channels. Registrar events keep the registration status and trial-day count current.
''' </summary>
Public Class HostManager
    Inherits ObjectZ
#Region "Module Level Fields"
    ''' <summary>
    ''' Created by Configure, opened by Open, and closed and cleared by CloseHost; it is declared
    ''' WithEvents so its events reach the relay handlers below.
    ''' </summary>
    Private WithEvents mobjHostChannelWithAdmin As Remoting.Server.TCPMarshalByRefObjectChannel

    ''' <summary>
    ''' Set only in BootHost, so RegistrationExpiredOnMachine reaches a Nothing reference until
    ''' BootHost has run, and that error is relayed through RaiseException.
    ''' </summary>
    Private WithEvents mobjRegistrar As NetzFrame.Registration.Registrar

    ''' <summary>
    ''' Set in BootHost; CloseHost treats a non-Nothing value as the sign that the WWD HTTP and
    ''' HTTPS channels exist and must be closed.
    ''' </summary>
    Private WithEvents mobjAdminProxy As Admin.Client.Proxy
    Private WithEvents mobjProcess As NetzFrame.Syztem.Process

    ''' <summary>
    ''' Refers to the same object as the admin proxy, seen through the WWD_Administration type;
    ''' CloseWWDChannels calls through this reference.
    ''' </summary>
    Private mobjWWD_Administration As WWD_Administration
    ''' <summary>
    ''' Loaded once in the constructor and shared by Configure, BootHost, LaunchDebugger and
    ''' SetSoftwareTrialNotification; BootHost also hands it to the connections object and the admin
    ''' proxy.
    ''' </summary>
    Private mobjState As NetzFrame.Data.HardDrive.State
    Private mobjWWDConnections As WWDConnections
#End Region 'Module Level Fields
    Private mstrLocalAssemblyLocation As String

#Region "Public Events"
    
    'Declared At the ObjectZ
#End Region 'Public Events

#Region " Constructors & Finilizers"
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        Try
            ' If loading the state fails, the error is relayed and the field stays Nothing, so
            ' every later call that reads state fails in turn and is relayed as well.
            mobjState = New NetzFrame.Data.HardDrive.State(CallerLocation)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
#End Region 'Constructors & Finilizers

#Region "Configuration Methods"
    Public Sub Configure(ByVal HostPort As Short)
        Try
            Dim configueration As TcpServerChannelConfig
            ' A ChannelConfig instance is built and used through the TcpServerChannelConfig
            ' variable, so only the port, bind address and filter level are set here.
            configueration = New ChannelConfig

            configueration.Port = HostPort

            ' "-1" is the default that means no bind address was stored; the value is logged
            ' either way, so an unset entry shows as "TCP host bound to : -1" and the channel
            ' keeps its default binding.
            Dim lpBindTo As String = mobjState.Str("ServerChannelConfig", "BindToIP", "-1")
            EventLog.WriteEntry("AlbeMex Server", "TCP host bound to : " & lpBindTo, EventLogEntryType.Information)
            If lpBindTo <> "-1" Then configueration.BindTo = lpBindTo
            ' Low limits remoting deserialization to the basic set of types for calls that come in
            ' over this channel.
            configueration.TypeFilterLevel = TypeFilterLevel.Low

            mobjHostChannelWithAdmin = New Remoting.Server.TCPMarshalByRefObjectChannel
            mobjHostChannelWithAdmin.Configure(configueration)

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns Nothing when the channel was never configured or opening it throws, because the
    ''' error is only relayed and no Return runs after the Catch.
    ''' </summary>
    Public Function Open() As NetzFrame.Data.Com.BoolMessage
        Try
            Return mobjHostChannelWithAdmin.Open(GetType(Host))
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function
#End Region 'Configuration Methods

#Region "Public Properties"
    ''' <summary>
    ''' Filled first by the Check call in BootHost and later overwritten by the registrar's
    ''' CurrentStatus event.
    ''' </summary>
    Private menuRegistrationStatus As NetzFrame.Registration.Status
    Public ReadOnly Property RegistrationStatus() As NetzFrame.Registration.Status
        Get
            Try
                Return menuRegistrationStatus
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get

    End Property
    ''' <summary>
    ''' Changed only by the registrar's TrialDays_Left event, so it reads 0 until that event fires.
    ''' </summary>
    Dim mintTrialDaysLeft As Integer
    Public ReadOnly Property TrialDaysLeft() As Integer
        Get
            Try
                Return mintTrialDaysLeft
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property
    Public Property RegistrationExpiredOnMachine() As Boolean
        Get
            Try
                Return mobjRegistrar.ExpiredOnMachine
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            Try
                mobjRegistrar.ExpiredOnMachine = Value
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Defaults to False when no entry exists; the setter writes to disk at once so the next
    ''' BootHost sees the new value.
    ''' </summary>
    Public Property LaunchDebugger() As Boolean
        Get
            Try
                Return mobjState.Bool("Debug", "LaunchDebugger", False)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            Try
                mobjState.Bool("Debug", "LaunchDebugger") = Value
                mobjState.WriteToDisk()
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Set
    End Property
#End Region 'Public Properties

#Region "Managed Public Methods"
    ''' <summary>
    ''' The order matters: the registrar must be started before Check, and the proxy must be opened
    ''' before state and connections are pushed to it.
    ''' </summary>
    Public Sub BootHost(Optional ByVal RegistrationTestInterval As NetzFrame.Registration.TestInterval = Nothing)
        Try
            If LaunchDebugger Then Debugger.Launch()
            mobjWWDConnections = New WWDConnections(CallerLocation, mobjState)

            ' The machine domain name falls back to "-1" when no value is stored.
            mobjRegistrar = New NetzFrame.Registration.Registrar(CallerLocation, mobjState.Str("Server", "MachineDomainName", "-1", True))

            ' Set the registration pruduct information
            mobjRegistrar.ProductName = "AlbeMex"
            mobjRegistrar.DeviceName = "Server"

            ' Omitting the argument or passing the type's default value both take this branch, so
            ' the registrar is started with only the 120 argument.
            If RegistrationTestInterval = Nothing Then
                mobjRegistrar.Start(120)
            Else
                mobjRegistrar.Start(120, RegistrationTestInterval)
            End If

            ' The status returned for the Host key decides below whether trial notification
            ' settings are copied to the registrar.
            menuRegistrationStatus = mobjRegistrar.Check(Host.PKey)

            If menuRegistrationStatus = NetzFrame.Registration.Status.TRIAL Then SetSoftwareTrialNotification()


            mobjAdminProxy = New Admin.Client.Proxy
            ' The admin proxy always targets this machine's own name on the fixed port 888.
            mobjAdminProxy.Configure(System.Environment.MachineName, 888)
            mobjAdminProxy.Open()

            mobjWWD_Administration = mobjAdminProxy
            mobjWWD_Administration.StateFromServer() = mobjState
            mobjWWD_Administration.Update_WWDConnections(mobjWWDConnections)

            mobjProcess = New NetzFrame.Syztem.Process(CallerLocation)
            ' If the service is already running, mobjProcess_ExceptionMessage reports that case as
            ' a warning and not as an error.
            mobjProcess.Run("net start messenger")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing when the channel was never configured or was already closed, so a second call
    ''' has no effect; when compiled with BeyondWWD the whole body is left out.
    ''' </summary>
    Public Sub CloseHost()

        Try
#If Not BeyondWWD Then
            If mobjHostChannelWithAdmin IsNot Nothing Then
                mobjHostChannelWithAdmin.Close()

                ' The proxy exists only after BootHost has reached its admin step, so the WWD
                ' channels are closed only in that case.
                If mobjAdminProxy IsNot Nothing Then

                    CloseWWDChannels()

                End If

                ' Clearing the field is what makes a repeated CloseHost a no-op.
                mobjHostChannelWithAdmin = Nothing
                Debug.WriteLine("mobjHostChannelWithAdmin was set to nothing.")
            End If
#End If

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Both closes share one Try, so if closing the HTTP channel throws, the HTTPS channel is left
    ''' open and the error is relayed.
    ''' </summary>
    Private Sub CloseWWDChannels()

        Try
            mobjWWD_Administration.CloseHTTPChannel()
            mobjWWD_Administration.CloseHTTPSChannel()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the notification e-mail address and SMTP server from the saved admin options form
    ''' state, and only when that form's checkbox value is True; when it is False the registrar
    ''' keeps its existing settings.
    ''' </summary>
    Private Sub SetSoftwareTrialNotification()
        Try

            Dim lpCenabled As Boolean

            lpCenabled = mobjState.Bool("AdminOptionsForm", "Checkbox2_Checked")

            If lpCenabled Then

                mobjRegistrar.NotifyEmailAddress = mobjState.Str("AdminOptionsForm", "TextBox4_Text")
                mobjRegistrar.NotifySMTPServer = mobjState.Str("AdminOptionsForm", "TextBox5_Text")

            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This handler and the ones below pass each event from the registrar, process, channel and
    ''' proxy unchanged to the matching base-class Raise method; the exceptions are the process
    ''' ExceptionMessage handler and the two registrar handlers that store state.
    ''' </summary>
    Private Sub mobjRegistrar_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles mobjRegistrar.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub
    Private Sub mobjRegistrar_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles mobjRegistrar.ExceptionMessages
        RaiseException(Messages)
    End Sub
    Private Sub mobjRegistrar_ExceptionPage(ByVal ExceptionPageURL As String) Handles mobjRegistrar.ExceptionPage
        RaiseException(ExceptionPageURL)
    End Sub
    Private Sub mobjRegistrar_Message(ByVal What As String) Handles mobjRegistrar.Message
        RaiseMessage(What)
    End Sub


    Private Sub mobjProcess_Message(ByVal What As String) Handles mobjProcess.Message
        RaiseMessage(What)
    End Sub

    Private Sub mobjHostChannelWithAdmin_Exception(ByVal Ex As System.Exception) Handles mobjHostChannelWithAdmin.Exception
        RaiseException(Ex)
    End Sub

    Private Sub mobjHostChannelWithAdmin_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles mobjHostChannelWithAdmin.ExceptionMessage
        RaiseException(ErrorMessage, ExceptionType)
    End Sub

    Private Sub mobjHostChannelWithAdmin_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjHostChannelWithAdmin.ExceptionMessages
        RaiseException(ErrorMessages)
    End Sub

    Private Sub mobjHostChannelWithAdmin_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjHostChannelWithAdmin.ExceptionPage
        RaiseException(ErrorPageURL)
    End Sub

    Private Sub mobjHostChannelWithAdmin_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjHostChannelWithAdmin.ExceptionReflection
        RaiseException(Ex, BustedObjectToReflect)
    End Sub

    Private Sub mobjHostChannelWithAdmin_Message(ByVal What As String) Handles mobjHostChannelWithAdmin.Message
        RaiseMessage(What)
    End Sub

    Private Sub mobjHostChannelWithAdmin_Message2(ByVal What As String, ByVal What2 As String) Handles mobjHostChannelWithAdmin.Message2
        RaiseMessage(What, What2)

    End Sub

    Private Sub mobjHostChannelWithAdmin_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjHostChannelWithAdmin.Message3
        RaiseMessage(What, What2, What3)

    End Sub

    Private Sub mobjProcess_Exception(ByVal Ex As Exception) Handles mobjProcess.Exception
        RaiseException(Ex)
    End Sub

    Private Sub mobjProcess_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles mobjProcess.ExceptionMessage
        Try
            ' A message containing the "already been started" text, as comes from the net start
            ' call when the service is running, is downgraded to a warning; any other message is
            ' relayed as an exception of its original type.
            If InStr(ErrorMessage, "The requested service has already been started") > 0 Then
                RaiseWarning(ErrorMessage)
            Else
                RaiseException(ErrorMessage, ExceptionType)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjProcess_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjProcess.ExceptionMessages
        RaiseException(ErrorMessages)
    End Sub

    Private Sub mobjProcess_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjProcess.ExceptionPage
        RaiseException(ErrorPageURL)
    End Sub

    Private Sub mobjProcess_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjProcess.ExceptionReflection
        RaiseException(Ex, BustedObjectToReflect)
    End Sub

    Private Sub mobjProcess_Message2(ByVal What As String, ByVal What2 As String) Handles mobjProcess.Message2
        RaiseMessage(What, What2)
    End Sub

    Private Sub mobjProcess_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjProcess.Message3
        RaiseMessage(What, What2, What3)
    End Sub

    Private Sub mobjRegistrar_Exception(ByVal Ex As System.Exception) Handles mobjRegistrar.Exception
        RaiseException(Ex)
    End Sub

    Private Sub mobjRegistrar_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjRegistrar.ExceptionReflection
        RaiseException(Ex, BustedObjectToReflect)
    End Sub

    Private Sub mobjRegistrar_Message2(ByVal What As String, ByVal What2 As String) Handles mobjRegistrar.Message2
        RaiseMessage(What, What2)
    End Sub

    Private Sub mobjRegistrar_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjRegistrar.Message3
        RaiseMessage(What, What2, What3)
    End Sub

    ''' <summary>
    ''' This is the only place the trial-day count is updated.
    ''' </summary>
    Private Sub mobjRegistrar_TrialDays_Left(ByVal Days As Integer) Handles mobjRegistrar.TrialDays_Left
        mintTrialDaysLeft = Days
    End Sub

    ''' <summary>
    ''' This replaces whatever status the earlier Check call stored, so RegistrationStatus reports
    ''' the registrar's latest status.
    ''' </summary>
    Private Sub mobjRegistrar_CurrentStatus(ByVal Status As NetzFrame.Registration.Status) Handles mobjRegistrar.CurrentStatus
        menuRegistrationStatus = Status
    End Sub

    Private Sub mobjAdminProxy_Exception(ByVal Ex As System.Exception) Handles mobjAdminProxy.Exception
        RaiseException(Ex)
    End Sub

    Private Sub mobjAdminProxy_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles mobjAdminProxy.ExceptionMessage
        RaiseException(ErrorMessage, ExceptionType)
    End Sub

    Private Sub mobjAdminProxy_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjAdminProxy.ExceptionMessages
        RaiseException(ErrorMessages)
    End Sub

    Private Sub mobjAdminProxy_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjAdminProxy.ExceptionPage
        RaiseException(ErrorPageURL)
    End Sub

    Private Sub mobjAdminProxy_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjAdminProxy.ExceptionReflection
        RaiseException(Ex, BustedObjectToReflect)
    End Sub

    Private Sub mobjAdminProxy_Message(ByVal What As String) Handles mobjAdminProxy.Message
        RaiseMessage(What)
    End Sub

    Private Sub mobjAdminProxy_Message2(ByVal What As String, ByVal What2 As String) Handles mobjAdminProxy.Message2
        RaiseMessage(What, What2)
    End Sub

    Private Sub mobjAdminProxy_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjAdminProxy.Message3
        RaiseMessage(What, What2, What3)
    End Sub

    Private Sub mobjProcess_Warning(ByVal Message As String) Handles mobjProcess.Warning
        RaiseWarning(Message)
    End Sub

#End Region 'Managed Public Methods

End Class
