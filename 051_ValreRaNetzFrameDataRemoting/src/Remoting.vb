Imports System
Imports System.Runtime.Remoting.Channels.tcp
Imports System.Runtime.Remoting.Channels.http
Imports System.Collections
Public Interface Dictionary
    ReadOnly Property Properties() As System.Collections.IDictionary
End Interface

''' <summary>
''' Enums marked Serializable are stored and sent as their integer value, so the numbers assigned
''' below must stay fixed once data has been saved.
''' </summary>
<Serializable()> _
Public Enum HTTPChannelType
    ''' <summary>
    ''' Null (0) is what ChannelConfig.HTTPChannelType reads back when no value has been stored for
    ''' the channel.
    ''' </summary>
    Null = 0
    HTTPHostChannel = 1
    HTTPIISChannel = 2
    HTTPSIISChannel = 3
    ' The names that the other parts give to these channels: plain HTTP to the own host, HTTP
    ' through IIS, and HTTPS (SSL) through IIS.
    HTTP = HTTPHostChannel
    ''' <summary>
    ''' Every alias shares the number of one of the three base members: HTTP, Binary and
    ''' DecryptedHTTPChannel are all 1, HTTPWeb is 2, and HTTPS, SecureHTTPChannel and TCPSSL are 3.
    ''' Code that compares or stores these values therefore cannot tell aliases of the same number
    ''' apart.
    ''' </summary>
    Binary = HTTPHostChannel
    DecryptedHTTPChannel = HTTPHostChannel
    HTTPWeb = HTTPIISChannel
    HTTPS = HTTPSIISChannel
    SecureHTTPChannel = HTTPSIISChannel
    TCPSSL = HTTPSIISChannel
End Enum

<Serializable()> _
Public Enum ProtocolType
    HTTP = 0
    HTTPS = 1
    TCP = 2
End Enum

