#Region "Imports"

Imports System
Imports System.Environment
Imports System.Diagnostics
Imports System.IO
Imports System.Web
Imports System.Web.Mail
Imports System.Security.Cryptography.X509Certificates
Imports System.Diagnostics.EventLog
Imports ValreRa.NetzFrame.Data.Remoting
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Notification
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Data
Imports ValreRa.NetzFrame.Registration
Imports ValreRa.NetzFrame.Assembly
Imports ValreRa.NetzFrame.Payment
Imports ValreRa.NetzFrame.Data.Memory
Imports ValreRa.AlbeMex.Connections
Imports ValreRa.AlbeMex.Admin.Interface
Imports ValreRa.AlbeMex.Admin.Com

#End Region

#Region "Public Class Server"

''' <summary>
''' Remotable administration object: it derives from MarshalByRefObject and implements
''' WWD_Administration through private members, so callers reach those members only through the
''' interface. That is also why code inside the class casts Me to WWD_Administration to call them.
''' Fields marked Shared hold the state, the connections, the HTTP channel and the message list, and
''' every Host instance in the process sees the same values. The helper objects declared WithEvents
''' belong to each instance.
''' </summary>
Public NotInheritable Class Host
    Inherits MarshalByRefObject
    Implements WWD_Administration

#Region "Attributes"

#Region "Encrypted"

#Region "Public"

#Region "Shared"

    'AlbeMex connections
    Private Shared sobjWWDConnections As WWDConnections
    Private mintDaysLeftOnTrial As Integer
    ''' <summary>
    ''' Shared result list. The Messages property creates it on first use and ClearMessages drops
    ''' it. Every AddMessage call appends to it and sets Succeeded to False.
    ''' </summary>
    Private Shared sobjMessages As BoolMessages
    ''' <summary>
    ''' Stays Nothing until OpenHTTPChannel builds a channel. CloseHTTPChannel sets it back to
    ''' Nothing after closing an open channel.
    ''' </summary>
    Private Shared sobjHTTPChannel As ValreRa.NetzFrame.Data.Remoting.Server.HTTPMarshalByRefObjectChannel
    ''' <summary>
    ''' Shared configuration store. The first constructor builds it from the assembly location, and
    ''' the State setter replaces it.
    ''' </summary>
    Private Shared sobjState As State
    ''' <summary>
    ''' Holds -1 until OpenHTTPChannel records a port. The port is recorded after the first Open
    ''' attempt whether or not that attempt succeeded, and ServerInfo reports it.
    ''' </summary>
    Private Shared sintHTTPChannelPort As Short = -1
    ''' <summary>
    ''' Filled by the RegistrationKey setter from Registrar.Check once a key has been registered.
    ''' </summary>
    Private menuRegistrationStatus As Status
    ''' <summary>
    ''' Created and opened on first use by the WrongWWDKeyLog property. ReceivedWrongKey and
    ''' ClearWrongKeysSent then use this field directly.
    ''' </summary>
    Private mobjWrongWWDKeyLog As WrongWWDKeyLog

    ''' <summary>
    ''' Set True only when the last Open attempt succeeded, or when OpenHTTPChannel finds the
    ''' channel already open. Only CloseHTTPChannel sets it back to False after closing an open
    ''' channel. HTTPChannelIsOpen and ServerInfo report this flag, not a live check of the channel.
    ''' </summary>
    Private Shared sbooHTTPChannelIsOpen As Boolean

    Private mobjExceptions As System.Collections.Specialized.StringCollection

    Private mstruCreditCardInfo As CreditCardInfo

#End Region

#End Region

#Region "Private"

    ''' <summary>
    ''' Declared WithEvents, so the mobjDBServer_* handlers below receive its events.
    ''' TestDBConnection replaces it on every call, and each new server is wired to the same
    ''' handlers.
    ''' </summary>
    Private WithEvents mobjDBServer As ValreRa.NetzFrame.Data.base.Server

#End Region

#End Region

    ''' <summary>
    ''' Built by CloseHTTPSChannel to run a command. Its events feed the mobjCMDProcess_* handlers.
    ''' </summary>
    Private WithEvents mobjCMDProcess As ValreRa.NetzFrame.Syztem.Process
    ''' <summary>
    ''' ReceivedWrongKey creates a new instance for each notification mail. The mobjEmail_* handlers
    ''' receive its events.
    ''' </summary>
    Private WithEvents mobjEmail As Email
    ''' <summary>
    ''' Created lazily by the Registrar property. Its Exception and Warning events are handled
    ''' below.
    ''' </summary>
    Private WithEvents mobjRegistrar As Registrar
    ''' <summary>
    ''' Created in the constructor. Every RaiseException overload ends in a call on this object.
    ''' </summary>
    Private WithEvents mobjMessageCatcher As MessageCatcher
    ''' <summary>
    ''' Created lazily by the KeepSSLAlive property. Its events reach the mobjKeepSSLAlive_*
    ''' handlers.
    ''' </summary>
    Private WithEvents mobjKeepSSLAlive As KeepSSLAlive

    ''' <summary>
    ''' Assembly location used as a plain string prefix for paths, such as the key file name in
    ''' OpenHTTPChannel. It is also passed to State, WWDConnections, Registrar, WrongWWDKeyLog and
    ''' Email.
    ''' </summary>
    Private mstrLocation As String

#End Region

#Region "Constructors"

    '########################################################

    'Version 2.5 Constructor
    '
    '= 
    '
    'Date : 07/18/2007

    '########################################################
    Public Sub New()

        MyBase.New()

        Try

            ' Every instance reads the location, but the shared State and connections below are
            ' built only by the first instance. Later instances reuse them.
            mstrLocation = ValreRa.NetzFrame.Assembly.Local.Location

            If sobjState Is Nothing Then

                ' State must exist before the connections, because WWDConnections receives it as
                ' an argument.
                sobjState = New State(mstrLocation)

            End If

            If sobjWWDConnections Is Nothing Then

                sobjWWDConnections = New WWDConnections(mstrLocation, sobjState)

            End If

            ' Every RaiseException overload calls this catcher, so error reporting in the other
            ' members depends on it being set here.
            mobjMessageCatcher = New MessageCatcher

        Catch ex As Exception

            ' Constructor failures are only reported, so the instance is still returned to the
            ' caller.
            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

