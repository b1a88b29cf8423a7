' Runs the AlbeMex server as a Windows service: Main hands one Service instance to the service
' control manager, which then calls OnStart and OnStop. OnStart reads start arguments for a
' test-registration switch and an administration port. It then configures, opens and boots a
' HostManager in that order, and shows a tray icon naming the port. Messages and errors raised by
' the HostManager are written to the event log. Exceptions go through RaiseException, which stops
' reporting once OnStop sets mbooStopping.
Option Explicit On 

Imports System.ServiceProcess
Imports System.Configuration.Install
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Registration
Imports ValreRa.AlbeMex.Server.Base
Imports System.Reflection
Imports System.Resources
Imports System.Drawing
Imports ValreRa.AlbeMex.Server.Manager

Public NotInheritable Class Service
    Inherits System.ServiceProcess.ServiceBase

#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'UserService overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' The main entry point for the process
    <MTAThread()> _
    Public Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ServicesToRun = New System.ServiceProcess.ServiceBase() {New Service}

        ' ServiceBase.Run does not return until the service has stopped, and the array holds a
        ' single service, so this process hosts only AlbeMex.
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents EventLog1 As System.Diagnostics.EventLog

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.EventLog1 = New System.Diagnostics.EventLog
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Service
        '
        Me.CanHandlePowerEvent = True
        Me.CanPauseAndContinue = True
        Me.CanShutdown = True
        Me.ServiceName = "AlbeMex"
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

#End Region

#Region "Private Instance Fields"
    ''' <summary>
    ''' Created in OnStart and hidden and disposed in OnStop.
    ''' </summary>
    Private WithEvents micoSystemTrayIcon As System.Windows.Forms.NotifyIcon
    ''' <summary>
    ''' WithEvents ties the Handles methods below to whichever HostManager this field holds; OnStop
    ''' sets it to Nothing after closing the host, which detaches them.
    ''' </summary>
    Private WithEvents mobjHostManager As HostManager
    ''' <summary>
    ''' While True, RaiseException neither logs nor hands on exceptions.
    ''' </summary>
    Private mbooStopping As Boolean
#End Region
    Protected Overloads Overrides Sub OnStart(ByVal args() As String)
        Try
            Dim bTestReg As Boolean
            ' Default administration port, kept when no hostport argument is given or when its
            ' value fails to convert.
            Dim i16Port As Int16 = 888
            ' Arguments are lowercased and matched by substring, so TestReg or -HostPort:900 also
            ' count; with several hostport arguments, the last one processed wins.
            For Each s As String In args
                If InStr(s.ToLower, "testreg") > 0 Then
                    bTestReg = True
                End If
                If InStr(s.ToLower, "hostport") > 0 Then
                    Dim sPortSpliter() As Char = {":"c}
                    ' The port is the second piece of the split on colons: hostport:9000 gives
                    ' hostport and 9000, so the port is 9000.
                    Dim sPort As String = s.Split(sPortSpliter)(1)
                    Try
                        ' CShort accepts only -32768 to 32767, so hostport:70000 or hostport:abc
                        ' throws here and the port falls back to 888.
                        i16Port = CShort(sPort)
                    Catch ex As System.Exception
                        i16Port = 888
                        EventLog.WriteEntry("ValreRa.AlbeMex.Service", "Port integer conversion error, port set to default value.", EventLogEntryType.Error)
                    End Try
                End If
            Next s
            Dim sApplicationLocation As String = ValreRa.NetzFrame.Assembly.Local.Location
            mobjHostManager = New HostManager(sApplicationLocation)
            mobjHostManager.Configure(i16Port)
            mobjHostManager.Open()
            ' The testreg switch only changes the interval passed to BootHost.
            If bTestReg = False Then
                mobjHostManager.BootHost(TestInterval.None)
            Else
                mobjHostManager.BootHost(TestInterval.Default60Minutes)
            End If
            ' From here on, relative paths resolve against the application location instead of the
            ' directory the service was started in.
            System.Environment.CurrentDirectory = sApplicationLocation
            WriteInfo("Started in directory : " & sApplicationLocation)
            micoSystemTrayIcon = New System.Windows.Forms.NotifyIcon
            ' The icon comes from the AlbeMex.Server resource set of this assembly; a missing
            ' resource set throws and ends up in the outer Catch.
            Dim resManager As New ResourceManager("AlbeMex.Server", System.Reflection.Assembly.GetExecutingAssembly())
            micoSystemTrayIcon.Icon = DirectCast(resManager.GetObject("1.ico"), Icon)
            micoSystemTrayIcon.Visible = True
            Dim sMessage As String = "Administration channel is running on port : " & i16Port.ToString()
            micoSystemTrayIcon.Text = sMessage
            WriteInfo(sMessage)
        Catch exp As System.Exception
            ' Start failures are reported rather than rethrown, so OnStart returns normally even
            ' when the host did not come up.
            RaiseException(exp)
        End Try
    End Sub
    Protected Overrides Sub OnStop()
        Try
            ' Set before CloseHost so that exceptions the host raises while closing are ignored by
            ' RaiseException.
            mbooStopping = True
            mobjHostManager.CloseHost()
            mobjHostManager = Nothing
            micoSystemTrayIcon.Text = "AlbeMex Server has stopped."
            micoSystemTrayIcon.Visible = False
            micoSystemTrayIcon.Dispose()
            WriteInfo("AlbeMex Server has stopped.")
        Catch exc As System.Exception
            RaiseException(exc)
        End Try
        Me.Dispose()
    End Sub
