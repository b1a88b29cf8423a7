Imports ValreRa.NetzFrame.Data.Remoting.Channel
Imports ValreRa.NetzFrame.Security.Encryption

Imports Path = System.IO.Path
Imports File = System.IO.File
Imports System.Runtime.Remoting.Channels.Http
Imports System.Runtime.Remoting.Channels
Imports System.Reflection
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Callers reach its members only through the Web and Remoting interfaces, because every
''' implementing method is Private. Failures go to RaiseException instead of propagating, and if
''' that returns, a Function yields Nothing.
''' </summary>
<Serializable> Friend Class ProxySupport
    Inherits ValreRa.NetzFrame.Syztem.ObjectZ
    Implements Web, ValreRa.NetzFrame.Data.Remoting.Channel.Remoting

#Region " Class Member Declarations "
    ''' <summary>
    ''' Created on the first ClientCertificate call and kept after that, so later calls reuse one
    ''' validator, which is also the object installed as the process-wide certificate policy.
    ''' WithEvents lets the handlers at the end relay its notifications.
    ''' </summary>
    Private WithEvents mobjCertValidate As CertificateValidation
    ''' <summary>
    ''' Holds only the most recently loaded certificate, since each ClientCertificate call replaces
    ''' it.
    ''' </summary>
    Private mobjClientCertificate As X509Certificate