#End Region

#Region "Properties"

#Region "Public"

#Region "Shared"

    ''' <summary>
    ''' Always answers True, which lets a remote client test that the object can be reached and
    ''' called at all.
    ''' </summary>
    Private ReadOnly Property CanConnect() As Boolean Implements WWD_Administration.CanConnect
        Get

            Return True

        End Get
    End Property

#End Region

#End Region

#Region "Private"

    '########################################################

    ' Class property
    ' 
    ' = 
    '
    'Date : 08/16/2007

    '########################################################
    Private ReadOnly Property Registrar() As Registrar

        Get

            ' Lazy creation: the first access builds, names and starts the registrar with the
            ' machine domain name read from State, where "-1" is the default. Later accesses
            ' return the same instance. On an exception the getter returns Nothing.
            Try

                If mobjRegistrar Is Nothing Then

                    mobjRegistrar = New Registrar(mstrLocation, _
                                                  sobjState.Str("Server", _
                                                                "MachineDomainName", _
                                                                "-1", _
                                                                True))

                    mobjRegistrar.ProductName = "AlbeMex"
                    mobjRegistrar.DeviceName = "Server"

                    mobjRegistrar.Start(120, True)

                End If

                Return mobjRegistrar

            Catch ex As Exception

                DirectCast(Me, WWD_Administration).RaiseException(ex)

            End Try

        End Get

    End Property

    ''' <summary>
    ''' The getter returns the shared State. The setter ignores Nothing. Otherwise it replaces the
    ''' shared State, rebuilds its ActiveWWDConnections section from the current connections and,
    ''' unless WriteToDisk is False, saves it.
    ''' </summary>
    Private Property State(Optional ByVal WriteToDisk As Boolean = True) As State Implements WWD_Administration.StateFromServer

        Get

            Return sobjState

        End Get

        Set(ByVal value As State)

            Try

                If Not value Is Nothing Then

                    sobjState = value

                    ' Synchronising before WriteToDisk makes the saved file carry the current
                    ' connection list instead of the one that came with the incoming State.
                    SynchConnectionState()

                    If WriteToDisk Then sobjState.WriteToDisk()

                End If

            Catch ex As Exception

                DirectCast(Me, WWD_Administration).RaiseException(ex)

            End Try

        End Set

    End Property

    ''' <summary>
    ''' Rebuilds the ActiveWWDConnections section: it deletes the whole section, then writes one
    ''' entry per connection key with the value "*". For example, keys A and B produce A=* and B=*,
    ''' and an empty KeyList leaves the section empty.
    ''' </summary>
    Private Sub SynchConnectionState()

        Dim strKey As String
        Dim strKeys() As String

        Try

            sobjState.Delete("ActiveWWDConnections")

            strKeys = sobjWWDConnections.KeyList

            For Each strKey In strKeys

                sobjState.Str("ActiveWWDConnections", strKey) = "*"

            Next

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Looks up one key in the shared connections. The password is decrypted in memory only when
    ''' the lookup reports ErrorType.None, so a result that carries a key error also keeps its
    ''' password encrypted.
    ''' </summary>
    Private ReadOnly Property DBConnectConfig(ByVal WWDKey As String) As DBConnectConfigReturn Implements WWD_Administration.WWDConnection

        Get

            Try

                ' Each call keeps its own result, so concurrent callers never receive another key's config.
                Dim objDBCFR As DBConnectConfigReturn = sobjWWDConnections.DBConnectConfig(WWDKey, True)

                ' A lookup can return no config at all, so the decrypt step is skipped when there
                ' is nothing to decrypt.
                If Not objDBCFR.DBConnectConfig Is Nothing Then

                    Debug.Write("Host DBConnectConfig password before DeCryptPasswordInMemory." & vbCrLf)

                    If objDBCFR.WWDKeyError = ErrorType.None Then objDBCFR.DBConnectConfig.DeCryptPasswordInMemory()

                    Debug.Write("Host DBConnectConfig password after DeCryptPasswordInMemory." & vbCrLf)

                End If

                Return objDBCFR

            Catch ex As Exception

                DirectCast(Me, WWD_Administration).RaiseException(ex)

            End Try

        End Get

    End Property

    '########################################################

    ' Class property
    ' 
    ' = 
    '
    'Date : 08/16/2007

    '########################################################
    Private ReadOnly Property WWDConnections() As WWDConnections

        Get

            ' Returns the shared connections object itself, not a copy. After this call the shared
            ' set holds decrypted passwords until Update_WWDConnections encrypts an incoming set
            ' again.
            Try

                Dim objWWDConnections As WWDConnections

                objWWDConnections = sobjWWDConnections

                ' Decrypt passwords in memory.

                ' AlbeMex admin otherwise they will be sent
                ' back encrypted and encrypted again when sent.
                objWWDConnections.DeCryptPasswordsInMemory()

                Return objWWDConnections

            Catch ex As Exception

                DirectCast(Me, WWD_Administration).RaiseException(ex)

            End Try

        End Get

    End Property

    '########################################################

    ' Class property
    ' 
    ' = What the administrator desk reads of the server in one call.

    '########################################################
    Private ReadOnly Property ServerInfo() As ServerInfo Implements WWD_Administration.ServerInfo

        Get

            ' A fresh ServerInfo is built on every call. OK becomes True only if every assignment
            ' before it succeeds; otherwise the object is returned with OK left unset.
            Dim objServerInfo As New ServerInfo

            Try

                objServerInfo.MachineDomainName = sobjState.Str("Server", "MachineDomainName", "-1", True)
                objServerInfo.StateFromServer = sobjState
                ' Going through the property decrypts the shared connections' passwords in memory
                ' as a side effect.
                objServerInfo.WWDConnections = Me.WWDConnections
                objServerInfo.HTTPChannelIsOpen = sbooHTTPChannelIsOpen
                objServerInfo.HTTPChannelPort = sintHTTPChannelPort
                objServerInfo.OK = True

            Catch ex As Exception

                DirectCast(Me, WWD_Administration).RaiseException(ex)

            End Try

            Return objServerInfo

        End Get

    End Property

    ''' <summary>
    ''' Accepts a new connection set only when its DataMode is Local. With FromRemote True (the
    ''' default) the set is encrypted and saved. With FromRemote False it only replaces the
    ''' in-memory set. A Nothing argument is thrown and caught, giving Succeeded False and the
    ''' message "WWDConnections Is Nothing".
    ''' </summary>
    Private Function Update_WWDConnections(ByVal WWDConnections As WWDConnections, _
                                           Optional ByVal FromRemote As Boolean = True) As BoolMessage _
                                           Implements WWD_Administration.Update_WWDConnections

        ' BoolMessage is filled field by field without New, so it starts with Succeeded False and
        ' an empty Message.
        Dim bmReturn As BoolMessage

        Try

            Debug.Write("Update_WWDConnections - From Remote : " & FromRemote.ToString & vbCrLf)

            If Not WWDConnections Is Nothing Then

                If WWDConnections.DataMode = DataMode.Local Then

                    ' Read-only connections are neither taken nor encrypted.
                    sobjWWDConnections = WWDConnections

                    ' Encrypting before WriteToDisk means the file receives encrypted passwords.
                    ' The shared set stays encrypted in memory until the WWDConnections property
                    ' decrypts it again.
                    If FromRemote Then sobjWWDConnections.EnCryptPasswordsInMemory()

                    If FromRemote Then sobjWWDConnections.WriteToDisk()

                    bmReturn.Succeeded = True
                    bmReturn.Message = "OK"

                Else

                    bmReturn.Succeeded = False
                    bmReturn.Message = "AlbeMex Key data connections are read-only."

                End If

            Else

                Throw New Exception("WWDConnections Is Nothing")

            End If

        Catch ex As Exception

            bmReturn.Succeeded = False
            bmReturn.Message = ex.Message

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

        Return bmReturn

    End Function

    ''' <summary>
    ''' Switches the shared connections back to WWDKey mode in memory only; nothing is written to
    ''' disk here.
    ''' </summary>
    Private Function ResetDataMode() As BoolMessage Implements WWD_Administration.ResetDataMode

        Dim bmReturn As BoolMessage

        Try

            sobjWWDConnections.DataMode = DataMode.WWDKey

            bmReturn.Succeeded = True
            bmReturn.Message = "OK"

        Catch ex As Exception

            bmReturn.Succeeded = False
            bmReturn.Message = ex.Message

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

        Return bmReturn

    End Function

    ''' <summary>
    ''' Clears the shared message list, then records one verdict. Events raised while the database
    ''' server is being built or tested are added to the same list, so the result can hold more
    ''' lines than the single OK or failure text.
    ''' </summary>
    Private Function TestDBConnection(ByVal DBConnectConfig As DBConnectConfig) As BoolMessages _
                                      Implements WWD_Administration.TestDBConnection

        Try

            ' Reading Messages through the interface creates the list if ClearMessages dropped it.
            ' The lines below use sobjMessages directly and depend on this.
            DirectCast(Me, WWD_Administration).Messages.Messages.Clear()

            If DBConnectConfig.Enabled Then

                ' The password is encrypted in memory before the config is handed to the database
                ' server object.
                DBConnectConfig.EnCryptPasswordInMemory()

                mobjDBServer = New ValreRa.NetzFrame.Data.base.Server(DBConnectConfig)

                If mobjDBServer.CanConnect Then

                    ' Setting Succeeded here overrides any False that event handlers set through
                    ' AddMessage while the server was being built.
                    sobjMessages.Succeeded = True
                    sobjMessages.Messages.Add("OK")

                Else

                    sobjMessages.Succeeded = False
                    sobjMessages.Messages.Add("Failed to connect to database server.")

                End If

            Else

                sobjMessages.Succeeded = False
                sobjMessages.Messages.Add("Database connection disabled.")

            End If

            ' Returns the shared list object, so a later call that clears or adds messages changes
            ' what this result holds.
            Return sobjMessages

        Catch ex As Exception

            sobjMessages.Succeeded = False
            sobjMessages.Messages.Add("System Error : " & ex.Message)

            DirectCast(Me, WWD_Administration).RaiseException(ex)

            Return sobjMessages

        End Try

    End Function

    ''' <summary>
    ''' If a channel exists and is open, the method only reports it as open. Otherwise it needs the
    ''' key file, then builds, configures and opens a new channel for the Stub type. If the open
    ''' fails because the channel is already registered or the socket is in use, it closes and opens
    ''' once more. On success it enables the Stub with the argument 32766. Failures go to the
    ''' message catcher and come back in the returned BoolMessage.
    ''' </summary>
    Private Function OpenHTTPChannel(ByVal HTTPChannelPort As Short) As BoolMessage _
                                     Implements WWD_Administration.OpenHTTPChannel

        Dim booReopen As Boolean
        Dim bmReturn As BoolMessage
        Dim objChannelConfig As HttpServerChannelConfig
        Dim strBindToIP As String
        Dim strKeyFile As String
        Dim bmOpen As BoolMessage
        Dim strError As String

        Try

            ' A channel made by an attempt that failed to open is made again.
            If sobjHTTPChannel Is Nothing OrElse Not sbooHTTPChannelIsOpen Then

                Try

                    ' The path is plain concatenation with the location. A missing file throws
                    ' before any channel is created, so sobjHTTPChannel keeps whatever value it
                    ' had before.
                    strKeyFile = mstrLocation & "ValreRa.AlbeMex.128.dat"

                    If Not System.IO.File.Exists(strKeyFile) Then

                        strError = "Error on AlbeMex Server : " & _
                                   System.Environment.MachineName & _
                                   vbCrLf & _
                                   strKeyFile & _
                                   " does not exist."
                        strError &= vbCrLf & "Please create a Trusted Encryption key file using the AlbeMex Service Manager."
                        strError &= vbCrLf & "Look for Create New Key File button on Manage tab "
                        strError &= "and copy file to clients installation directory."

                        Throw New Exception(strError)

                    End If

                    sobjHTTPChannel = New ValreRa.NetzFrame.Data.Remoting.Server.HTTPMarshalByRefObjectChannel

                    objChannelConfig = New ChannelConfig

                    objChannelConfig.Listen = True
                    objChannelConfig.ExclusiveAddressUse = True
                    objChannelConfig.UseIpAddress = False

                    ' "-1" is the default that means no BindTo is set. The log entry is written
                    ' before that check, so "-1" is logged when no address is configured.
                    strBindToIP = sobjState.Str("ServerChannelConfig", "BindToIP", "-1")

                    EventLog.WriteEntry("AlbeMex Server", _
                                        "HTTP server bound to : " & strBindToIP, _
                                        EventLogEntryType.Information)

                    If strBindToIP <> "-1" Then objChannelConfig.BindTo = strBindToIP

                    objChannelConfig.EncryptionKeyPathFileName = strKeyFile
                    objChannelConfig.Port = HTTPChannelPort
                    ' TypeFilterLevel.Low limits remoting deserialization to the low level set of
                    ' types.
                    objChannelConfig.TypeFilterLevel = System.Runtime.Serialization.Formatters.TypeFilterLevel.Low

                    sobjHTTPChannel.Configure(objChannelConfig)

                    bmOpen = sobjHTTPChannel.Open(GetType(Stub))

                    Debug.Write("Succeeded : " & bmOpen.Succeeded.ToString & " Message:" & bmOpen.Message)

                    ' The port is recorded after the first Open attempt, before its result is
                    ' checked.
                    sintHTTPChannelPort = HTTPChannelPort

                    ' Recognises the two retry cases by matching the error text of the first Open.
                    ' Any other failure text skips the close and second open.
                    If InStr(bmOpen.Message, "The channel http is already registered") > 0 Then
                        booReopen = True
                    ElseIf InStr(bmOpen.Message, "Only one usage of each socket address (protocol/network address/port) is normally permitted") > 0 Then
                        booReopen = True
                    End If

                    If booReopen Then

                        sobjHTTPChannel.Close()

                        bmOpen = sobjHTTPChannel.Open(GetType(Host))

                    End If

                    ' After a retry this holds the result of the second Open, not the first.
                    sbooHTTPChannelIsOpen = bmOpen.Succeeded

                    ' The Stub answers once its channel is open, as KeepSSLAlive enables the SSL Stub.
                    If sbooHTTPChannelIsOpen Then Call New Stub().Enable(32766)

                    ' A failed open is reported to the catcher as text, and bmOpen is still
                    ' returned with Succeeded False.
                    If Not sbooHTTPChannelIsOpen Then DirectCast(Me, WWD_Administration).RaiseException(bmOpen.Message)

                    Return bmOpen

                Catch ex As Exception

                    ' Errors from this block, including the missing key file, leave through the
                    ' Return at the end of the method.
                    bmReturn.Message = ex.Message
                    bmReturn.Succeeded = False

                    DirectCast(Me, WWD_Administration).RaiseException(ex)

                End Try

            Else

                ' The reported port is the one requested in this call, which can differ from the
                ' port of the channel that is actually open.
                bmReturn.Message = "HTTP Channel " & HTTPChannelPort.ToString & " is open."
                bmReturn.Succeeded = True

                sbooHTTPChannelIsOpen = True

            End If

        Catch ex As Exception

            bmReturn.Message = ex.Message
            bmReturn.Succeeded = False

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

        Return bmReturn

    End Function

    ''' <summary>
    ''' Every branch reports success. Only an open channel is actually closed and released, so the
    ''' next OpenHTTPChannel builds a new one. A channel that exists but is not open keeps its
    ''' reference; OpenHTTPChannel rebuilds it anyway because the open flag is False.
    ''' </summary>
    Private Function CloseHTTPChannel() As BoolMessage Implements WWD_Administration.CloseHTTPChannel

        Dim bmReturn As BoolMessage

        Try

            Dim bmClose As BoolMessage

            If Not sobjHTTPChannel Is Nothing Then

                If sbooHTTPChannelIsOpen Then

                    sobjHTTPChannel.Close()

                    sbooHTTPChannelIsOpen = False

                    sobjHTTPChannel = Nothing

                    bmClose.Succeeded = True
                    bmClose.Message = "HTTP Channel is closed."

                Else

                    bmClose.Succeeded = True
                    bmClose.Message = "HTTP Channel is closed."

                End If

            Else

                bmClose.Succeeded = True
                bmClose.Message = "HTTP Channel is closed."

            End If

            Return bmClose

        Catch ex As Exception

            bmReturn.Message = ex.Message
            bmReturn.Succeeded = False

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

        Return bmReturn

    End Function

    ''' <summary>
    ''' Delegates to the lazily created KeepSSLAlive, whose own result is returned unchanged.
    ''' </summary>
    Private Function OpenHTTPSChannel(ByVal Port As Short, ByVal DomainHost As String) As BoolMessage _
                                      Implements WWD_Administration.OpenHTTPSChannel

        Dim bmReturn As BoolMessage

        Try

            Return Me.KeepSSLAlive.Open(Port, DomainHost)

        Catch ex As Exception

            bmReturn.Message = ex.Message
            bmReturn.Succeeded = False

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

        Return bmReturn

    End Function

    ''' <summary>
    ''' Closes the SSL helper, then launches iisreset through the Process helper, whose events feed
    ''' the mobjCMDProcess_* handlers. Success is reported once the command has been launched,
    ''' without checking what the command returned.
    ''' </summary>
    Private Function CloseHTTPSChannel() As BoolMessage Implements WWD_Administration.CloseHTTPSChannel

        Dim bmReturn As BoolMessage

        Try

            Me.KeepSSLAlive.Close()

            mobjCMDProcess = New ValreRa.NetzFrame.Syztem.Process

            mobjCMDProcess.Run("iisreset", False, ProcessWindowStyle.Normal)

            bmReturn.Message = "OK"
            bmReturn.Succeeded = True

        Catch ex As Exception

            bmReturn.Message = ex.Message
            bmReturn.Succeeded = False

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

        Return bmReturn

    End Function

    ''' <summary>
    ''' Reports the stored flag only; it does not ask the channel for its state.
    ''' </summary>
    Private ReadOnly Property HTTPChannelIsOpen() As Boolean Implements WWD_Administration.HTTPChannelIsOpen

        Get

            Try

                Return sbooHTTPChannelIsOpen

            Catch ex As Exception

                DirectCast(Me, WWD_Administration).RaiseException(ex)

            End Try

        End Get

    End Property

    ''' <summary>
    ''' Lists the key names written into the ActiveWWDConnections section by SynchConnectionState.
    ''' </summary>
    Private ReadOnly Property ActiveWWDConnections() As String()

        Get

            Try

                Return sobjState.ElementList("ActiveWWDConnections")

            Catch ex As Exception

                DirectCast(Me, WWD_Administration).RaiseException(ex)

            End Try

        End Get

    End Property

    '########################################################

    ' Class property
    ' 
    ' = 
    '
    'Date : 08/17/2007

    '########################################################
    Private ReadOnly Property WrongWWDKeyLog() As WrongWWDKeyLog

        Get

            ' The log is opened once, on first access. ReceivedWrongKey and ClearWrongKeysSent
            ' rely on that by using mobjWrongWWDKeyLog directly right after calling this property.
            Try

                If mobjWrongWWDKeyLog Is Nothing Then

                    mobjWrongWWDKeyLog = New WrongWWDKeyLog(mstrLocation)
                    mobjWrongWWDKeyLog.Open()

                End If

                Return mobjWrongWWDKeyLog

            Catch ex As Exception

                DirectCast(Me, WWD_Administration).RaiseException(ex)

            End Try

        End Get

    End Property

    ''' <summary>
    ''' Every wrong key is logged and saved. Notifications go out only while WrongWWDKeyWarningOn is
    ''' True, and the flag is then switched off. So three wrong keys in a row give three log entries
    ''' but one round of notices, until ResetWrongKeyWarning turns the flag on again.
    ''' </summary>
    Private Sub ReceivedWrongKey(ByVal WrongWWDKeySent As String) Implements WWD_Administration.ReceivedWrongKey

        Try

            Me.WrongWWDKeyLog.Add(WrongWWDKeySent)

            mobjWrongWWDKeyLog.WriteToDisk()

            If sobjState.Bool("Server", "WrongWWDKeyWarningOn") Then

                If sobjState.Bool("AdminOptionsForm", "Checkbox1_Checked") Then

                    If sobjState.Str("AdminOptionsForm", "TextBox3_Text") <> "" Then

                        ' Double quotes are removed from the configured target name so that it
                        ' stays a single quoted argument of the net send command.
                        Dim strNetSend As String = "net send """ & _
                                                   sobjState.Str("AdminOptionsForm", "TextBox3_Text").Replace("""", "") & _
                                                   """ AlbeMex is receiving wrong AlbeMex Key(s)."

                        ' Runs without waiting for the command to finish, so a failing net send
                        ' does not stop the e-mail step below.
                        Shell(strNetSend, AppWinStyle.MinimizedFocus, False, -1)

                    End If

                End If

                If sobjState.Bool("AdminOptionsForm", "Checkbox2_Checked") Then

                    If sobjState.Str("AdminOptionsForm", "TextBox4_Text") <> "" Then

                        Dim strFrom As String

                        strFrom = System.Environment.MachineName & "@" & _
                                  ValreRa.NetzFrame.Syztem.Environment.UserDomain.ToLower() & ".local"

                        strFrom = strFrom.Replace(" "c, "-"c)

                        mobjEmail = New Email(mstrLocation)

                        ' The mail settings come from the text fields stored for the admin options
                        ' form.
                        mobjEmail.SendAsHTML("AlbeMex.Server.WrongKeysSent.html", _
                                             sobjState.Str("AdminOptionsForm", "TextBox5_Text"), _
                                             sobjState.Str("AdminOptionsForm", "TextBox4_Text"), _
                                             strFrom, _
                                             "AlbeMex : Wrong WWD Keys Sent.", _
                                             MailPriority.High, _
                                             Nothing)

                    End If

                End If

                ' The flag is cleared even when neither the net send nor the mail option is
                ' enabled. It is then saved so that the setting survives a restart.
                sobjState.Bool("Server", "WrongWWDKeyWarningOn") = False

                sobjState.WriteToDisk()

            End If

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Turns the wrong-key notifications back on and saves the state, so the next wrong key
    ''' triggers notices again.
    ''' </summary>
    Private Function ResetWrongKeyWarning() As BoolMessage Implements WWD_Administration.ResetWrongKeyWarning

        Dim bmReturn As BoolMessage

        Try

            sobjState.Bool("Server", "WrongWWDKeyWarningOn") = True

            sobjState.WriteToDisk()

            bmReturn.Succeeded = True
            bmReturn.Message = "OK"

        Catch ex As Exception

            bmReturn.Succeeded = False
            bmReturn.Message = ex.Message

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

        Return bmReturn

    End Function

    ''' <summary>
    ''' Removes one key from the ActiveWWDConnections section in memory; the state is not written to
    ''' disk here.
    ''' </summary>
    Private Sub DeleteWWDConnection(ByVal Key As String)

        Try

            sobjState.Delete("ActiveWWDConnections", Key)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Removes the whole WrongWWDKey section that ReceivedWrongKey fills, then saves the log.
    ''' </summary>
    Private Function ClearWrongKeysSent() As BoolMessage Implements WWD_Administration.ClearWrongKeysSent

        Dim bmReturn As BoolMessage

        Try

            Me.WrongWWDKeyLog.Delete("WrongWWDKey")

            mobjWrongWWDKeyLog.WriteToDisk()

            bmReturn.Succeeded = True
            bmReturn.Message = "OK"

        Catch ex As Exception

            bmReturn.Succeeded = False
            bmReturn.Message = ex.Message

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

        Return bmReturn

    End Function

    Private ReadOnly Property WrongKeysSent() As String() Implements WWD_Administration.WrongKeysSent

        Get

            Try

                ' Reads the same WrongWWDKey section that ReceivedWrongKey adds to and
                ' ClearWrongKeysSent deletes.
                Return Me.WrongWWDKeyLog.SectionArray("WrongWWDKey", True)

            Catch ex As Exception

                DirectCast(Me, WWD_Administration).RaiseException(ex)

            End Try

        End Get

    End Property

    ''' <summary>
    ''' Closes the HTTP channel first, then the HTTPS channel, through the interface. The
    ''' BoolMessage each call returns is ignored here.
    ''' </summary>
    Private Sub CloseWWDChannels()

        Try

            DirectCast(Me, WWD_Administration).CloseHTTPChannel()
            DirectCast(Me, WWD_Administration).CloseHTTPSChannel()

            Debug.Write("Closed AlbeMex Channels." & vbCrLf)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Reading this property has a side effect: the statuses TrialExpired, Invalid and Unregistered
    ''' close both channels before the info is returned. Any other status leaves the channels as
    ''' they are.
    ''' </summary>
    Private ReadOnly Property RegistrationInfo() As Info Implements WWD_Administration.RegistrationInfo

        Get

            Dim booCloseChannels As Boolean

            Try

                ' The registrar checks the key stored in the shared PKey property, which reads it
                ' from the settings store.
                Dim objInfo As Info = Registrar.Info(PKey)

                If objInfo.Status = Status.TrialExpired Then
                    booCloseChannels = True
                ElseIf objInfo.Status = Status.Invalid Then
                    booCloseChannels = True
                ElseIf objInfo.Status = Status.Unregistered Then
                    booCloseChannels = True
                End If

                Debug.Write("Host Registration Status : " & objInfo.Status.ToString & vbCrLf)
                Debug.Write("Host Registration TrailDaysLeft : " & objInfo.TrialDaysLeft.ToString & vbCrLf)

                If booCloseChannels Then CloseWWDChannels()

                Return objInfo

            Catch ex As Exception

                DirectCast(Me, WWD_Administration).RaiseException(ex)

            End Try

        End Get

    End Property

    ''' <summary>
    ''' The getter returns the registrar's encrypted key. The setter needs a PKey and an e-mail
    ''' address. Both Nothing and an empty PKey fail the test, because Visual Basic treats Nothing
    ''' as equal to an empty string.
    ''' </summary>
    Private Property RegistrationKey(Optional ByVal PKey As String = Nothing, _
                                     Optional ByVal RegisteredEmailAddress As String = Nothing) As String _
                                     Implements WWD_Administration.EncryptedRegistrationKey

        Get

            Try

                Return Registrar.EncryptedRegistrationKey

            Catch ex As Exception

                ' Errors here go to the shared ThrowXception handler rather than the message
                ' catcher.
                ThrowXception(ex)

            End Try

        End Get

        Set(ByVal value As String)

            Try

                If Not PKey Is Nothing And Not PKey = "" Then

                    ' The key is saved before the e-mail address is checked, so a call without an
                    ' address still replaces the stored PKey before it throws.
                    Host.PKey = PKey

                    If Not RegisteredEmailAddress Is Nothing Then

                        Registrar.RegisteredEmailAddress = RegisteredEmailAddress

                        Registrar.Register(value)

                        ' The status is checked against the key just saved through Host.PKey.
                        menuRegistrationStatus = Registrar.Check(Host.PKey)

                    Else

                        Throw New Exception("RegisteredEmailAddress is nothing.")

                    End If

                Else

                    Throw New Exception("PKey is nothing.")

                End If

            Catch ex As Exception

                ThrowXception(ex)

            End Try

        End Set

    End Property

    '########################################################

    ' Class property
    ' 
    ' = 
    '
    'Date : 09/02/2007

    '########################################################
    Private ReadOnly Property KeepSSLAlive() As KeepSSLAlive

        Get

            ' Lazy creation with no error handling, so a failure while constructing the helper
            ' reaches the caller.
            If mobjKeepSSLAlive Is Nothing Then

                mobjKeepSSLAlive = New KeepSSLAlive

            End If

            Return mobjKeepSSLAlive

        End Get

    End Property

