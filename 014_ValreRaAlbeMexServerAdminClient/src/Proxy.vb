' Relays administration calls from a client over a TCP remoting channel to the server object, and
' turns each failure into a reported error plus a fallback result. The proxy is built with the
' local assembly location, then Configure sets host, port and remote type, then Open fetches the
' remote reference into mobjRemoServer. Every interface member uses that reference, so members
' called before Open fail at once and take their exception path. Each member wraps one remote call
' in Try, passes any exception to RaiseException and returns False, Nothing, a failed BoolMessage
' or a new object. RaiseException and RaiseMessage report to the server once a reference exists,
' and to the base class before that.
#Region " Imports "

Option Strict On
Option Explicit On 

Imports System
Imports ValreRa.NetzFrame.Data.Remoting
Imports ValreRa.NetzFrame.Data.Remoting.Client
Imports AdminCom = ValreRa.AlbeMex.Admin.Com
Imports ADMInterface = ValreRa.AlbeMex.Admin.Interface
Imports Connections = ValreRa.AlbeMex.Connections
Imports SyS = ValreRa.NetzFrame.Syztem
Imports Com = ValreRa.NetzFrame.Data.Com
Imports Disc = ValreRa.NetzFrame.Data.HardDrive

#End Region 'Imports 

Public Class Proxy
    Inherits ValreRa.NetzFrame.Data.Remoting.Client.Proxy
    Implements ADMInterface.WWD_Administration