#End Region

    ''' <summary>
    ''' Loads the certificate file and also installs the shared validator for every server
    ''' certificate check in the application domain, not just for the caller's request. The flag
    ''' passed in is written onto that one validator, so the last call decides for all connections.
    ''' </summary>
    Private Function Web_ClientCertificate(ByVal CertificatePathFileName As String, Optional ByVal OverRideValidationResult As Boolean = True) As System.Security.Cryptography.X509Certificates.X509Certificate Implements Web.ClientCertificate
        Try
            If mobjCertValidate Is Nothing Then
                mobjCertValidate = New CertificateValidation
            End If
            'Load the client cert a file
            mobjClientCertificate = X509Certificate.CreateFromCertFile(CertificatePathFileName)

            'Tell the .NET runtime to use the custom certificate policy class for
            'validating the server certificate
            mobjCertValidate.OverRideValidationResult = OverRideValidationResult
            ' ServicePointManager is static, so this setting stays in force after this object is
            ' gone.
            Net.ServicePointManager.CertificatePolicy = mobjCertValidate

            Return mobjClientCertificate

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Function

    Private Function Web_DomainProxy(ByVal ProxyServer As String, ByVal UserName As String, ByVal Password As String, Optional ByVal ProxyServerPort As String = "8080") As System.Net.IWebProxy Implements Web.DomainProxy
        Try
            'Create a network credential object and load your server
            'username password in it.
            'You would do this only in the case that your
            'domain was required to authenticate with
            'an internet server.
            Dim NewWebProxy As System.Net.WebProxy
            Dim strProxyAddress As String = "http://" + ProxyServer + ":" + ProxyServerPort + "/"
            Dim proxyCache As New System.Net.CredentialCache
            ' A malformed host or port text makes this constructor throw, and the error passes to
            ' RaiseException, so no proxy is returned.
            Dim proxyUri As New Uri(strProxyAddress)
            proxyCache.Add(proxyUri, "Basic", _
            New System.Net.NetworkCredential(UserName, Password))
            ' The True argument makes requests to local addresses bypass the proxy.
            NewWebProxy = New System.Net.WebProxy(strProxyAddress, True)
            NewWebProxy.Credentials = proxyCache
            Return NewWebProxy

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Uses the same address as the Basic overload but authenticates as the current process
    ''' identity through DefaultCredentials. SOAPChannelProxy reaches this overload when it passes a
    ''' host and "8080".
    ''' </summary>
    Private Function Web_DomainProxy(ByVal ProxyServer As String, Optional ByVal ProxyServerPort As String = "8080") As System.Net.IWebProxy Implements Web.DomainProxy
        Try
            Dim NewWebProxy As System.Net.WebProxy
            Dim strProxyAddress As String = "http://" + ProxyServer + ":" + ProxyServerPort + "/"
            NewWebProxy = New System.Net.WebProxy(strProxyAddress, True)

            NewWebProxy.Credentials = System.Net.CredentialCache.DefaultCredentials
            Return NewWebProxy

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Uses the system-configured proxy rather than a named server, again with the process
    ''' identity's credentials. The HttpClientChannel overload below and two SOAPChannelProxy
    ''' Configure overloads rely on this one.
    ''' </summary>
    Private Function Web_DomainProxy() As System.Net.IWebProxy Implements Web.DomainProxy
        Try
            Dim NewWebProxy As New System.Net.WebProxy
            NewWebProxy = System.Net.WebProxy.GetDefaultProxy
            NewWebProxy.Credentials = System.Net.CredentialCache.DefaultCredentials
            Return NewWebProxy

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Reads the wrapped client channel from a private field by reflection and hands it to the
    ''' HttpClientChannel overload. ByRef lets either overload take the caller's variable, but
    ''' neither overload reassigns it.
    ''' </summary>
    Private Sub Remoting_DomainProxy(ByRef ClientChannel As System.Runtime.Remoting.Channels.Http.HttpChannel) Implements ValreRa.NetzFrame.Data.Remoting.Channel.Remoting.DomainProxy
        Try
            'Provide a proxy for use with the channel MBR object client procotol buffer
            Dim objType As Type = GetType(HttpChannel)
            Dim objFld As FieldInfo = _
                objType.GetField("_clientChannel", BindingFlags.NonPublic Or BindingFlags.Instance)
            'Mono names the field client
            If objFld Is Nothing Then objFld = objType.GetField("client", BindingFlags.NonPublic Or BindingFlags.Instance)

            ' If neither field name exists, objFld is Nothing and this line throws. The error
            ' lands in RaiseException and no proxy is set.
            Dim myClientChannel As HttpClientChannel = CType(objFld.GetValue(ClientChannel), HttpClientChannel)

            Remoting_DomainProxy(myClientChannel)

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

    Private Sub Remoting_DomainProxy(ByRef ClientChannel As System.Runtime.Remoting.Channels.Http.HttpClientChannel) Implements ValreRa.NetzFrame.Data.Remoting.Channel.Remoting.DomainProxy
        Try

            ' Writing the proxy into the private _proxyObject field affects only this channel. The
            ' Mono branch instead sets WebRequest.DefaultWebProxy, which later requests without
            ' their own proxy pick up.
            Dim objType1 As Type = GetType(HttpClientChannel)
            Dim objFld1 As FieldInfo = _
                objType1.GetField("_proxyObject", BindingFlags.NonPublic Or BindingFlags.Instance)

            'Mono's channel keeps no proxy object: its requests take the default web proxy
            If objFld1 Is Nothing Then
                Net.WebRequest.DefaultWebProxy = Web_DomainProxy()
            Else
                objFld1.SetValue(ClientChannel, Web_DomainProxy())
            End If

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' These handlers relay each validator event through this object's own RaiseException or
    ''' RaiseMessage with the same arguments, so listeners of ProxySupport also receive certificate
    ''' validation problems and messages.
    ''' </summary>
    Private Sub mobjCertValidate_Exception(ByVal Ex As System.Exception) Handles mobjCertValidate.Exception
        RaiseException(Ex)
    End Sub

    Private Sub mobjCertValidate_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjCertValidate.ExceptionMessage
        RaiseException(ErrorMessage, ExceptionType)
    End Sub

    Private Sub mobjCertValidate_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjCertValidate.ExceptionMessages
        RaiseException(ErrorMessages)
    End Sub

    Private Sub mobjCertValidate_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjCertValidate.ExceptionPage
        RaiseException(ErrorPageURL)
    End Sub

    Private Sub mobjCertValidate_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjCertValidate.ExceptionReflection
        RaiseException(Ex, BustedObjectToReflect)
    End Sub

    Private Sub mobjCertValidate_Message(ByVal What As String) Handles mobjCertValidate.Message
        RaiseMessage(What)
    End Sub

    Private Sub mobjCertValidate_Message2(ByVal What As String, ByVal What2 As String) Handles mobjCertValidate.Message2
        RaiseMessage(What, What2)
    End Sub

    Private Sub mobjCertValidate_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjCertValidate.Message3
        RaiseMessage(What, What2, What3)
    End Sub
End Class