''' <summary>
''' These interfaces are views of ChannelConfig, each limited to the settings that one kind of
''' channel uses. Members that appear in several views, such as Name or Port, map to a single stored
''' key, so setting Port through one view changes it in every view.
''' </summary>
Public Interface TcpChannelConfig
    Property Name As String
    Property Priority As Integer
    Property MachineName As String
    Property Port As Integer
    Property SuppressChannelData As Boolean
    Property UseIpAddress As Boolean
    Property BindTo As String
    Property RejectRemoteRequests As Boolean
    Property ExclusiveAddressUse As Boolean
End Interface

Public Interface TcpServerChannelConfig
    Property Name As String
    Property Priority As Integer
    Property Port As Integer
    Property SuppressChannelData As Boolean
    Property UseIpAddress As Boolean
    Property BindTo As String
    Property RejectRemoteRequests As Boolean
    Property ExclusiveAddressUse As Boolean
    Property EncryptionKeyPathFileName As String
    Property TypeFilterLevel As System.Runtime.Serialization.Formatters.TypeFilterLevel
End Interface

Public Interface TcpClientChannelConfig
    Property Name As String
    Property Priority As Integer
    Property MachineName As String
    Property EncryptionKeyPathFileName As String
    Property DomainHost As String
    Property MarshalByRefObjectType As String
    Property Port As Integer
    Property TypeFilterLevel As System.Runtime.Serialization.Formatters.TypeFilterLevel
End Interface

Public Interface HttpChannelConfig
    Property Name As String
    Property Priority As Integer
    Property ClientConnectionLimit As Integer
    Property ProxyName As String
    Property ProxyPort As Integer
    Property TimeOut As Integer
    Property MachineName As String
    Property AllowAutoDirect As Boolean
    Property Credentials As System.Net.ICredentials
    Property UseAuthenticatedConnectionSharing As Boolean
    Property UnsafeAuthenticatedConnectionSharing As Boolean
    Property ConnectionGroupName As String
    Property Port As Integer
    Property SuppressChannelData As Boolean
    Property UseIpAddress As Boolean
    Property BindTo As String
    Property Listen As Boolean
    Property ExclusiveAddressUse As Boolean
End Interface

Public Interface HttpServerChannelConfig
    Property Name As String
    Property Priority As Integer
    Property Port As Integer
    Property SuppressChannelData As Boolean
    Property UseIpAddress As Boolean
    Property BindTo As String
    Property Listen As Boolean
    Property ExclusiveAddressUse As Boolean
    Property EncryptionKeyPathFileName As String
    Property TypeFilterLevel As System.Runtime.Serialization.Formatters.TypeFilterLevel
End Interface

Public Interface HttpClientChannelConfig
    Property Name As String
    Property Priority As Integer
    Property ClientConnectionLimit As Integer
    Property ProxyName As String
    Property ProxyPort As Integer
    Property TimeOut As Integer
    Property MachineName As String
    Property AllowAutoDirect As Boolean
    Property Credentials As System.Net.ICredentials
    Property UseAuthenticatedConnectionSharing As Boolean
    Property UnsafeAuthenticatedConnectionSharing As Boolean
    Property ConnectionGroupName As String
    Property EncryptionKeyPathFileName As String
    Property HTTPChannelType As HTTPChannelType
    Property DomainHost As String
    Property MarshalByRefObjectType As String
    Property Port As Integer
    Property UseDefaultProxy As Boolean
    Property TypeFilterLevel As System.Runtime.Serialization.Formatters.TypeFilterLevel
End Interface

''' <summary>
''' Keeps one channel's settings as keys in a section of the .ini file handled by the InitZFile
''' base. Every implementing property is Private, so callers reach a setting only by casting to one
''' of the interfaces. Each string or number setting has a sentinel ("-1", -1, or -99 for TimeOut).
''' The getter returns that sentinel when nothing is stored, and Properties uses it to leave the key
''' out.
''' </summary>
<Serializable()> _
Public Class ChannelConfig : Inherits HardDrive.InitZFile
Implements Dictionary
Implements TcpChannelConfig
Implements TcpServerChannelConfig
Implements TcpClientChannelConfig
Implements HttpChannelConfig
Implements HttpServerChannelConfig
Implements HttpClientChannelConfig

    ''' <summary>
    ''' Section name that every setting is read from and written to. It is the channel name plus
    ''' "ChannelConfig", so channel "Main" uses section "MainChannelConfig".
    ''' </summary>
    Private mstrChannelName As String
    ''' <summary>
    ''' Credentials are held only in this field and, unlike the other settings, are not written to
    ''' the file.
    ''' </summary>
    Private mobjICredentials As System.Net.ICredentials

    ''' <summary>
    ''' All instances built this way use the fixed section "AssignedChannelConfig" in the default
    ''' file. Each one writes a new Name of "Z" followed by GuidZ.Short(), so the Name stored in
    ''' that shared section is replaced on every construction.
    ''' </summary>
    Public Sub New()
        MyBase.New("ValreRa.NetzFrame.Data.Remoting.ChannelConfig.ini", False)
        Try
            mstrChannelName = "AssignedChannelConfig"
            ' The section must be assigned before Name, because the Name setter writes into
            ' mstrChannelName.
            Name = "Z" & GuidZ.Short()
        Catch Ex As Exception
            ' Failures in setting the section or writing the name go to the base's RaiseException
            ' instead of leaving the constructor directly.
            MyBase.RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' The channel name is used both for the section and as the stored Name. For example,
    ''' New("Tcp1") writes Name = "Tcp1" under section "Tcp1ChannelConfig".
    ''' </summary>
    Public Sub New(ByVal ChannelName As String)
        MyBase.New("ValreRa.NetzFrame.Data.Remoting.ChannelConfig.ini", False)
        Try
            mstrChannelName = ChannelName & "ChannelConfig"
            Name = ChannelName
        Catch Ex As Exception
            MyBase.RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a file chosen by the caller and does not write Name, so Name reads whatever that
    ''' section already holds, or "-1" if the key is missing. There is no Try here, so errors
    ''' surface directly to the caller.
    ''' </summary>
    Public Sub New(ByVal PathFileName As String, ByVal ChannelName As String)
        MyBase.New(PathFileName, False)
        mstrChannelName = ChannelName & "ChannelConfig"
    End Sub

    ''' <summary>
    ''' One stored key implements Name for all six channel interfaces, so every view sees the same
    ''' value.
    ''' </summary>
    Private Property Name() As String Implements HttpChannelConfig.Name, HttpClientChannelConfig.Name, HttpServerChannelConfig.Name, TcpChannelConfig.Name, TcpClientChannelConfig.Name, TcpServerChannelConfig.Name
        Get
            ' "-1" is the fallback when the key is missing, and it is the sentinel Properties
            ' checks before adding "name".
            Return Str(mstrChannelName, "Name", "-1")
        End Get
        Set(ByVal Value As String)
            Str(mstrChannelName, "Name", "-1") = Value
        End Set
    End Property

    Private Property Priority() As Integer Implements HttpChannelConfig.Priority, HttpClientChannelConfig.Priority, HttpServerChannelConfig.Priority, TcpChannelConfig.Priority, TcpClientChannelConfig.Priority, TcpServerChannelConfig.Priority
        Get
            Return Int(mstrChannelName, "Priority", -1)
        End Get
        Set(ByVal Value As Integer)
            Int(mstrChannelName, "Priority", -1) = Value
        End Set
    End Property

    Private Property ClientConnectionLimit() As Integer Implements HttpChannelConfig.ClientConnectionLimit, HttpClientChannelConfig.ClientConnectionLimit
        Get
            Return Int(mstrChannelName, "ClientConnectionLimit", -1)
        End Get
        Set(ByVal Value As Integer)
            Int(mstrChannelName, "ClientConnectionLimit", -1) = Value
        End Set
    End Property

    Private Property ProxyName() As String Implements HttpChannelConfig.ProxyName, HttpClientChannelConfig.ProxyName
        Get
            Return Str(mstrChannelName, "ProxyName", "-1")
        End Get
        Set(ByVal Value As String)
            Str(mstrChannelName, "ProxyName", "-1") = Value
        End Set
    End Property

    Private Property ProxyPort() As Integer Implements HttpChannelConfig.ProxyPort, HttpClientChannelConfig.ProxyPort
        Get
            Return Int(mstrChannelName, "ProxyPort", -1)
        End Get
        Set(ByVal Value As Integer)
            Int(mstrChannelName, "ProxyPort", -1) = Value
        End Set
    End Property

    ''' <summary>
    ''' TimeOut uses -99 rather than -1 as its not-set value, so a stored -1 counts as a real value
    ''' and still reaches Properties as "timeout". The check in Properties must stay at -99 to
    ''' match.
    ''' </summary>
    Private Property TimeOut() As Integer Implements HttpChannelConfig.TimeOut, HttpClientChannelConfig.TimeOut
        Get
            Return Int(mstrChannelName, "TimeOut", -99)
        End Get
        Set(ByVal Value As Integer)
            Int(mstrChannelName, "TimeOut", -99) = Value
        End Set
    End Property

    Private Property Port() As Integer Implements HttpChannelConfig.Port, HttpClientChannelConfig.Port, HttpServerChannelConfig.Port, TcpChannelConfig.Port, TcpClientChannelConfig.Port, TcpServerChannelConfig.Port
        Get
            Return Int(mstrChannelName, "Port", -1)
        End Get
        Set(ByVal Value As Integer)
            Int(mstrChannelName, "Port", -1) = Value
        End Set
    End Property

    ''' <summary>
    ''' Boolean settings have no not-set value. Properties always adds them, using the default given
    ''' here (False) when nothing is stored.
    ''' </summary>
    Private Property SuppressChannelData() As Boolean Implements HttpChannelConfig.SuppressChannelData, HttpServerChannelConfig.SuppressChannelData, TcpChannelConfig.SuppressChannelData, TcpServerChannelConfig.SuppressChannelData
        Get
            Return Bool(mstrChannelName, "SuppressChannelData", False)
        End Get
        Set(ByVal Value As Boolean)
            Bool(mstrChannelName, "SuppressChannelData", False) = Value
        End Set
    End Property

    ''' <summary>
    ''' The default is True, so an unset channel still reports useIpAddress = True in Properties.
    ''' </summary>
    Private Property UseIpAddress() As Boolean Implements HttpChannelConfig.UseIpAddress, HttpServerChannelConfig.UseIpAddress, TcpChannelConfig.UseIpAddress, TcpServerChannelConfig.UseIpAddress
        Get
            Return Bool(mstrChannelName, "UseIPAddress", True)
        End Get
        Set(ByVal Value As Boolean)
            Bool(mstrChannelName, "UseIPAddress", True) = Value
        End Set
    End Property

    Private Property BindTo() As String Implements HttpChannelConfig.BindTo, HttpServerChannelConfig.BindTo, TcpChannelConfig.BindTo, TcpServerChannelConfig.BindTo
        Get
            Return Str(mstrChannelName, "BindTo", "-1")
        End Get
        Set(ByVal Value As String)
            Str(mstrChannelName, "BindTo", "-1") = Value
        End Set
    End Property

    Private Property MachineName() As String Implements HttpChannelConfig.MachineName, HttpClientChannelConfig.MachineName, TcpChannelConfig.MachineName, TcpClientChannelConfig.MachineName
        Get
            Return Str(mstrChannelName, "MachineName", "-1")
        End Get
        Set(ByVal Value As String)
            Str(mstrChannelName, "MachineName", "-1") = Value
        End Set
    End Property

    Private Property AllowAutoDirect() As Boolean Implements HttpChannelConfig.AllowAutoDirect, HttpClientChannelConfig.AllowAutoDirect
        Get
            Return Bool(mstrChannelName, "AllowAutoDirect", True)
        End Get
        Set(ByVal Value As Boolean)
            Bool(mstrChannelName, "AllowAutoDirect", True) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the in-memory credentials if they have been set, otherwise
    ''' CredentialCache.DefaultCredentials, the security context of the current process. Assigning
    ''' Nothing restores that fallback.
    ''' </summary>
    Private Property Credentials() As System.Net.ICredentials Implements HttpChannelConfig.Credentials, HttpClientChannelConfig.Credentials
        Get
            If Not (mobjICredentials Is Nothing) Then
                Return mobjICredentials
            End If
            Return System.Net.CredentialCache.DefaultCredentials
        End Get
        Set(ByVal value As System.Net.ICredentials)
            mobjICredentials = value
        End Set
    End Property

    Private Property UseAuthenticatedConnectionSharing() As Boolean Implements HttpChannelConfig.UseAuthenticatedConnectionSharing, HttpClientChannelConfig.UseAuthenticatedConnectionSharing
        Get
            Return Bool(mstrChannelName, "UseAuthenticatedConnectionSharing", True)
        End Get
        Set(ByVal value As Boolean)
            Bool(mstrChannelName, "UseAuthenticatedConnectionSharing", True) = value
        End Set
    End Property

    Private Property UnsafeAuthenticatedConnectionSharing() As Boolean Implements HttpChannelConfig.UnsafeAuthenticatedConnectionSharing, HttpClientChannelConfig.UnsafeAuthenticatedConnectionSharing
        Get
            Return Bool(mstrChannelName, "UnsafeAuthenticatedConnectionSharing", False)
        End Get
        Set(ByVal Value As Boolean)
            Bool(mstrChannelName, "UnsafeAuthenticatedConnectionSharing", False) = Value
        End Set
    End Property

    ''' <summary>
    ''' EncryptionKeyPathFileName, DomainHost, MarshalByRefObjectType and HTTPChannelType are stored
    ''' but not placed in Properties, so code that needs them must read them through the interfaces.
    ''' </summary>
    Private Property EncryptionKeyPathFileName() As String Implements HttpClientChannelConfig.EncryptionKeyPathFileName, HttpServerChannelConfig.EncryptionKeyPathFileName, TcpClientChannelConfig.EncryptionKeyPathFileName, TcpServerChannelConfig.EncryptionKeyPathFileName
        Get
            Return Str(mstrChannelName, "EncryptionKeyPathFileName", "-1")
        End Get
        Set(ByVal Value As String)
            Str(mstrChannelName, "EncryptionKeyPathFileName", "-1") = Value
        End Set
    End Property

    Private Property Listen() As Boolean Implements HttpChannelConfig.Listen, HttpServerChannelConfig.Listen
        Get
            Return Bool(mstrChannelName, "Listen", False)
        End Get
        Set(ByVal Value As Boolean)
            Bool(mstrChannelName, "Listen", False) = Value
        End Set
    End Property

    Private Property RejectRemoteRequests() As Boolean Implements TcpChannelConfig.RejectRemoteRequests, TcpServerChannelConfig.RejectRemoteRequests
        Get
            Return Bool(mstrChannelName, "RejectRemoteRequests", False)
        End Get
        Set(ByVal Value As Boolean)
            Bool(mstrChannelName, "RejectRemoteRequests", False) = Value
        End Set
    End Property

    Private Property ExclusiveAddressUse() As Boolean Implements HttpChannelConfig.ExclusiveAddressUse, HttpServerChannelConfig.ExclusiveAddressUse, TcpChannelConfig.ExclusiveAddressUse, TcpServerChannelConfig.ExclusiveAddressUse
        Get
            Return Bool(mstrChannelName, "ExclusiveAddressUse", False)
        End Get
        Set(ByVal Value As Boolean)
            Bool(mstrChannelName, "ExclusiveAddressUse", False) = Value
        End Set
    End Property

    Private Property ConnectionGroupName() As String Implements HttpChannelConfig.ConnectionGroupName, HttpClientChannelConfig.ConnectionGroupName
        Get
            Return Str(mstrChannelName, "ConnectionGroupName", "-1")
        End Get
        Set(ByVal Value As String)
            Str(mstrChannelName, "ConnectionGroupName", "-1") = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as the enum's integer value; a missing key reads as 0, which is HTTPChannelType.Null.
    ''' </summary>
    Private Property HTTPChannelType() As HTTPChannelType Implements HttpClientChannelConfig.HTTPChannelType
        Get
            Return CType(Int(mstrChannelName, "HTTPChannelType", 0), HTTPChannelType)
        End Get
        Set(ByVal value As HTTPChannelType)
            Int(mstrChannelName, "HTTPChannelType") = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as an integer. The fallback is TypeFilterLevel.Low, whose value is 2, so an unset key
    ''' yields Low and Properties includes it.
    ''' </summary>
    Private Property TypeFilterLevel() As System.Runtime.Serialization.Formatters.TypeFilterLevel Implements HttpServerChannelConfig.TypeFilterLevel, TcpServerChannelConfig.TypeFilterLevel, HttpClientChannelConfig.TypeFilterLevel, TcpClientChannelConfig.TypeFilterLevel
        Get
            Return CType(Int(mstrChannelName, "TypeFilterLevel", CInt(System.Runtime.Serialization.Formatters.TypeFilterLevel.Low)), System.Runtime.Serialization.Formatters.TypeFilterLevel)
        End Get
        Set(ByVal value As System.Runtime.Serialization.Formatters.TypeFilterLevel)
            Int(mstrChannelName, "TypeFilterLevel", CInt(System.Runtime.Serialization.Formatters.TypeFilterLevel.Low)) = CInt(value)
        End Set
    End Property

    Private Property DomainHost() As String Implements HttpClientChannelConfig.DomainHost, TcpClientChannelConfig.DomainHost
        Get
            Return Str(mstrChannelName, "DomainHost", "-1")
        End Get
        Set(ByVal Value As String)
            Str(mstrChannelName, "DomainHost", "-1") = Value
        End Set
    End Property

    Private Property MarshalByRefObjectType() As String Implements HttpClientChannelConfig.MarshalByRefObjectType, TcpClientChannelConfig.MarshalByRefObjectType
        Get
            Return Str(mstrChannelName, "MarshalByRefObjectType", "-1")
        End Get
        Set(ByVal Value As String)
            Str(mstrChannelName, "MarshalByRefObjectType", "-1") = Value
        End Set
    End Property

    ''' <summary>
    ''' Turning this on resets ProxyName and ProxyPort to their sentinels, so Properties then leaves
    ''' out proxyName and proxyPort. Turning it off leaves them as they are, and this flag is not
    ''' added to Properties itself.
    ''' </summary>
    Private Property UseDefaultProxy() As Boolean Implements HttpClientChannelConfig.UseDefaultProxy
        Get
            Return Bool(mstrChannelName, "UseDefaultProxy", False)
        End Get
        Set(ByVal value As Boolean)
            Bool(mstrChannelName, "UseDefaultProxy", False) = value
            If value Then
                ProxyName = "-1"
                ProxyPort = -1
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds a new Hashtable on each read, keyed by the lower-camel property names that .NET
    ''' Remoting channel constructors accept. Number and string keys appear only when the value
    ''' differs from its sentinel. For example, with Port stored as 8085 and ProxyPort unset, the
    ''' table holds "port" = 8085 and no "proxyPort". Changes to the returned table are not written
    ''' back to the settings.
    ''' </summary>
    Private ReadOnly Property Properties() As System.Collections.IDictionary Implements Dictionary.Properties
        Get
            Try
                ' Hashtable.Add throws on a duplicate key, so each key may be added only once in
                ' the list below.
                Dim colDictionary As System.Collections.IDictionary = New Hashtable
                If Name <> "-1" Then
                    colDictionary.Add("name", Name)
                End If

                If Priority <> -1 Then
                    colDictionary.Add("priority", Priority)
                End If

                If ClientConnectionLimit <> -1 Then
                    colDictionary.Add("clientConnectionLimit", ClientConnectionLimit)
                End If

                If TimeOut <> -99 Then
                    colDictionary.Add("timeout", TimeOut)
                End If

                If ProxyName <> "-1" Then
                    colDictionary.Add("proxyName", ProxyName)
                End If

                If ProxyPort <> -1 Then
                    colDictionary.Add("proxyPort", ProxyPort)
                End If

                If Port <> -1 Then
                    colDictionary.Add("port", Port)
                End If

                ' These Boolean entries are added without a check, so the table always holds the
                ' same eight flags whatever the channel kind: suppressChannelData, useIpAddress,
                ' allowAutoRedirect, the two connection-sharing flags, listen,
                ' rejectRemoteRequests and exclusiveAddressUse.
                colDictionary.Add("suppressChannelData", SuppressChannelData)
                colDictionary.Add("useIpAddress", UseIpAddress)

                If BindTo <> "-1" Then
                    colDictionary.Add("bindTo", BindTo)
                End If

                If MachineName <> "-1" Then
                    colDictionary.Add("machineName", MachineName)
                End If

                ' The key is spelled allowAutoRedirect while the property is AllowAutoDirect, and
                ' whoever reads the table looks up this key spelling.
                colDictionary.Add("allowAutoRedirect", AllowAutoDirect)

                ' This value never comes from the file. It is the field, or the
                ' default-credentials fallback when the field is Nothing.
                If Not Credentials Is Nothing Then
                    colDictionary.Add("credentials", Credentials)
                End If

                colDictionary.Add("useAuthenticatedConnectionSharing", UseAuthenticatedConnectionSharing)
                colDictionary.Add("unsafeAuthenticatedConnectionSharing", UnsafeAuthenticatedConnectionSharing)

                If ConnectionGroupName <> "-1" Then
                    colDictionary.Add("connectionGroupName", ConnectionGroupName)
                End If

                colDictionary.Add("listen", Listen)
                colDictionary.Add("rejectRemoteRequests", RejectRemoteRequests)
                colDictionary.Add("exclusiveAddressUse", ExclusiveAddressUse)

                ' Only a stored 0 leaves out typeFilterLevel, because the unset fallback is Low
                ' (2). The value added is the enum itself, not its integer.
                If Not TypeFilterLevel = 0 Then
                    colDictionary.Add("typeFilterLevel", TypeFilterLevel)
                End If

                Return colDictionary

            Catch Ex As Exception
                ' If RaiseException returns instead of throwing, control leaves the Catch and the
                ' getter ends without a Return, so the caller receives Nothing.
                MyBase.RaiseException(Ex)
            End Try
        End Get

    End Property

End Class