#End Region

#Region "Shared"

    '########################################################
    ' Public Shared Property PKey::
    ' 
    ' Encrypted registration key.
    ' 
    'Date : 09/02/2007

    '########################################################
    Public Shared Property PKey() As String

        Get

            Try

                Dim strKey As String

                ' GetSetting reads the value from the per-user program settings used by Visual
                ' Basic and returns the default "" when nothing has been saved yet. The setter
                ' below writes to the same three names.
                strKey = GetSetting("684BEC6A-FD04-40d8-94F0-F7F4FD4AFE15", _
                                    "E5A8B56F-B9E7-4434-8C1C-506A4C57B9BB", _
                                    "21AA751C-BA31-4003-8098-1901F4D94305", _
                                    "")

                Return strKey

            Catch ex As Exception

                ThrowXception(ex)

            End Try

        End Get

        Set(ByVal value As String)

            Try

                SaveSetting("684BEC6A-FD04-40d8-94F0-F7F4FD4AFE15", _
                            "E5A8B56F-B9E7-4434-8C1C-506A4C57B9BB", _
                            "21AA751C-BA31-4003-8098-1901F4D94305", _
                            value)

            Catch ex As Exception

                ThrowXception(ex)

            End Try

        End Set

    End Property

#End Region

#End Region

