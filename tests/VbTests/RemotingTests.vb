Imports System.Net
Imports System.Net.Sockets
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Data.Remoting
Imports ValreRa.NetzFrame.Data.Remoting.Client
Imports ValreRa.NetzFrame.Data.Remoting.Server
Imports ValreRa.NetzFrame.Security.Encryption

''' <summary>
''' The server side of the remoting tests, in an application domain of its own as in a server
''' process of its own: 011's listeners publish 002's wrappers, one type on each channel, as the
''' AlbeMex service does.
''' </summary>
Public Class RemotingServer
    Inherits MarshalByRefObject

    ''' <summary>
    ''' These are created when the server domain constructs this object, so both listeners live in
    ''' that domain. The test reaches them only through the cross-domain proxy that
    ''' MarshalByRefObject allows.
    ''' </summary>
    Private mobjTCP As New TCPMarshalByRefObjectChannel
    Private mobjHTTP As New HTTPMarshalByRefObjectChannel
    ''' <summary>
    ''' Exceptions raised by either channel are gathered here and returned as text appended to the
    ''' open result, instead of being thrown across the domain boundary.
    ''' </summary>
    Private mcolErrors As New List(Of String)

    Public Function Open(ByVal TCPPort As Integer, ByVal HTTPPort As Integer) As String
        AddHandler mobjTCP.Exception, Sub(Ex) mcolErrors.Add(Ex.Message)
        AddHandler mobjHTTP.Exception, Sub(Ex) mcolErrors.Add(Ex.Message)
        mobjTCP.Configure(TCPPort)
        mobjHTTP.Configure(HTTPPort)
        ' With no errors the join adds nothing, so the result is just the two open messages
        ' separated by one "|". That is the exact string the first test compares. Any error text
        ' follows the HTTP message with no separator before it.
        Return mobjTCP.Open(GetType(BooleanMessageWrapper)).Message & "|" & mobjHTTP.Open(GetType(MessageWrapper)).Message & String.Join("|", mcolErrors)
    End Function

    ''' <summary>The HTTP channel with a key file, as 031 Host.OpenHTTPChannel opens it.</summary>
    Public Function OpenEncrypted(ByVal HTTPPort As Integer, ByVal KeyPathFileName As String) As String
        AddHandler mobjHTTP.Exception, Sub(Ex) mcolErrors.Add(Ex.Message)
        ' The ChannelConfig is assigned to its HttpServerChannelConfig view, so only server
        ' settings are set here.
        Dim lobjConfig As HttpServerChannelConfig = New ChannelConfig
        lobjConfig.Listen = True
        lobjConfig.ExclusiveAddressUse = True
        lobjConfig.EncryptionKeyPathFileName = KeyPathFileName
        lobjConfig.Port = HTTPPort
        ' TypeFilterLevel.Low limits which types the channel's formatter will deserialize.
        lobjConfig.TypeFilterLevel = Runtime.Serialization.Formatters.TypeFilterLevel.Low
        mobjHTTP.Configure(lobjConfig)
        Return mobjHTTP.Open(GetType(BooleanMessageWrapper)).Message & String.Join("|", mcolErrors)
    End Function

End Class

''' <summary>
''' A client of a published wrapper, derived from 028's Proxy as the AlbeMex client proxies are;
''' it keeps the errors that the proxy raises.
''' </summary>
Public Class WrapperProxy
    Inherits ValreRa.NetzFrame.Data.Remoting.Client.Proxy

    ''' <summary>
    ''' This list is filled from three sources: the Exception and ExceptionMessage events of the
    ''' base proxy, and the catch in CanSend. The tests assert whether it is empty.
    ''' </summary>
    Public Errors As New List(Of String)
    Private mtypWrapper As Type

    Public Sub New(ByVal WrapperType As Type)
        MyBase.New(ValreRa.NetzFrame.Assembly.Local.Location)
        mtypWrapper = WrapperType
        AddHandler Me.Exception, Sub(Ex) Errors.Add(Ex.Message)
        AddHandler Me.ExceptionMessage, Sub(Message, aType) Errors.Add(Message)
    End Sub

    Public Overloads Sub Configure(ByVal aProxyType As ProxyType, ByVal DomainHost As String, ByVal Port As Integer)
        ' The wrapper's full type name is what the proxy asks the remote end for, so it has to
        ' match the type the server published on that port.
        MyBase.Configure(aProxyType, DomainHost, Port, mtypWrapper.FullName)
    End Sub

    Public Overloads Sub Configure(ByVal aProxyType As ProxyType, ByVal aChannelConfig As ChannelConfig)
        MyBase.Configure(aProxyType, aChannelConfig)
    End Sub

    ''' <summary>True when a call on the remote wrapper went through.</summary>
    Public Function CanSend() As Boolean
        Try
            Dim lobjWrapper As Object = Open(mtypWrapper)
            ' Open returns Object, so the call is chosen by type: a MessageWrapper sends a string,
            ' and anything else is cast to BooleanMessageWrapper and sends True. A failed
            ' connection, call or cast lands in the catch and yields False.
            If TypeOf lobjWrapper Is MessageWrapper Then CType(lobjWrapper, MessageWrapper).Send("OK") Else CType(lobjWrapper, BooleanMessageWrapper).Send(True)
            Return True
        Catch Ex As Exception
            Errors.Add(Ex.Message)
            Return False
        End Try
    End Function

