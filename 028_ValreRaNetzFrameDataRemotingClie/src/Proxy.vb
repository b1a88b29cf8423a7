' Gives a client one front object for reaching a remote service over one of four channel kinds:
' binary HTTP or TCP remoting, a SOAP web service, or a plain HTTP web request. A Configure
' overload builds and sets up the matching channel object and records the kind in menuProxyType.
' Open then reads that field to pick which channel to open and returns what that channel produces.
' Configure must therefore come before Open, and the last Configure that succeeds decides which
' channel Open uses. Events from every channel object, and from a lazily made MessageCatcher, are
' forwarded through the base class's RaiseException, RaiseMessage and RaiseWarning members.
Imports System.Collections.Specialized

''' <summary>
''' MustInherit, so a subclass supplies the endpoint details by calling the protected Configure
''' overloads. The two interfaces are implemented by private methods, which can be reached only
''' through an interface reference.
''' </summary>
<Serializable()> _
Public MustInherit Class Proxy
    Inherits ValreRa.NetzFrame.Syztem.ObjectZ
    Implements ValreRa.NetzFrame.Data.Remoting.WebServiceProxy
    Implements ValreRa.NetzFrame.Data.Remoting.HTTPWebProxy

    'declare our proxy types
    Private WithEvents mobjHTTPChannelProxy As HTTPMarshalByRefObjectChannelProxy
    Private WithEvents mobjTCPChannelProxy As TCPMarshalByRefObjectChannelProxy
    Private WithEvents mobjSOAPChannelProxy As SOAPChannelProxy
    Private WithEvents mobjHTTPWebChannelProxy As HttpWebChannelProxy
    ''' <summary>
    ''' Created only on first use of the MessageCatcher property, which happens when the HTTP
    ''' remoting channel raises its Exception event.
    ''' </summary>
    Private WithEvents mobjMessageCatcher As MessageCatcher

    ''' <summary>
    ''' Decides which branch Open takes. Each Configure overload writes it, and the WebServiceProxy
    ''' getter also writes it as a side effect.
    ''' </summary>
    Private menuProxyType As ValreRa.NetzFrame.Data.Remoting.Client.ProxyType

    ''' <summary>
    ''' CallerLocation goes to the base constructor and is later handed to the SOAP and HTTP web
    ''' channel objects when they are created.
    ''' </summary>
    Public Sub New(ByVal CallerLocation As String)
        MyBase.New(CallerLocation)
    End Sub

    ''' <summary>
    ''' Builds a fresh remoting channel for HTTP or TCP, and HTTP is always set up with the Binary
    ''' channel type. WebService requests are refused here because they need a
    ''' SoapHttpClientProtocol, and any other kind falls to the error branch.
    ''' </summary>
    Protected Sub Configure(ByVal aProxyType As ValreRa.NetzFrame.Data.Remoting.Client.ProxyType, _
                            ByVal DomainHost As String, ByVal ChannelPort As Integer, ByVal MarshalByRefObjectType As String)
        Try
            Select Case aProxyType
                Case ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.HTTP
                    ' A new channel object replaces any earlier one of the same kind, and
                    ' assigning the WithEvents field moves the event handlers below to the new
                    ' instance.
                    mobjHTTPChannelProxy = New HTTPMarshalByRefObjectChannelProxy
                    mobjHTTPChannelProxy.Configure(DomainHost, ChannelPort, MarshalByRefObjectType, Remoting.HTTPChannelType.Binary)
                Case ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.TCP
                    mobjTCPChannelProxy = New TCPMarshalByRefObjectChannelProxy
                    mobjTCPChannelProxy.Configure(DomainHost, ChannelPort, MarshalByRefObjectType)
                Case ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.WebService
                    Throw New Exception("Use a different Configure method.")
                Case Else
                    Throw New Exception("ProxyType Error.")
            End Select

            'set our proxy type
            Me.menuProxyType = aProxyType
        Catch ex As Exception
            ' menuProxyType is assigned only after the channel's Configure returns. A failure
            ' therefore leaves the previously recorded kind in place, even though the newly
            ' created channel object has already replaced the older one.
            RaiseException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same dispatch as the overload above, but host, port and object type arrive packed in a
    ''' ChannelConfig that is handed straight to the channel's own Configure.
    ''' </summary>
    Protected Sub Configure(ByVal aProxyType As ValreRa.NetzFrame.Data.Remoting.Client.ProxyType, ByVal aChannelConfig As ChannelConfig)
        Try
            Select Case aProxyType
                Case ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.HTTP
                    mobjHTTPChannelProxy = New HTTPMarshalByRefObjectChannelProxy
                    mobjHTTPChannelProxy.Configure(aChannelConfig)
                Case ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.TCP
                    mobjTCPChannelProxy = New TCPMarshalByRefObjectChannelProxy
                    mobjTCPChannelProxy.Configure(aChannelConfig)
                Case ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.WebService
                    Throw New Exception("Use a different Configure method.")
                Case Else
                    Throw New Exception("ProxyType Error.")
            End Select

            'set our proxy type
            Me.menuProxyType = aProxyType
        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Sets up the SOAP channel with a client protocol instance, a service URL, a certificate path
    ''' and a proxy host. Reading WebServiceProxy already switches menuProxyType to WebService
    ''' before the channel is configured, so the recorded kind changes even when the channel's
    ''' Configure throws.
    ''' </summary>
    Protected Sub Configure(ByVal WSInterface As System.Web.Services.Protocols.SoapHttpClientProtocol, _
    ByVal URL As String, ByVal CertificatePathFileName As String, ByVal DomainProxy As String)
        Try
            'configure webservice channel
            Me.WebServiceProxy.Configure(WSInterface, URL, CertificatePathFileName, DomainProxy)

            'set our proxy type
            Me.menuProxyType = ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.WebService
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same as above without a proxy host. The shared SOAP channel object is reused if one already
    ''' exists.
    ''' </summary>
    Protected Sub Configure(ByVal WSInterface As System.Web.Services.Protocols.SoapHttpClientProtocol, _
    ByVal URL As String, ByVal CertificatePathFileName As String)
        Try
            'configure webservice channel
            Me.WebServiceProxy.Configure(WSInterface, URL, CertificatePathFileName)

            'set our proxy type
            Me.menuProxyType = ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.WebService
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Minimal SOAP setup with only the protocol instance and URL. Repeated calls reconfigure the
    ''' same SOAP channel object rather than creating a new one.
    ''' </summary>
    Protected Sub Configure(ByVal WSInterface As System.Web.Services.Protocols.SoapHttpClientProtocol, _
    ByVal URL As String)
        Try
            'configure webservice channel
            Me.WebServiceProxy.Configure(WSInterface, URL)

            'set our proxy type
            Me.menuProxyType = ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.WebService
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lazily creates the SOAP channel with the caller's location and returns that same instance
    ''' afterwards. Every read sets menuProxyType to WebService, so touching this property from new
    ''' code changes which branch Open takes.
    ''' </summary>
    Private ReadOnly Property WebServiceProxy() As SOAPChannelProxy
        Get
            If mobjSOAPChannelProxy Is Nothing Then
                mobjSOAPChannelProxy = New SOAPChannelProxy(Me.CallerLocation)
            End If
            'change our proxy type
            Me.menuProxyType = ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.WebService
            Return Me.mobjSOAPChannelProxy

        End Get
    End Property

    ''' <summary>
    ''' Public, unlike the protected Configure overloads above, so callers outside subclasses can
    ''' point the plain HTTP web channel at a URL. The kind becomes HTTPWeb only if the channel
    ''' accepts the URL.
    ''' </summary>
    Public Sub Configure(ByVal URL As String)
        Try
            'configure web channel
            Me.HTTPWebProxy.Configure(URL)

            'set our proxy type
            Me.menuProxyType = ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.HTTPWeb
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Routes the web request through ProxyServer. The port is a string and defaults to "8080" when
    ''' omitted.
    ''' </summary>
    Public Sub Configure(ByVal URL As String, ByVal ProxyServer As String, Optional ByVal ProxyServerPort As String = "8080")

        Try
            'configure web channel
            Me.HTTPWebProxy.Configure(URL, ProxyServer, ProxyServerPort)

            'set our proxy type
            Me.menuProxyType = ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.HTTPWeb
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds credentials for the proxy server to the overload above. The username and password are
    ''' passed through unchanged.
    ''' </summary>
    Public Sub Configure(ByVal URL As String, ByVal ProxyServer As String, ByVal UserName As String, ByVal Password As String, Optional ByVal ProxyServerPort As String = "8080")

        Try
            'configure web channel
            Me.HTTPWebProxy.Configure(URL, ProxyServer, UserName, Password, ProxyServerPort)

            'set our proxy type
            Me.menuProxyType = ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.HTTPWeb
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lazily creates the HTTP web channel with the caller's location. Unlike WebServiceProxy it
    ''' leaves menuProxyType alone, so the Configure callers set HTTPWeb themselves.
    ''' </summary>
    Private ReadOnly Property HTTPWebProxy() As HttpWebChannelProxy
        Get
            Try
                If mobjHTTPWebChannelProxy Is Nothing Then
                    mobjHTTPWebChannelProxy = New HttpWebChannelProxy(Me.CallerLocation)
                End If

                Return mobjHTTPWebChannelProxy
            Catch ex As Exception
                RaiseException(ex)
            End Try
            ' Reached only when the Try block did not return. In that case the calling Configure
            ' makes its member call on Nothing inside its own Try.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Opens whichever channel the last Configure recorded. HTTP and TCP need InterfaceType and
    ''' return the remoting object for it, while WebService and HTTPWeb ignore it and return the
    ''' channel's own Open result. For example, after Configure(URL) the kind is HTTPWeb, so Open()
    ''' returns what mobjHTTPWebChannelProxy.Open gives. Every failure goes through RaiseException,
    ''' and if that returns, the caller gets Nothing.
    ''' </summary>
    Public Function Open(Optional ByVal InterfaceType As Type = Nothing) As Object
        Dim retObject As Object = Nothing
        Try

            'open our proxy channel, we need a proxy type

            If Me.menuProxyType = ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.Null Then
                ' Stops Open when no Configure has recorded a kind. Any other unknown value is
                ' caught by the Case Else below.
                Throw New Exception("Me.menuProxyType is nothing.")
            End If

            Select Case menuProxyType
                Case ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.HTTP
                    ' The channel object is checked before InterfaceType, so a missing
                    ' configuration is reported ahead of a missing argument.
                    If Me.mobjHTTPChannelProxy Is Nothing = False Then
                        If InterfaceType Is Nothing Then
                            Throw New Exception("InterfaceType parameter required.")
                        End If
                        retObject = Me.mobjHTTPChannelProxy.Open(InterfaceType)
                        Exit Select
                    Else
                        Throw New Exception("Configuration failure, mobjHTTPChannelProxy Is Nothing")
                    End If
                Case ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.TCP
                    If Me.mobjTCPChannelProxy Is Nothing = False Then
                        If InterfaceType Is Nothing Then
                            Throw New Exception("InterfaceType parameter required.")
                        End If
                        retObject = Me.mobjTCPChannelProxy.Open(InterfaceType)
                        Exit Select
                    Else
                        Throw New Exception("Configuration failure, mobjTCPChannelProxy Is Nothing")
                    End If
                Case ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.WebService
                    If Me.mobjSOAPChannelProxy Is Nothing = False Then
                        retObject = Me.mobjSOAPChannelProxy.Open()
                        Exit Select
                    Else
                        Throw New Exception("Configuration failure, Me.mobjWebServiceProxy Is Nothing")
                    End If
                Case ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.HTTPWeb
                    If Me.mobjHTTPWebChannelProxy Is Nothing = False Then
                        retObject = Me.mobjHTTPWebChannelProxy.Open
                        Exit Select
                    Else
                        Throw New Exception("Configuration failure, Me.mobjHTTPWebChannelProxy Is Nothing")
                    End If
                Case Else
                    Throw New Exception("ProxyType Error.")
            End Select
        Catch ex As Exception
            RaiseException(ex)
        End Try

        Return retObject
    End Function

    ''' <summary>
    ''' Only the two remoting kinds can be closed; passing WebService, HTTPWeb or Null lands in the
    ''' error branch. The kind comes from the argument rather than from menuProxyType, and a channel
    ''' that was never created is skipped without error.
    ''' </summary>
    Public Sub Close(ByVal aProxyType As ValreRa.NetzFrame.Data.Remoting.Client.ProxyType)
        Try
            Select Case aProxyType
                Case ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.HTTP
                    If Not Me.mobjHTTPChannelProxy Is Nothing Then
                        Me.mobjHTTPChannelProxy.Close()
                    End If
                Case ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.TCP
                    If Not Me.mobjTCPChannelProxy Is Nothing Then
                        Me.mobjTCPChannelProxy.Close()
                    End If
                Case Else
                    Throw New Exception("ProxyType Error.")
            End Select
        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Interface route to the SOAP channel. It checks only that the channel object exists, not
    ''' menuProxyType, so it still works after a later Configure has switched the kind. It returns
    ''' Nothing if the channel is missing and RaiseException returns.
    ''' </summary>
    Private Function WebServiceProxy_Open() As System.Web.Services.Protocols.SoapHttpClientProtocol Implements ValreRa.NetzFrame.Data.Remoting.WebServiceProxy.Open
        Dim RetVal As System.Web.Services.Protocols.SoapHttpClientProtocol = Nothing

        Try
            If Not Me.mobjSOAPChannelProxy Is Nothing Then
                RetVal = Me.mobjSOAPChannelProxy.Open()
            Else
                Throw New Exception("Configuration failure, mobjWebServiceProxy Is Nothing")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try

        Return RetVal

    End Function

    ''' <summary>
    ''' Interface route to the HTTP web channel that returns the result as a StringCollection. Like
    ''' the other interface methods, it ignores menuProxyType.
    ''' </summary>
    Private Function HTTPWebProxy_Open() As System.Collections.Specialized.StringCollection Implements ValreRa.NetzFrame.Data.Remoting.HTTPWebProxy.Open
        Dim theReturnString As System.Collections.Specialized.StringCollection = Nothing

        Try
            If Not Me.mobjHTTPWebChannelProxy Is Nothing Then
                theReturnString = Me.mobjHTTPWebChannelProxy.Open
            Else
                Throw New Exception("Configuration failure, mobjHTTPWebChannelProxy Is Nothing")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try

        Return theReturnString

    End Function

    ''' <summary>
    ''' Same channel, returning a String array instead. The flag is passed to the channel unchanged.
    ''' </summary>
    Private Function HTTPWebProxy_Open(ByVal ReturnAsStringArray As Boolean) As String() Implements ValreRa.NetzFrame.Data.Remoting.HTTPWebProxy.Open
        Dim theReturnArray As String() = Nothing

        Try
            If Not Me.mobjHTTPWebChannelProxy Is Nothing Then
                theReturnArray = Me.mobjHTTPWebChannelProxy.Open(ReturnAsStringArray)
            Else
                Throw New Exception("Configuration failure, mobjHTTPWebChannelProxy Is Nothing")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try

        Return theReturnArray

    End Function

    ''' <summary>
    ''' Same channel, asking it to write its result to the given path instead of returning it.
    ''' </summary>
    Private Sub HTTPWebProxy_Open(ByVal OutputToPathFileName As String) Implements ValreRa.NetzFrame.Data.Remoting.HTTPWebProxy.Open
        Try
            If Not Me.mobjHTTPWebChannelProxy Is Nothing Then
                Me.mobjHTTPWebChannelProxy.Open(OutputToPathFileName)
            Else
                Throw New Exception("Configuration failure, mobjHTTPWebChannelProxy Is Nothing")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

#Region " Events "

    ''' <summary>
    ''' One handler serves the ExceptionMessage event of both remoting channels, and the Message
    ''' handler below does the same. The remaining HTTP and TCP events each have a separate handler
    ''' per channel that forwards in the same way.
    ''' </summary>
    Private Sub mobjHTTPChannelProxy_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles mobjHTTPChannelProxy.ExceptionMessage, mobjTCPChannelProxy.ExceptionMessage
        'the is played to help us inspect the error messages
        'polled through here
        RaiseException(Message, ExceptionType)
    End Sub

    Private Sub mobjHTTPChannelProxy_Message(ByVal What As String) Handles mobjHTTPChannelProxy.Message, mobjTCPChannelProxy.Message
        RaiseMessage(What)
    End Sub

    Private Sub mobjHTTPChannelProxy_ExceptionMessages(ByVal ErrorMessages As StringCollection) Handles mobjHTTPChannelProxy.ExceptionMessages
        RaiseException(ErrorMessages)
    End Sub

    Private Sub mobjHTTPChannelProxy_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjHTTPChannelProxy.ExceptionPage
        RaiseException(ErrorPageURL)
    End Sub

    ''' <summary>
    ''' The object the channel failed on is forwarded together with the exception, so the base class
    ''' receives both.
    ''' </summary>
    Private Sub mobjHTTPChannelProxy_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjHTTPChannelProxy.ExceptionReflection
        'bubble the event up
        RaiseException(Ex, BustedObjectToReflect)
    End Sub

    Private Sub mobjHTTPChannelProxy_Message2(ByVal What As String, ByVal What2 As String) Handles mobjHTTPChannelProxy.Message2
        'bubble the event up
        RaiseMessage(What, What2)
    End Sub

    Private Sub mobjHTTPChannelProxy_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjHTTPChannelProxy.Message3
        'bubble the event up
        RaiseMessage(What, What2, What3)
    End Sub

    Private Sub mobjTCPChannelProxy_ExceptionMessages(ByVal ErrorMessages As StringCollection) Handles mobjTCPChannelProxy.ExceptionMessages
        RaiseException(ErrorMessages)
    End Sub

    Private Sub mobjTCPChannelProxy_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjTCPChannelProxy.ExceptionPage
        RaiseException(ErrorPageURL)
    End Sub

    Private Sub mobjTCPChannelProxy_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjTCPChannelProxy.ExceptionReflection
        'bubble the event up
        RaiseException(Ex, BustedObjectToReflect)
    End Sub

    Private Sub mobjTCPChannelProxy_Message2(ByVal What As String, ByVal What2 As String) Handles mobjTCPChannelProxy.Message2
        'bubble the event up
        RaiseMessage(What, What2)
    End Sub

    Private Sub mobjTCPChannelProxy_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjTCPChannelProxy.Message3
        'bubble the event up
        RaiseMessage(What, What2, What3)
    End Sub

    ''' <summary>
    ''' Only the HTTP remoting channel's Exception event is handed to MessageCatcher; the TCP one
    ''' goes straight to RaiseException. What MessageCatcher reports comes back through its own
    ''' Exception and ExceptionMessage handlers further down. A failure inside Listen itself is
    ''' forwarded directly.
    ''' </summary>
    Private Sub mobjHTTPChannelProxy_Exception(ByVal Ex As System.Exception) Handles mobjHTTPChannelProxy.Exception
        Try
            'listen to the error that was raised
            Me.MessageCatcher.Listen(Ex)
        Catch ex2 As Exception
            RaiseException(ex2)
        End Try
    End Sub

    Private Sub mobjTCPChannelProxy_Exception(ByVal Ex As System.Exception) Handles mobjTCPChannelProxy.Exception
        'bubble the event up
        RaiseException(Ex)
    End Sub

    Private Sub mobjTCPChannelProxy_Warning(ByVal Message As String) Handles mobjTCPChannelProxy.Warning
        'bubble the event up
        RaiseWarning(Message)
    End Sub

    Private Sub mobjHTTPChannelProxy_Warning(ByVal Message As String) Handles mobjHTTPChannelProxy.Warning
        'bubble the event up
        RaiseWarning(Message)
    End Sub

    ''' <summary>
    ''' The SOAP and HTTP web channel handlers from here on forward each event unchanged to the
    ''' matching base-class member.
    ''' </summary>
    Private Sub mobjSOAPChannelProxy_Exception(ByVal Ex As System.Exception) Handles mobjSOAPChannelProxy.Exception
        'bubble the event up
        RaiseException(Ex)
    End Sub

    Private Sub mobjHTTPWebChannelProxy_Exception(ByVal Ex As System.Exception) Handles mobjHTTPWebChannelProxy.Exception
        'bubble the event up
        RaiseException(Ex)
    End Sub

    Private Sub mobjSOAPChannelProxy_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles mobjSOAPChannelProxy.ExceptionMessage
        'bubble the event up
        RaiseException(ErrorMessage, ExceptionType)
    End Sub

    Private Sub mobjSOAPChannelProxy_ExceptionMessages(ByVal ErrorMessages As StringCollection) Handles mobjSOAPChannelProxy.ExceptionMessages
        'bubble the event up
        RaiseException(ErrorMessages)
    End Sub

    Private Sub mobjSOAPChannelProxy_Message(ByVal What As String) Handles mobjSOAPChannelProxy.Message
        'bubble the event up
        RaiseMessage(What)
    End Sub

    Private Sub mobjSOAPChannelProxy_Warning(ByVal Message As String) Handles mobjSOAPChannelProxy.Warning
        'bubble the event up
        RaiseWarning(Message)
    End Sub

    Private Sub mobjHTTPWebChannelProxy_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles mobjHTTPWebChannelProxy.ExceptionMessage
        'bubble the event up
        RaiseException(ErrorMessage, ExceptionType)
    End Sub

    Private Sub mobjHTTPWebChannelProxy_ExceptionMessages(ByVal ErrorMessages As StringCollection) Handles mobjHTTPWebChannelProxy.ExceptionMessages
        'bubble the event up
        RaiseException(ErrorMessages)
    End Sub

    Private Sub mobjHTTPWebChannelProxy_Message(ByVal What As String) Handles mobjHTTPWebChannelProxy.Message
        'bubble the event up
        RaiseMessage(What)
    End Sub

    Private Sub mobjHTTPWebChannelProxy_Warning(ByVal Message As String) Handles mobjHTTPWebChannelProxy.Warning
        'bubble the event up
        RaiseWarning(Message)
    End Sub

    ''' <summary>
    ''' Receives what MessageCatcher produced after Listen, completing the route started in
    ''' mobjHTTPChannelProxy_Exception.
    ''' </summary>
    Private Sub mobjMessageCatcher_Exception(ByVal Ex As System.Exception) Handles mobjMessageCatcher.Exception
        'bubble the event up
        RaiseException(Ex)
    End Sub

    Private Sub mobjMessageCatcher_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles mobjMessageCatcher.ExceptionMessage
        'bubble the event up
        RaiseException(ErrorMessage, ExceptionType)
    End Sub

#End Region

    ''' <summary>
    ''' Lazily creates the MessageCatcher. Because the field is declared WithEvents, assigning it
    ''' here attaches the two MessageCatcher handlers above.
    ''' </summary>
    Private ReadOnly Property MessageCatcher() As MessageCatcher
        Get
            If mobjMessageCatcher Is Nothing Then
                mobjMessageCatcher = New MessageCatcher()
            End If
            Return mobjMessageCatcher
        End Get
    End Property

End Class