#Region "Methods"

#Region "Public"

    Private ReadOnly Property Messages() As BoolMessages Implements WWD_Administration.Messages
        Get

            ' Creates the shared list on demand, including after ClearMessages has set it to
            ' Nothing.
            Try

                If sobjMessages Is Nothing Then

                    sobjMessages = New BoolMessages

                End If

                Return sobjMessages

            Catch ex As Exception

                DirectCast(Me, WWD_Administration).RaiseException(ex)

            End Try

        End Get
    End Property

    Private Sub ClearMessages() Implements WWD_Administration.ClearMessages

        Try

            ' The list is dropped rather than emptied, so a caller that still holds the old object
            ' keeps its entries.
            sobjMessages = Nothing

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    '########################################################

    ' Class method
    ' 
    ' = 
    '
    'Date : 08/16/2007

    '########################################################
    Private Sub RaiseException(ByVal Message As String) Implements WWD_Administration.RaiseException

        Try

            ' Every text error ends in the catcher. The catcher's events come back through the
            ' mobjMessageCatcher_* handlers below.
            mobjMessageCatcher.Listen(Message)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    '########################################################

    ' Class method
    ' 
    ' = 
    '
    'Date : 08/16/2007

    '########################################################
    Private Sub RaiseException(ByVal ex As Exception) Implements WWD_Administration.RaiseException

        Try

            ' If the catcher itself fails, only that failure's message is written through
            ' WriteError; nothing is retried.
            mobjMessageCatcher.Listen(ex)

        Catch mex As Exception

            mobjMessageCatcher.WriteError(mex.Message)

        End Try

    End Sub

    Private Sub RaiseMessage(ByVal What As String) Implements WWD_Administration.RaiseMessage

        Try

            ' Goes through AddMessage, so even an informational message sets Succeeded to False.
            AddMessage(What)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