End Class

Public Class RemotingTests

    ''' <summary>A free port below 32768, since the TwoProxy keeps its ports in a Short.</summary>
    Private Shared Function FreePort() As Short
        ' Static keeps one generator across calls, so ports drawn in quick succession come from
        ' one sequence rather than from separately seeded generators.
        Static sobjRandom As New Random
        Do
            Dim lintPort As Integer = sobjRandom.Next(20000, 32000)
            Try
                ' Starting and stopping a listener shows the port was free at that moment. A bind
                ' failure falls into the empty Catch, and the loop draws another number.
                Dim lobjListener As New TcpListener(IPAddress.Any, lintPort)
                lobjListener.Start()
                lobjListener.Stop()
                Return CShort(lintPort)
            Catch
            End Try
        Loop
    End Function

    Private Shared Function ServerDomain(ByRef Server As RemotingServer) As AppDomain
        ' The new domain copies the current setup information, so the test assembly and its
        ' references resolve there.
        Dim ldomServer As AppDomain = AppDomain.CreateDomain("RemotingServer", Nothing, AppDomain.CurrentDomain.SetupInformation)
        ' The unwrapped object is a proxy to the RemotingServer in the new domain. It is handed
        ' back through the ByRef parameter, while the domain itself is returned so it can be
        ' unloaded.
        Server = CType(ldomServer.CreateInstanceAndUnwrap(GetType(RemotingServer).Assembly.FullName, GetType(RemotingServer).FullName), RemotingServer)
        Return ldomServer
    End Function

    <Fact> Public Sub TwoProxyConnectsOverTheTcpAndHttpListenersAndFailsWhereNoneListens()
        Dim lintTCP As Short = FreePort(), lintHTTP As Short = FreePort(), lintNone As Short = FreePort()
        Dim lobjServer As RemotingServer = Nothing
        Dim ldomServer As AppDomain = ServerDomain(lobjServer)
        ' Every proxy the handlers create is kept here, including ones later replaced, so the
        ' Finally block can close them all.
        Dim lcolProxies As New List(Of WrapperProxy)
        Try
            Dim lstrOpened As String = lobjServer.Open(lintTCP, lintHTTP)
            Assert.Equal("TCP Channel has been created for : ValreRa.NetzFrame.Data.Com.BooleanMessageWrapper on port : " & lintTCP & "|" &
                         "HTTP Channel has been created for : ValreRa.NetzFrame.Data.Com.MessageWrapper on port : " & lintHTTP, lstrOpened)

            ' The TwoProxy keeps its settings in a State on a new empty folder, so no earlier
            ' values preset the ports and the NotConfigured checks below hold.
            Dim lobjTwo As New TwoProxy(New State(NewFolder()))
            Dim lcolEvents As New List(Of String)
            ' As the admin desk does: a new proxy for each new host or port, and a call through it
            ' answers the connection check.
            AddHandler lobjTwo.NewProxy1, Sub()
                                              Dim p As New WrapperProxy(GetType(BooleanMessageWrapper))
                                              p.Configure(ProxyType.TCP, lobjTwo.Proxy1_DomainHost, lobjTwo.Proxy1_ChannelPort)
                                              lcolProxies.Add(p)
                                              lobjTwo.Proxy1 = p
                                          End Sub
            AddHandler lobjTwo.NewProxy2, Sub()
                                              Dim p As New WrapperProxy(GetType(MessageWrapper))
                                              p.Configure(ProxyType.HTTP, lobjTwo.Proxy2_DomainHost, lobjTwo.Proxy2_ChannelPort)
                                              lcolProxies.Add(p)
                                              lobjTwo.Proxy2 = p
                                          End Sub
            ' Each connection check is answered by a real call through the proxy the handler
            ' stored.
            AddHandler lobjTwo.CheckP1Connect, Sub(Check, Proxy) Check.Send(CType(Proxy, WrapperProxy).CanSend())
            AddHandler lobjTwo.CheckP2Connect, Sub(Check, Proxy) Check.Send(CType(Proxy, WrapperProxy).CanSend())
            AddHandler lobjTwo.P1_Connected, Sub() lcolEvents.Add("P1_Connected")
            AddHandler lobjTwo.P2_Connected, Sub() lcolEvents.Add("P2_Connected")
            AddHandler lobjTwo.P1_Failed, Sub() lcolEvents.Add("P1_Failed")
            AddHandler lobjTwo.P1TurnedOff, Sub() lcolEvents.Add("P1TurnedOff")

            ' Proxy 1 stays NotConfigured with only a port and becomes Onn once the host is set as
            ' well.
            Assert.Equal(TwoProxy.Status.NotConfigured, lobjTwo.P1Status)
            lobjTwo.Proxy1_ChannelPort = lintTCP
            Assert.Equal(TwoProxy.Status.NotConfigured, lobjTwo.P1Status)
            lobjTwo.Proxy1_DomainHost = "localhost"
            Assert.Equal(TwoProxy.Status.Onn, lobjTwo.P1Status)
            lobjTwo.Proxy2_ChannelPort = lintHTTP
            lobjTwo.Proxy2_DomainHost = "localhost"

            Assert.True(lobjTwo.ConnectP1())
            Assert.True(lobjTwo.ConnectP2())
            Assert.Equal(TwoProxy.Status.Connected, lobjTwo.P1Status)
            Assert.Equal(TwoProxy.Status.Connected, lobjTwo.P2Status)
            ' Both successful connections must have left every proxy created so far without
            ' errors.
            For Each p As WrapperProxy In lcolProxies
                Assert.Empty(p.Errors)
            Next

            ' After the switch to a port nobody listens on, the assertion expects the proxy at
            ' index 2, after the TCP and HTTP proxies, to have recorded the failure.
            lobjTwo.Proxy1_ChannelPort = lintNone
            Assert.False(lobjTwo.ConnectP1())
            Assert.Equal(TwoProxy.Status.Failed, lobjTwo.P1Status)
            Assert.NotEmpty(lcolProxies(2).Errors)

            ' Port 0 turns proxy 1 Off. ConnectP1 then returns False without raising P1_Failed
            ' again, as the four-event list below shows.
            lobjTwo.Proxy1_ChannelPort = 0
            Assert.Equal(TwoProxy.Status.Off, lobjTwo.P1Status)
            Assert.False(lobjTwo.ConnectP1())
            Assert.Equal(New String() {"P1_Connected", "P2_Connected", "P1_Failed", "P1TurnedOff"}, lcolEvents)
        Finally
            ' Both channel kinds are closed on every proxy, whichever one it used, and the server
            ' domain is unloaded only after the client side is closed.
            For Each p As WrapperProxy In lcolProxies
                p.Close(ProxyType.TCP)
                p.Close(ProxyType.HTTP)
            Next
            AppDomain.Unload(ldomServer)
        End Try
    End Sub

    <Fact> Public Sub EncryptedHttpChannelAnswersOnlyTheKeyItWasOpenedWith()
        ' A channel that another test left registered in this process would carry the calls in
        ' place of the encrypted one.
        For Each lobjChannel In Runtime.Remoting.Channels.ChannelServices.RegisteredChannels
            Runtime.Remoting.Channels.ChannelServices.UnregisterChannel(lobjChannel)
        Next
        Dim lstrFolder As String = NewFolder()
        Dim lobjKeys As New Symmetric.KeyFileGenerator
        ' Two key files are made with the same algorithm and size, and only server.dat is given to
        ' the server.
        lobjKeys.Create(AlgorithmType.TripleDes, 128, lstrFolder & "server.dat")
        lobjKeys.Create(AlgorithmType.TripleDes, 128, lstrFolder & "other.dat")
        Dim lintHTTP As Short = FreePort()
        Dim lobjServer As RemotingServer = Nothing
        Dim ldomServer As AppDomain = ServerDomain(lobjServer)
        Try
            Assert.Equal("HTTP Channel has been created for : ValreRa.NetzFrame.Data.Com.BooleanMessageWrapper on port : " & lintHTTP,
                         lobjServer.OpenEncrypted(lintHTTP, lstrFolder & "server.dat"))
            ' Each client as 005 configures its encrypted HTTP channel; they name the host
            ' differently so that each gets its own remote object.
            Dim lcolResults As New List(Of Boolean)
            ' Each case pairs a host name with a key file: the first case uses the server's key
            ' and the second uses the other key.
            For Each lstrCase As String() In {New String() {"localhost", "server.dat"}, New String() {"127.0.0.1", "other.dat"}}
                Dim lobjConfig As HttpClientChannelConfig = New ChannelConfig
                lobjConfig.Port = lintHTTP
                lobjConfig.UseDefaultProxy = True
                lobjConfig.EncryptionKeyPathFileName = lstrFolder & lstrCase(1)
                lobjConfig.MarshalByRefObjectType = GetType(BooleanMessageWrapper).FullName
                lobjConfig.DomainHost = lstrCase(0)
                lobjConfig.HTTPChannelType = HTTPChannelType.DecryptedHTTPChannel
                Dim p As New WrapperProxy(GetType(BooleanMessageWrapper))
                ' DirectCast back to ChannelConfig selects the Configure overload that takes a
                ' whole channel configuration.
                p.Configure(ProxyType.Remoting, DirectCast(lobjConfig, ChannelConfig))
                lcolResults.Add(p.CanSend())
                lcolResults.Add(p.Errors.Count = 0)
                ' Each client's channel is closed before the next case configures its own.
                p.Close(ProxyType.Remoting)
            Next
            ' Traced by case: the matching key gives a call that goes through with no errors
            ' (True, True). The other key makes CanSend return False, and the proxy records errors
            ' (False, False).
            Assert.Equal(New Boolean() {True, True, False, False}, lcolResults)
        Finally
            AppDomain.Unload(ldomServer)
        End Try
    End Sub

End Class
