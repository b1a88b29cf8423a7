Option Explicit On
Option Strict On

Imports ValreRa.NetzFrame.Security
Imports ValreRa.NetzFrame.Syztem
Imports System.Net
Imports System.Collections.Specialized
Imports System.IO
Imports System.Web.Services.Protocols
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Http
Imports ValreRa.NetzFrame.Data.Remoting.Channel
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.Serialization.Formatters
Imports ValreRa.NetzFrame.Data.HardDrive

#Region " ENUMERATORS "
''' <summary>
''' Null is 0, so a ProxyType field left at its default means no type was chosen.
''' </summary>
<Serializable> Public Enum ProxyType
    [Null] = 0
    HTTP = 1
    TCP = 2
    WebService = 3
    HTTPWeb = 4
    ' The names that the other parts give to the HTTP remoting channel.
    Remoting = HTTP
    ''' <summary>
    ''' Remoting and HTTPChannel have the same value as HTTP, so a comparison or Select Case cannot
    ''' tell the three apart, and ToString on that value may return any of the three names.
    ''' </summary>
    HTTPChannel = HTTP
End Enum
#End Region

#Region " INTERFACES "
Namespace Global.ValreRa.NetzFrame.Data.Remoting
''' <summary>
''' A client proxy whose Open hands back a SOAP web service client.
''' </summary>
Public Interface WebServiceProxy
    Function Open() As SoapHttpClientProtocol
End Interface

''' <summary>
''' Three ways to read an HTTP resource: as a collection of text chunks, as an array of them, or
''' written to a file. HttpWebChannelProxy has Open members of these shapes.
''' </summary>
Public Interface HTTPWebProxy
    Function Open() As StringCollection
    Function Open(ByVal ReturnAsStringArray As Boolean) As String()
    Sub Open(ByVal OutputToPathFileName As String)
End Interface
End Namespace

Namespace Global.ValreRa.NetzFrame.Data.Remoting.Channel

Friend Interface Web
    ''' <summary>
    ''' Builds the IWebProxy for a web request: the default proxy, a named proxy server, or one with
    ''' credentials. The port is a string that defaults to "8080".
    ''' </summary>
    Overloads Function DomainProxy() As IWebProxy
    Overloads Function DomainProxy(ByVal ProxyServer As String, Optional ByVal ProxyServerPort As String = "8080") As IWebProxy
    Overloads Function DomainProxy(ByVal ProxyServer As String, ByVal UserName As String, ByVal Password As String, Optional ByVal ProxyServerPort As String = "8080") As IWebProxy
    Function ClientCertificate(ByVal CertificatePathFileName As String, Optional ByVal DefaultValidate As Boolean = True) As X509Certificate
End Interface

Friend Interface Remoting
    ''' <summary>
    ''' Sets up proxy use on an existing remoting channel. The channel is passed ByRef, so an
    ''' implementation may replace it.
    ''' </summary>
    Overloads Sub DomainProxy(ByRef ClientChannel As HttpClientChannel)
    Overloads Sub DomainProxy(ByRef ClientChannel As HttpChannel)
End Interface
End Namespace
#End Region