#Region " Private variables "

    ''' <summary>
    ''' Set only by Open and Nothing until then. RaiseException, RaiseException(String) and
    ''' RaiseMessage test it to choose between reporting to the server and reporting through the
    ''' base class.
    ''' </summary>
    Private mobjRemoServer As ADMInterface.WWD_Administration
    ''' <summary>
    ''' A field rather than a local, so it keeps the last WWDConnection result between calls, and
    ''' the failure branch of that property returns it.
    ''' </summary>
    Private mstruDBCFR As Connections.DBConnectConfigReturn
#End Region 'Private variables 

#Region " Construction "

    ''' <summary>
    ''' Passes the location of the local assembly to the base constructor. Configure and then Open
    ''' must follow before any interface member can reach the server.
    ''' </summary>
    Public Sub New()
        MyBase.New( _
            ValreRa.NetzFrame.Assembly.Local.Location)
    End Sub

    ''' <summary>
    ''' Builds a TCP client channel config from the host and port and names the remote type to bind
    ''' to, then hands it to the base Configure as a Tcp proxy. It runs before Open, so errors here
    ''' normally reach the base class because mobjRemoServer is still Nothing.
    ''' </summary>
    Public Sub Configure(ByVal DomainHost As String, _
    ByVal TCPChannelPort As Short)

        Try
            ' Created as ChannelConfig but typed as TcpClientChannelConfig while the TCP settings
            ' are filled in, then cast back to ChannelConfig for the base call.
            Dim objChannelConfig As TcpClientChannelConfig = New ChannelConfig
            objChannelConfig.DomainHost = DomainHost
            objChannelConfig.Port = TCPChannelPort
            objChannelConfig.MarshalByRefObjectType = "ValreRa.AlbeMex.Server.Host"
            MyBase.Configure( _
                ProxyType.Tcp, DirectCast(objChannelConfig, ChannelConfig))
        Catch objException As Exception
            RaiseException(objException)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the base for a proxy typed as the admin interface. A Nothing result becomes an
    ''' exception, which is caught below and reported instead of leaving later calls to fail one by
    ''' one.
    ''' </summary>
    Public Sub Open()
        Try
            mobjRemoServer = DirectCast(MyBase.Open( _
                GetType(ADMInterface.WWD_Administration)), ADMInterface.WWD_Administration)
            If mobjRemoServer Is Nothing Then _
                Throw New Exception("AlbeMex Admin Proxy failed to open.")
        Catch objException As Exception
            RaiseException(objException)
        End Try
    End Sub

#End Region 'Construction

#Region " Admin interface "

    ''' <summary>
    ''' On failure the getter reports and then runs off the end, so it returns Nothing.
    ''' </summary>
    Public ReadOnly Property Messages() As Com.BoolMessages Implements ADMInterface.WWD_Administration.Messages
        Get
            Try
                Return mobjRemoServer.Messages
            Catch objException As Exception
                RaiseException(objException)
            End Try
        End Get
    End Property

    Public Sub ClearMessages() Implements ADMInterface.WWD_Administration.ClearMessages
        Try
            mobjRemoServer.ClearMessages()
        Catch objException As Exception
            RaiseException(objException)
        End Try
    End Sub

    ''' <summary>
    ''' On failure a fresh ServerInfo is returned, so callers still get an object.
    ''' </summary>
    Public ReadOnly Property ServerInfo() As AdminCom.ServerInfo Implements ADMInterface.WWD_Administration.ServerInfo
        Get
            Dim objServerInfo As AdminCom.ServerInfo
            Try
                objServerInfo = mobjRemoServer.ServerInfo
                'For some strange reason encryption/decrytion linked lists fails after a
                'remote call
                objServerInfo.WWDConnections.EnCryptPasswordsInMemory()
                Return objServerInfo
            Catch objException As Exception
                RaiseException(objException)
                Return New AdminCom.ServerInfo
            End Try
        End Get
    End Property

    Public ReadOnly Property CanConnect() As Boolean Implements ADMInterface.WWD_Administration.CanConnect
        Get
            Try
                Return mobjRemoServer.CanConnect
            Catch objException As Exception
                ' Uses the two-argument overload with message text and exception type, which the
                ' base class supplies because this class does not declare it. A refused call is
                ' reported as "AlbeMex server : " followed by the original message and marked
                ' Local.
                RaiseException( _
                    "AlbeMex server : " & objException.Message, SyS.ExceptionType.Local)
                ' A failed check reads as the server not being reachable.
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' As the default property it is reached as proxy(key). Passwords are re-encrypted only when
    ''' the server reports no key error for that key.
    ''' </summary>
    Default Public ReadOnly Property WWDConnection(ByVal WWDKey As String) _
        As Connections.DBConnectConfigReturn Implements ADMInterface.WWD_Administration.WWDConnection
        Get
            Try
                mstruDBCFR = mobjRemoServer.WWDConnection(WWDKey)
                'For some strange reason encryption/decrytion linked lists fails after a
                'remote call
                If mstruDBCFR.WWDKeyError = Connections.ErrorType.None Then _
                    mstruDBCFR.DBConnectConfig.EnCryptPasswordInMemory()
                Return mstruDBCFR
            Catch objException As Exception
                ' Only this exact message text is read as the server being offline and not reported;
                ' any other failure, a localized or reworded socket message too, goes to
                ' RaiseException. Both set the key error, so the value returned, the field as the
                ' last successful call left it, is not taken for this key's config.
                If objException.Message = "No connection could be made because the target machine actively refused it" Then
                    mstruDBCFR.WWDKeyError = Connections.ErrorType.WWDServerOffline
                Else
                    mstruDBCFR.WWDKeyError = Connections.ErrorType.WWDHostNotAvailable
                    RaiseException(objException)
                End If
                Return mstruDBCFR
            End Try
        End Get
    End Property

    ''' <summary>
    ''' A failed query reads as the channel being closed.
    ''' </summary>
    Public ReadOnly Property HTTPChannelIsOpen() As Boolean Implements ADMInterface.WWD_Administration.HTTPChannelIsOpen
        Get
            Try
                Return mobjRemoServer.HTTPChannelIsOpen
            Catch objException As Exception
                RaiseException( objException)
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The getter calls StateFromServer without arguments, so any WriteToDisk passed to it is not
    ''' forwarded. The setter forwards WriteToDisk, which defaults to True. A failed get returns
    ''' Nothing.
    ''' </summary>
    Public Property State(Optional ByVal WriteToDisk As Boolean = True) As Disc.State Implements ADMInterface.WWD_Administration.StateFromServer
        Get
            Try
                Return mobjRemoServer.StateFromServer()
            Catch objException As Exception
                RaiseException( objException)
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As Disc.State)
            Try
                mobjRemoServer.StateFromServer(WriteToDisk) = Value
            Catch objException As Exception
                RaiseException( objException)
            End Try
        End Set
    End Property

    Public Function OpenHTTPChannel( _
        ByVal HTTPChannelPort As Short) As Com.BoolMessage Implements ADMInterface.WWD_Administration.OpenHTTPChannel
        Try
            Return mobjRemoServer.OpenHTTPChannel( _
                HTTPChannelPort)
        Catch objException As Exception
            ' Inside the function its own name is the implicit return value. Its fields are set
            ' here, and it is returned when the function ends, provided RaiseException returns
            ' normally. The other BoolMessage-returning members below use the same failure
            ' pattern.
            With OpenHTTPChannel
                .Succeeded = False
                .Message = objException.Message
            End With
            RaiseException( objException)
        End Try
    End Function

    Public Function CloseHTTPChannel() As Com.BoolMessage Implements ADMInterface.WWD_Administration.CloseHTTPChannel
        Try
            Return mobjRemoServer.CloseHTTPChannel()
        Catch objException As Exception
            With CloseHTTPChannel
                .Succeeded = False
                .Message = objException.Message
            End With
            RaiseException( objException)
        End Try
    End Function

    ''' <summary>
    ''' Port and host are passed through as given and are not checked here.
    ''' </summary>
    Public Function OpenHTTPSChannel( _
        ByVal HTTPSChannelPort As Short _
        , ByVal DomainHost As String) As Com.BoolMessage Implements ADMInterface.WWD_Administration.OpenHTTPSChannel
        Try
            Return mobjRemoServer.OpenHTTPSChannel( _
                HTTPSChannelPort, DomainHost)
        Catch objException As Exception
            With OpenHTTPSChannel
                .Succeeded = False
                .Message = objException.Message
            End With
            RaiseException( objException)
        End Try
    End Function

    Public Function CloseHTTPSChannel() As Com.BoolMessage Implements ADMInterface.WWD_Administration.CloseHTTPSChannel
        Try
            Return mobjRemoServer.CloseHTTPSChannel()
        Catch objException As Exception
            With CloseHTTPSChannel
                .Succeeded = False
                .Message = objException.Message
            End With
            RaiseException( objException)
        End Try
    End Function

    Public Function Update_WWDConnections(ByVal WWDConnectionsections As Connections.WWDConnections, _
    Optional ByVal FromRemote As Boolean = True) As Com.BoolMessage Implements ADMInterface.WWD_Administration.Update_WWDConnections
        Try
            ' The server receives the passwords decrypted. The caller's copy is encrypted again
            ' once the call returns or fails.
            WWDConnectionsections.DeCryptPasswordsInMemory()
            ' The result is held in a local so the re-encryption runs before the return.
            Dim objResult As Com.BoolMessage = mobjRemoServer.Update_WWDConnections(WWDConnectionsections)
            WWDConnectionsections.EnCryptPasswordsInMemory()
            Return objResult
        Catch objException As Exception
            ' A Nothing argument fails on the first call in the Try and lands here, so the guard
            ' keeps the handler from failing again.
            If WWDConnectionsections IsNot Nothing Then WWDConnectionsections.EnCryptPasswordsInMemory()
            With Update_WWDConnections
                .Succeeded = False
                .Message = objException.Message
            End With
            RaiseException( objException)
        End Try
    End Function


    Public Function ResetDataMode() As Com.BoolMessage Implements ADMInterface.WWD_Administration.ResetDataMode
        Try
            Return mobjRemoServer.ResetDataMode()
        Catch objException As Exception
            With ResetDataMode
                .Succeeded = False
                .Message = objException.Message
            End With
            RaiseException( objException)
        End Try
    End Function

    ''' <summary>
    ''' A Nothing config is answered locally without any remote call.
    ''' </summary>
    Public Function TestDBConnection(ByVal DBConnectConfig As Disc.DBConnectConfig) _
        As Com.BoolMessages Implements ADMInterface.WWD_Administration.TestDBConnection
        ' A class, unlike the BoolMessage the other calls return: made here for the failures below.
        TestDBConnection = New Com.BoolMessages
        Try
            If Not DBConnectConfig Is Nothing Then
                'For some strange reason encryption/decrytion linked lists fails after a
                'remote call
                DBConnectConfig.DeCryptPasswordInMemory()
                Dim objConMsGs As Com.BoolMessages = mobjRemoServer.TestDBConnection(DBConnectConfig)
                DBConnectConfig.EnCryptPasswordInMemory()
                Return objConMsGs
            Else
                ' For example, a Nothing config gives Succeeded False and one message, "AlbeMex
                ' Key required.", on the object created above.
                TestDBConnection.Succeeded = False
                TestDBConnection.Messages.Add( _
                    "AlbeMex Key required.")
            End If
        Catch objException As Exception
            ' Restores the encrypted form even when the remote test throws, so the caller's config
            ' does not stay decrypted.
            If Not DBConnectConfig Is Nothing Then DBConnectConfig.EnCryptPasswordInMemory()
            ' The exception text is added with an "Exception : " prefix to the object created at
            ' the top, so the caller gets a failed result with one message instead of Nothing.
            With TestDBConnection
                .Succeeded = False
                .Messages.Add( _
                    "Exception : " & objException.Message)
            End With
            RaiseException( objException)
        End Try
    End Function

    Public Function ResetWrongKeyWarning() As Com.BoolMessage Implements ADMInterface.WWD_Administration.ResetWrongKeyWarning
        Try
            Return mobjRemoServer.ResetWrongKeyWarning()
        Catch objException As Exception
            With ResetWrongKeyWarning
                .Succeeded = False
                .Message = objException.Message
            End With
            RaiseException( objException)
        End Try
    End Function

    ''' <summary>
    ''' A failure returns Nothing, not an empty array, so callers must check for Nothing.
    ''' </summary>
    Public ReadOnly Property WrongKeysSent() As String() Implements ADMInterface.WWD_Administration.WrongKeysSent
        Get
            Try
                Return mobjRemoServer.WrongKeysSent()
            Catch objException As Exception
                RaiseException( objException)
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Forwards the wrongly sent key to the server. On failure it only reports and returns nothing
    ''' to check.
    ''' </summary>
    Public Sub ReceivedWrongKey(ByVal WrongWWDKeySent As String) Implements ADMInterface.WWD_Administration.ReceivedWrongKey
        Try
            mobjRemoServer.ReceivedWrongKey(WrongWWDKeySent)
        Catch objException As Exception
            RaiseException( objException)
        End Try
    End Sub

    Public Function ClearWrongKeysSent() As Com.BoolMessage Implements ADMInterface.WWD_Administration.ClearWrongKeysSent
        Try
            Return mobjRemoServer.ClearWrongKeysSent()
        Catch objException As Exception
            With ClearWrongKeysSent
                .Succeeded = False
                .Message = objException.Message
            End With
            RaiseException( objException)
        End Try
    End Function

    ''' <summary>
    ''' The setter forwards PKey and RegisteredEmailAddress together with the value. The getter
    ''' calls the server without them, so arguments given on a read have no effect. A failed read
    ''' returns Nothing.
    ''' </summary>
    Public Property EncryptedRegistrationKey(Optional ByVal PKey As String = Nothing, _
    Optional ByVal RegisteredEmailAddress As String = Nothing) As String Implements ADMInterface.WWD_Administration.EncryptedRegistrationKey
        Set(ByVal Value As String)
            Try
                mobjRemoServer.EncryptedRegistrationKey(PKey, RegisteredEmailAddress) = Value
            Catch objException As Exception
                RaiseException( objException)
            End Try
        End Set
        Get
            Try
                Return mobjRemoServer.EncryptedRegistrationKey()
            Catch objException As Exception
                RaiseException( objException)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' On failure the getter reports and returns the default value of the Info type.
    ''' </summary>
    Public ReadOnly Property RegistrationInfo() As ValreRa.NetzFrame.Registration.Info Implements ADMInterface.WWD_Administration.RegistrationInfo
        Get
            Try
                Return mobjRemoServer.RegistrationInfo
            Catch objException As Exception
                RaiseException( objException)
            End Try
        End Get

    End Property

    ''' <summary>
    ''' Once Open has set the reference, the exception is passed to the server's RaiseException;
    ''' before that it goes to the base. If forwarding throws, the base receives the forwarding
    ''' exception and Ex itself is not passed on.
    ''' </summary>
    Public Overloads Sub RaiseException( _
    ByVal Ex As System.Exception) Implements ADMInterface.WWD_Administration.RaiseException
        Try
            If Not mobjRemoServer Is Nothing Then
                mobjRemoServer.RaiseException( _
                    Ex)
            Else
                MyBase.RaiseException( _
                    Ex)
            End If
        Catch objException As Exception
            MyBase.RaiseException( _
                objException)
        End Try
    End Sub

    ''' <summary>
    ''' Routes the same way as the exception overload. A forwarding failure is reported as an
    ''' exception through the base, not as message text.
    ''' </summary>
    Public Overloads Sub RaiseException(ByVal Message As String) _
        Implements ADMInterface.WWD_Administration.RaiseException
        Try
            If Not mobjRemoServer Is Nothing Then
                mobjRemoServer.RaiseException( _
                    Message)
            Else
                MyBase.RaiseException( _
                    Message)
            End If
        Catch objException As Exception
            MyBase.RaiseException( _
                objException)
        End Try
    End Sub

    ''' <summary>
    ''' Sends informational text to the server when a reference exists, otherwise to the base. If
    ''' forwarding throws, the failure is reported through the base RaiseException rather than as a
    ''' message.
    ''' </summary>
    Public Overloads Sub RaiseMessage(ByVal What As String) Implements ADMInterface.WWD_Administration.RaiseMessage
        Try
            If Not mobjRemoServer Is Nothing Then
                mobjRemoServer.RaiseMessage( _
                    What)

            Else
                MyBase.RaiseMessage( _
                    What)
            End If
        Catch objException As Exception
            MyBase.RaiseException( _
                objException)
        End Try
    End Sub

#End Region 'Admin interface
End Class