#Region " Write Message Logic "
    ''' <summary>
    ''' Routine messages use the source "AlbeMex Server". Port and handler failures are
    ''' logged under "ValreRa.AlbeMex.Service".
    ''' </summary>
    Private Sub WriteError(ByVal Message As String)
        EventLog.WriteEntry("AlbeMex Server", Message, EventLogEntryType.Error)
    End Sub
    Private Sub WriteInfo(ByVal Message As String)
        EventLog.WriteEntry("AlbeMex Server", Message, EventLogEntryType.Information)
    End Sub
#End Region
#Region "mobjHostManager_Event Handlers"
    Private Sub mobjHostManager_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ExceptionType) Handles mobjHostManager.ExceptionMessage
        ' Any message that contains this phrase is logged as the Messenger hint instead of its
        ' original text.
        If InStr(Message, "System error 1058 has occurred.") > 0 Then
            Message = "Please enable Messenger Service to allow network notification feature."
        End If
        WriteError(Message)
    End Sub
    Private Sub mobjHostManager_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles mobjHostManager.ExceptionMessages
        ' Each message in the collection becomes its own error entry.
        For Each sMessage As String In Messages
            WriteError(sMessage)
        Next
    End Sub
    ''' <summary>
    ''' Handles the ExceptionPage event by logging the page address as an error.
    ''' </summary>
    Private Sub mobjHostManager_ExceptionURL(ByVal ErrorPageURL As String) Handles mobjHostManager.ExceptionPage
        WriteError(ErrorPageURL)
    End Sub
    Private Sub mobjHostManager_Message(ByVal What As String) Handles mobjHostManager.Message
        WriteInfo(What)
    End Sub
    Private Sub mobjHostManager_Exception(ByVal Ex As System.Exception) Handles mobjHostManager.Exception
        RaiseException(Ex)
    End Sub
#End Region

    ''' <summary>
    ''' Logs the exception message and then passes the exception to Xception.Handler, but only while
    ''' the service is not stopping. If either step throws, that second error is written under the
    ''' ValreRa.AlbeMex.Service source instead of propagating to OnStart, OnStop or the event
    ''' handlers.
    ''' </summary>
    Private Sub RaiseException(ByVal ex As Exception)
        Try
            If Not mbooStopping Then
                WriteError(ex.Message)
                Xception.Handler(ex)
            End If
        Catch exx As Exception
            EventLog.WriteEntry("ValreRa.AlbeMex.Service", exx.Message, EventLogEntryType.Error)
        End Try
    End Sub

End Class