#Region " CLASSES "
''' <summary>
''' ValreRa NetzFrame.Data.Remoting.Client.MessageCatcher
''' </summary>
''' <remarks>
''' Helper
''' </remarks>
<Serializable> Friend Class MessageCatcher
    Inherits ObjectZ

    Private mbooHandle As Boolean
    Private menuExType As ExceptionType
    ''' <summary>
    ''' Shared by every MessageCatcher, so a message already reported by one instance is not
    ''' reported again by another until a different message comes in between.
    ''' </summary>
    Private Shared sstrLastMessage As String

    ''' <summary>
    ''' Turns an exception into a report: a repeat of the last message is dropped, known network
    ''' failures go out as a WebService message, and anything else is raised as the exception
    ''' itself.
    ''' </summary>
    Public Sub Listen(ByVal Ex As System.Exception)
        Try
            ' For example, two calls in a row that fail with the same text report once; a
            ' different message in between lets the first text through again.
            If sstrLastMessage = Ex.Message Then
                Exit Sub
            Else
                sstrLastMessage = Ex.Message
            End If

            ' The message text decides the kind: a server error response and a dropped connection
            ' both count as WebService errors.
            If InStr(Ex.Message, "The remote server returned an error") > 0 Then  'this needed a service from a remote machine (you know remote).
                mbooHandle = True
                menuExType = ExceptionType.WebService
            ElseIf InStr(Ex.Message, "The underlying connection was closed") > 0 Then
                mbooHandle = True
                menuExType = ExceptionType.WebService
            ElseIf InStr(Ex.Message, "Value cannot be null") > 0 Then
                ' A null-argument message is dropped silently, although it still becomes the last
                ' message remembered above.
                Exit Sub
            End If

            If mbooHandle = True Then
                RaiseException(Ex.Message, menuExType)
            Else
                RaiseException(Ex)
            End If
        Catch exc As Exception
            RaiseException(exc)
        End Try
    End Sub
End Class

''' <summary>
''' ValreRa NetzFrame.Data.Remoting.Client.HttpWebChannelProxy
''' </summary>
''' <remarks>
''' * uses System.Net.HttpWebRequest and System.Net.HttpWebResponse
''' </remarks>
<Serializable> Friend Class HttpWebChannelProxy
    Inherits ObjectZ

    Public Sub New(ByVal CallerLocation As String)
        MyBase.New(CallerLocation)
    End Sub

#Region " OBJECTS "
    Private mobjProxySupport As ProxySupport
    Private mobjWebRequest As WebRequest
#End Region

#Region " METHOD "
    Public Sub Configure(ByVal URL As String)
        Try
            mobjWebRequest = WebRequest.Create(URLy(URL))
            ' Through its Web view, ProxySupport gives the default proxy here, a named server in
            ' the next overload and a server with a login in the third.
            mobjWebRequest.Proxy = ProxySupport.DomainProxy
        Catch exc As Exception
            RaiseException(exc)
        End Try
    End Sub

    Public Sub Configure(ByVal URL As String, ByVal ProxyServer As String, Optional ByVal ProxyServerPort As String = "8080")
        Try
            mobjWebRequest = WebRequest.Create(URLy(URL))
            mobjWebRequest.Proxy = ProxySupport.DomainProxy(ProxyServer, ProxyServerPort)
        Catch exc As Exception
            RaiseException(exc)
        End Try
    End Sub

    Public Sub Configure(ByVal URL As String, ByVal ProxyServer As String, ByVal UserName As String, ByVal Password As String, Optional ByVal ProxyServerPort As String = "8080")
        Try
            mobjWebRequest = WebRequest.Create(URLy(URL))
            mobjWebRequest.Proxy = ProxySupport.DomainProxy(ProxyServer, UserName, Password, ProxyServerPort)
        Catch exc As Exception
            RaiseException(exc)
        End Try
    End Sub

    Private Function URLy(ByVal URL As String) As String
        Try
            If InStr(URL, "http://") = 0 And InStr(URL, "https://") = 0 Then
                Return "http://" & URL
            End If
            Return URL
        Catch exc As Exception
            RaiseException(exc)
        End Try
    End Function

    Public Function Open() As StringCollection
        Try
            If mobjWebRequest IsNot Nothing Then
                ' The request is sent here; Streamer reads the whole body in chunks, and then the
                ' response is closed.
                Dim mobjHttpResponser As HttpWebResponse = CType(mobjWebRequest.GetResponse(), HttpWebResponse)
                Dim objStringCollection As StringCollection = Streamer(mobjHttpResponser.GetResponseStream)
                mobjHttpResponser.Close()
                Return objStringCollection
            Else
                ' This is thrown inside the Try, so it is reported through RaiseException like any
                ' other failure.
                Throw New Exception("Me.mobjWebRequest has not been configured.")
            End If
        Catch exc As Exception
            ' If RaiseException returns, Open ends with Nothing, and the other functions here do
            ' the same after a failure.
            RaiseException(exc)
        End Try
    End Function

    Public Function Open(ByVal ReturnAsStringArray As Boolean) As String()
        ' This check sits outside the Try, so passing False throws to the caller instead of being
        ' raised.
        If Not ReturnAsStringArray Then Throw New Exception("ReturnAsStringArray must be true.")

        Try
            Dim intCounter As Integer
            Dim mobjStringCollection As StringCollection = Open()
            Dim strString As String
            ' The array is sized from the collection and holds one element per chunk, in order.
            Dim mstrStringArray(mobjStringCollection.Count - 1) As String

            For Each strString In mobjStringCollection
                mstrStringArray(intCounter) = strString
                intCounter += 1
            Next

            Return mstrStringArray
        Catch exc As Exception
            RaiseException(exc)
        End Try
    End Function

    Public Sub Open(ByVal OutputToPathFileName As String)
        Try
            Dim mobjfile As New HardDrive.File
            ' Any existing file is removed first, so opening it for append below writes into an
            ' empty file.
            If mobjfile.Exists(OutputToPathFileName.Trim, False) Then mobjfile.Delete(OutputToPathFileName.Trim, False)

            Dim mobjTextFile As New TextFile(OutputToPathFileName)
            mobjTextFile.Open(FileOpenMode.Append)
            ' The chunks from Open() are handed to the text file through its Strings property.
            mobjTextFile.Strings = Open()
        Catch exc As Exception
            RaiseException(exc)
        End Try
    End Sub

    Private Function Streamer(ByRef aStream As Stream) As StringCollection
        Try
            Dim objtextreader As StreamReader
            Dim space As System.Text.Encoding

            ' The body is decoded as UTF-8, whatever charset the response declares.
            space = System.Text.Encoding.GetEncoding("utf-8")
            objtextreader = New StreamReader(aStream, space)

            ' The buffer holds 257 chars, but each read takes at most 256. A chunk is whatever one
            ' Read returned, not a line, so a 600-char body can come back as 256, 256 and 88. Read
            ' may also return fewer chars before the end.
            Dim buffer(256) As Char
            Dim intSize As Integer = objtextreader.Read(buffer, 0, 256)
            Dim objStringCollection As New StringCollection
            Do While intSize > 0
                objStringCollection.Add(New String(buffer, 0, intSize))
                intSize = objtextreader.Read(buffer, 0, 256)
            Loop

            ' Both the response stream and the reader are closed before the chunks are returned.
            aStream.Close()
            objtextreader.Close()

            Return objStringCollection
        Catch exc As Exception
            RaiseException(exc)
        End Try
    End Function
#End Region

#Region " PROPERTY "
    Private ReadOnly Property ProxySupport() As Web
        Get
            Try
                ' Created on first use and then reused; the Web interface limits this class to the
                ' web-request members.
                If mobjProxySupport Is Nothing Then mobjProxySupport = New ProxySupport
                Return mobjProxySupport
            Catch exc As Exception
                RaiseException(exc)
            End Try
        End Get
    End Property
#End Region

End Class

''' <summary>
''' ValreRa NetzFrame.Data.Remoting.Client.HTTPMarshalByRefObjectChannelProxy
''' </summary>
''' <remarks>
''' * uses System.Runtime.Remoting.Channels.Http.HttpChannel
''' * implements web proxy support
''' </remarks>
<Serializable> Friend Class HTTPMarshalByRefObjectChannelProxy
    Inherits ObjectZ