#End Region

#Region "Private"

    Private Sub mobjDBServer_ExceptionMessage(ByVal Message As String, _
                                              ByVal ExceptionType As ExceptionType) _
                                              Handles mobjDBServer.ExceptionMessage

        Try

            ' Forwards the database error with its type to the catcher instead of adding it to the
            ' list directly.
            mobjMessageCatcher.Listen(Message, ExceptionType)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    Private Sub mobjDBServer_Message(ByVal What As String) Handles mobjDBServer.Message

        Try

            ' Logged by the catcher and added to the list. The added entry also sets Succeeded to
            ' False.
            mobjMessageCatcher.WriteInfo(What)

            AddMessage(What)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    Private Sub mobjCMDProcess_ExceptionMessage(ByVal Message As String, _
                                                ByVal ExceptionType As ExceptionType) _
                                                Handles mobjCMDProcess.ExceptionMessage

        Try

            ' Command errors follow the same path as database errors, through the catcher with
            ' their type.
            mobjMessageCatcher.Listen(Message, ExceptionType)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    Private Sub mobjCMDProcess_Message(ByVal What As String) Handles mobjCMDProcess.Message

        Try

            ' Command output messages are added to the list and set Succeeded to False.
            AddMessage(What)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    Private Sub mobjEmail_ExceptionMessage(ByVal Message As String, _
                                           ByVal ExceptionType As ExceptionType) _
                                           Handles mobjEmail.ExceptionMessage

        Try

            ' Unlike the database and command handlers, mail errors skip the catcher and go
            ' straight into the list with their type as a prefix.
            AddMessage(Message, ExceptionType)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    Private Sub mobjEmail_Message(ByVal What As String) Handles mobjEmail.Message

        Try

            ' Mail messages are both logged and added, like database messages.
            mobjMessageCatcher.WriteInfo(What)

            AddMessage(What)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    Private Sub mobjCMDProcess_Exception(ByVal Ex As System.Exception) _
                                         Handles mobjCMDProcess.Exception

        Try

            ' Exceptions raised by the helper objects are routed into RaiseException, which passes
            ' them to the catcher.
            DirectCast(Me, WWD_Administration).RaiseException(Ex)

        Catch exp As Exception

            DirectCast(Me, WWD_Administration).RaiseException(exp)

        End Try

    End Sub

    Private Sub mobjDBServer_Exception(ByVal Ex As System.Exception) _
                                       Handles mobjDBServer.Exception

        Try

            DirectCast(Me, WWD_Administration).RaiseException(Ex)

        Catch exp As Exception

            DirectCast(Me, WWD_Administration).RaiseException(exp)

        End Try

    End Sub

    Private Sub mobjEmail_Exception(ByVal Ex As System.Exception) _
                                    Handles mobjEmail.Exception

        Try

            DirectCast(Me, WWD_Administration).RaiseException(Ex)

        Catch exp As Exception

            DirectCast(Me, WWD_Administration).RaiseException(exp)

        End Try

    End Sub

    Private Sub mobjDBServer_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) _
                                             Handles mobjDBServer.ExceptionMessages

        Dim strMessage As String

        Try

            ' Each collected error becomes its own entry, and each one sets Succeeded to False.
            For Each strMessage In ErrorMessages

                AddMessage(strMessage)

            Next

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    Private Sub mobjDBServer_ExceptionPage(ByVal ErrorPageURL As String) _
                                           Handles mobjDBServer.ExceptionPage

        Try

            ' Reading Messages through the interface makes sure the list exists before
            ' sobjMessages is used on the next line.
            DirectCast(Me, WWD_Administration).Messages.Succeeded = False

            sobjMessages.Messages.Add(ErrorPageURL)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    '########################################################

    'Version 1.5 Method
    '
    '= 
    '
    'Date : 07/16/2007

    '########################################################
    Private Sub mobjRegistrar_Exception(ByVal Ex As System.Exception) _
                                        Handles mobjRegistrar.Exception

        Try

            ' Registrar errors go straight to the catcher instead of through RaiseException.
            mobjMessageCatcher.Listen(Ex)

        Catch exp As Exception

            DirectCast(Me, WWD_Administration).RaiseException(exp)

        End Try

    End Sub

    '########################################################

    'Version 1.00 - Class method
    '
    '= 
    '
    'Date : 07/02/2007
    '
    '########################################################
    Private Shared Sub ThrowXception(ByVal Ex As Exception) Handles mobjMessageCatcher.Exception

        ' Shared handler for the catcher's Exception event and for errors in the registration
        ' members. If Xception.Handler fails, the original exception message is written to the
        ' event log under this method's name as the source.
        Try

            Xception.Handler(Ex)

        Catch exp As Exception

            WriteEntry("ValreRa.AlbeMex.Server.Host.ThrowXception()", _
                       Ex.Message)

        End Try 'Try

    End Sub

    Private Sub mobjMessageCatcher_ExceptionMessage(ByVal ErrorMessage As String, _
                                                    ByVal ExceptionType As ExceptionType) _
                                                    Handles mobjMessageCatcher.ExceptionMessage

        Try

            ' Whatever the catcher reports with a type comes back here and is added to the result
            ' list with that type as a prefix.
            AddMessage(ErrorMessage, ExceptionType)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    Private Sub mobjMessageCatcher_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjMessageCatcher.ExceptionMessages

        Dim strMessage As String

        Try

            For Each strMessage In ErrorMessages

                ' Adds each message in the collection as a separate entry.
                AddMessage(strMessage)

            Next

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    Private Sub mobjMessageCatcher_Message(ByVal What As String) Handles mobjMessageCatcher.Message

        Try

            ' Messages raised by the catcher are added to the list, which marks the result as
            ' failed.
            AddMessage(What)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    '########################################################

    'Version 1.0 - Class method
    '
    '= 
    '
    'Date : 03/09/2004

    '########################################################
    Private Sub AddMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ExceptionType)

        Try

            Dim strErrorMessage As String

            ' For example, a message "timeout" with a type whose name is X becomes "X Error:
            ' timeout".
            strErrorMessage = ExceptionType.ToString & " Error: " & ErrorMessage

            AddMessage(strErrorMessage)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    '########################################################

    'Version 1.00 - Class method
    '
    '= 
    '
    'Date : 03/20/2007

    '########################################################
    Private Sub AddMessage(ByVal Message As String)

        Try

            ' Any added message marks the whole result as failed. Reading Messages first recreates
            ' the list if ClearMessages has dropped it.
            DirectCast(Me, WWD_Administration).Messages.Succeeded = False

            sobjMessages.Messages.Add(Message)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    '########################################################

    ' Class Method Cmd Process warning handler
    '
    '= 
    '
    'Date : 06/07/2004
    'Cmd processed warning handler
    '########################################################
    Private Sub mobjCMDProcess_Warning(ByVal Message As String) Handles mobjCMDProcess.Warning

        Try

            ' Warnings are added with a "Warning : " prefix. They do not touch Succeeded, so
            ' warnings alone leave a successful result successful.
            With DirectCast(Me, WWD_Administration).Messages.Messages

                .Add("Warning : " & Message)

            End With

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    '########################################################

    'Version 1.00 - Class Method Database
    '
    '= 
    '
    'Date : 07/5/2004
    ' Database warning handler
    '########################################################
    Private Sub mobjDBServer_Warning(ByVal Message As String) Handles mobjDBServer.Warning

        Try

            ' Database warnings use the same prefix and leave Succeeded unchanged.
            With DirectCast(Me, WWD_Administration).Messages.Messages

                .Add("Warning : " & Message)

            End With

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    '########################################################

    ' Class Method Email warning handler
    '
    '= 
    '
    'Date : 06/30/2004
    ' Email processed warning handler
    '########################################################
    Private Sub mobjEmail_Warning(ByVal Message As String) Handles mobjEmail.Warning

        Try

            ' Mail warnings are recorded the same way as the other warnings.
            With DirectCast(Me, WWD_Administration).Messages.Messages

                .Add("Warning : " & Message)

            End With

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    '########################################################

    'Versio 1.5 - Class Method
    '
    '= 
    '
    'Date : 07/16/2007

    '########################################################
    Private Sub mobjMessageCatcher_Warning(ByVal Message As String) Handles mobjMessageCatcher.Warning

        Try

            ' Catcher warnings are recorded the same way as the other warnings.
            With DirectCast(Me, WWD_Administration).Messages.Messages

                .Add("Warning : " & Message)

            End With

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    '########################################################

    'Version 1.5 Class method
    '
    '= 
    '
    'Date : 7/16/2007

    '########################################################
    Private Sub mobjRegistrar_Warning(ByVal Message As String) Handles mobjRegistrar.Warning

        Try

            ' Registrar warnings are recorded the same way as the other warnings.
            With DirectCast(Me, WWD_Administration).Messages.Messages

                .Add("Warning : " & Message)

            End With

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    '########################################################

    'Version 2.5 Class Method 
    '
    '= 
    '
    'Date : 09/02/2007

    '########################################################
    Private Sub mobjKeepSSLAlive_Exception(ByVal Ex As Exception) Handles mobjKeepSSLAlive.Exception

        Try

            ' Follows the same pattern as RaiseException(Exception): the error goes to the
            ' catcher, and a failure inside the catcher falls back to WriteError.
            mobjMessageCatcher.Listen(Ex)

        Catch exp As Exception

            mobjMessageCatcher.WriteError(exp.Message)

        End Try

    End Sub

    '########################################################

    'Version 2.5 Class Method 
    '
    '= 
    '
    'Date : 09/02/2007

    '########################################################
    Private Sub mobjKeepSSLAlive_Message(ByVal What As String) Handles mobjKeepSSLAlive.Message

        Try

            ' SSL helper messages are added to the list and set Succeeded to False.
            AddMessage(What)

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

    '########################################################

    'Version 2.5 Class method
    '
    '= 
    '
    'Date : 07/16/2007

    '########################################################
    Private Sub mobjKeepSSLAlive_Warning(ByVal Message As String) Handles mobjKeepSSLAlive.Warning

        Try

            ' SSL helper warnings are added with the prefix and leave Succeeded unchanged.
            With DirectCast(Me, WWD_Administration).Messages.Messages

                .Add("Warning : " & Message)

            End With

        Catch ex As Exception

            DirectCast(Me, WWD_Administration).RaiseException(ex)

        End Try

    End Sub

#End Region

#End Region

End Class

#End Region