#Region " OBJECTS "
    ''' <summary>
    ''' The channel config, with its Port set to 0 once configured; the real port is kept in
    ''' mintChannelPort.
    ''' </summary>
    Private mobjHttpClientChannelConfig As HttpClientChannelConfig
    Private mobjHTTPChannel As HttpChannel

    ''' <summary>
    ''' Holds the port that call will be made on. Broke out from Me.mobjHTTPClientChannelConfig.Port 
    ''' because would always have had to remember to zero it out.
    ''' </summary>
    Private mintChannelPort As Integer
#End Region

#Region " METHOD "
    Public Sub Configure(ByVal DomainHost As String, ByVal ChannelPort As Integer, ByVal MarshalByRefObjectType As String, ByVal aHTTPChannelType As HTTPChannelType)
        Try
            ' The given port is kept for the object URL built in Open, and the config's Port is
            ' set to 0 before its properties create the channel.
            mintChannelPort = ChannelPort

            mobjHttpClientChannelConfig = New ChannelConfig
            mobjHttpClientChannelConfig.DomainHost = DomainHost
            mobjHttpClientChannelConfig.Port = 0
            mobjHttpClientChannelConfig.MarshalByRefObjectType = MarshalByRefObjectType
            mobjHttpClientChannelConfig.HTTPChannelType = aHTTPChannelType

            Dim mobjClientFormatter As New SoapClientFormatterSinkProvider
            Dim mobjServerFormatter As New SoapServerFormatterSinkProvider

            ' Low limits which types the server-side formatter will deserialize on this channel.
            mobjServerFormatter.TypeFilterLevel = TypeFilterLevel.Low

            mobjHTTPChannel = New HttpChannel(CType(mobjHttpClientChannelConfig, Dictionary).Properties, mobjClientFormatter, mobjServerFormatter)
            ' This overload always applies the default proxy; the other applies it only when
            ' UseDefaultProxy is set.
            ProxySupport.DomainProxy(mobjHTTPChannel)

            ' Registration is process-wide; the channel stays registered until Close unregisters
            ' it.
            ChannelServices.RegisterChannel(mobjHTTPChannel)
        Catch exc As Exception
            RaiseException(exc)
        End Try
    End Sub

    Public Sub Configure(ByVal ChannelConfig As HttpClientChannelConfig)
        Try
            mintChannelPort = ChannelConfig.Port
            ChannelConfig.Port = 0
            mobjHttpClientChannelConfig = ChannelConfig

            Dim mobjClientFormatter As New SoapClientFormatterSinkProvider
            Dim mobjServerFormatter As New SoapServerFormatterSinkProvider

            mobjServerFormatter.TypeFilterLevel = ChannelConfig.TypeFilterLevel

            ' "-1" stands for no key file; when a key file is given, the encryption sinks are
            ' chained in.
            If ChannelConfig.EncryptionKeyPathFileName <> "-1" Then
                Dim mobjEncyrptionClientSinkProvider As New EncryptionClientSinkProvider(ChannelConfig.EncryptionKeyPathFileName)
                ' Exceptions from either encryption sink are routed into this object's
                ' RaiseException.
                AddHandler mobjEncyrptionClientSinkProvider.Exception, AddressOf RaiseException
                ' On the client side the formatter comes first and the encryption sink after it,
                ' so messages are serialized and then encrypted on the way out.
                mobjClientFormatter.Next = mobjEncyrptionClientSinkProvider

                Dim mobjEncyrptionServerSinkProvider As New EncryptionServerSinkProvider(ChannelConfig.EncryptionKeyPathFileName)
                AddHandler mobjEncyrptionServerSinkProvider.Exception, AddressOf RaiseException
                ' On the server side the order is reversed: the encryption sink runs first and
                ' hands decrypted data to the formatter.
                mobjEncyrptionServerSinkProvider.Next = mobjServerFormatter

                mobjHTTPChannel = New HttpChannel(CType(ChannelConfig, Dictionary).Properties, mobjClientFormatter, mobjEncyrptionServerSinkProvider)
            Else
                mobjHTTPChannel = New HttpChannel(CType(ChannelConfig, Dictionary).Properties, mobjClientFormatter, mobjServerFormatter)
            End If

            If ChannelConfig.UseDefaultProxy Then
                ProxySupport.DomainProxy(mobjHTTPChannel)
            End If

            ChannelServices.RegisterChannel(mobjHTTPChannel)
        Catch exc As Exception
            RaiseException(exc)
        End Try
    End Sub

    Public Function Open(ByVal InterfaceType As Type) As Object
        Try
            ' "-1" marks a value that was never set; all three values are required before a URL
            ' can be built.
            If mobjHttpClientChannelConfig.DomainHost = "-1" Then Throw New System.Exception("HTTPClientChannelConfig.DomainHost required.")
            If Me.mintChannelPort = -1 Then Throw New System.Exception("HTTPClientChannelConfig.Port required.")
            If mobjHttpClientChannelConfig.MarshalByRefObjectType = "-1" Then Throw New System.Exception("HTTPClientChannelConfig.MarshalByRefObjectType required.")

            Dim mobjMarshaledByRefProxy As Object
            ' The URL is the host and port from PortPut, then the type name and ".soap": host
            ' "srv/app", port 8080 and type "Calc" give "srv:8080/app/Calc.soap".
            Dim mstrHostPost As String = PortPut(mobjHttpClientChannelConfig.DomainHost, Me.mintChannelPort) & _
                mobjHttpClientChannelConfig.MarshalByRefObjectType & _
                ".soap"

            Dim mstrHostProtocol As String
            Select Case mobjHttpClientChannelConfig.HTTPChannelType
                ' HTTPWeb is sent over plain http, like HTTP; any other value, Null included,
                ' throws.
                Case HTTPChannelType.HTTP, HTTPChannelType.HTTPWeb
                    mstrHostProtocol = "http://" & mstrHostPost
                Case HTTPChannelType.HTTPS
                    mstrHostProtocol = "https://" & mstrHostPost
                Case Else
                    Throw New System.Exception("HTTPChannelType error - cannot be Null. Check ChannelConfig.")
            End Select

            ' Activator.GetObject only builds a transparent proxy; the server is first contacted
            ' when a member of the returned object is called.
            mobjMarshaledByRefProxy = Activator.GetObject(InterfaceType, mstrHostProtocol)

            Return mobjMarshaledByRefProxy

        Catch exc As Exception
            RaiseException(exc)
        End Try
    End Function

    Public Sub Close()
        Try
            ' Unregisters the channel made by the last Configure.
            ChannelServices.UnregisterChannel(mobjHTTPChannel)
        Catch exc As Exception
            RaiseException(exc)
        End Try
    End Sub

    Private Function PortPut(ByVal DomainHost As String, ByVal Port As Integer) As String
        Try
            ' The port goes right after the first path segment: "srv/app" with 8080 becomes
            ' "srv:8080/app/", and "srv" becomes "srv:8080/". Every segment after the first gets a
            ' trailing "/".
            If InStr(DomainHost, "/") > 0 Then
                Dim marrstrDomainHost() As String = DomainHost.Split("/"c)
                DomainHost = CStr(marrstrDomainHost(0) & ":" & Port.ToString & "/")
                Dim intCounter As Int16
                For intCounter = 1 To CShort(marrstrDomainHost.GetUpperBound(0))
                    DomainHost += marrstrDomainHost(intCounter) & "/"
                Next

                Return DomainHost
            Else
                DomainHost += ":" & Port.ToString & "/"
                Return DomainHost
            End If

        Catch exc As Exception
            RaiseException(exc)
        End Try
    End Function
#End Region

#Region " PROPERTY "
    Private ReadOnly Property ProxySupport() As Channel.Remoting
        Get
            Try
                ' Follows the same lazy pattern as the web proxy class, but is seen through the
                ' Remoting interface for channel setup.
                If mobjProxySupport Is Nothing Then mobjProxySupport = New ProxySupport
                Return mobjProxySupport
            Catch exc As Exception
                RaiseException(exc)
            End Try
        End Get
    End Property

    Private WithEvents mobjProxySupport As ProxySupport
    ''' <summary>
    ''' Proxy-setup errors are passed on as this object's own.
    ''' </summary>
    Private Sub mobjProxySupport_Exception(ByVal Ex As System.Exception) Handles mobjProxySupport.Exception
        RaiseException(Ex)
    End Sub
#End Region
End Class
#End Region
