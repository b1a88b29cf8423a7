' Client-side proxy for administering the SSL server through remoting. Configure describes an SSL
' HTTP channel for the base proxy, Open obtains the remote administration object, and the members
' then forward each call to that object. Configure and Open must run first, because the remote
' object field stays Nothing until Open succeeds. Failures in CanConnect and Enabled go as text to
' a MessageCatcher, and the handlers at the end relay its events back out through this proxy.
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.AlbeMex.Admin.Interface
Imports ValreRa.NetzFrame.Data.Remoting
Imports ValreRa.NetzFrame.Data.Remoting.Client
Imports ValreRa.NetzFrame.Assembly.Local
Imports System.Collections.Specialized
Imports ValreRa.NetzFrame.Syztem


Namespace Client
    Public Class Proxy
        Inherits ValreRa.NetzFrame.Data.Remoting.Client.Proxy

        Implements WWD_SSLServer_Administration

        Public Sub New()
            ' Location is passed up before this class's field initializers run, so the catcher
            ' does not exist yet at this point.
            MyBase.New(Location)
        End Sub

#Region " Members "

        ' Catchers
        Private WithEvents mobjMessageCatcher As New MessageCatcher
        ' Stubs
        Private mobjWWDSSLServer As WWD_SSLServer_Administration

#End Region

#Region " BusinessLogix "

#Region " Public "

        Public Sub Configure(ByVal DomainHost As String, _
                             ByVal HTTPSChannelPort As Int16)

            Try
                ' The settings are filled in through HttpClientChannelConfig members but handed to
                ' the base Configure as a ChannelConfig.
                Dim lobjConfig As HttpClientChannelConfig = New ChannelConfig
                ' The path is appended to DomainHost as it stands, so a host ending in "/" gives a
                ' double slash before AlbeMex.
                lobjConfig.DomainHost = DomainHost & "/AlbeMex"
                lobjConfig.MarshalByRefObjectType = "ValreRa.AlbeMex.Server.SSL.Stub"
                lobjConfig.Port = HTTPSChannelPort
                lobjConfig.HTTPChannelType = HTTPChannelType.TCPSSL
                lobjConfig.UseDefaultProxy = True
                MyBase.Configure(ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.HTTPChannel, DirectCast(lobjConfig, ChannelConfig))
            Catch ex As Exception
                ' Errors are routed to RaiseException rather than rethrown here.
                RaiseException(ex)
            End Try

        End Sub

        Public Sub Open()

            Try
                mobjWWDSSLServer = MyBase.Open(GetType(ValreRa.AlbeMex.Admin.Interface.WWD_SSLServer_Administration))
                ' A Nothing result from the base Open becomes an exception, so it is reported the
                ' same way as a thrown failure.
                If mobjWWDSSLServer Is Nothing Then
                    Throw New Exception("AlbeMex SSL Proxy failed to open.")
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try

        End Sub

        Public ReadOnly Property CanConnect() As Boolean Implements WWD_SSLServer_Administration.CanConnect
            Get
                Try
                    ' If Open never succeeded, the field is Nothing and this access throws, so the
                    ' catch returns False instead of raising.
                    Return mobjWWDSSLServer.CanConnect
                Catch ex As Exception
                    ' The catcher filters the exception text: it turns known connection and
                    ' remoting failures into short messages and forwards anything else as an
                    ' exception.
                    mobjMessageCatcher.Listen(ex.Message)
                    Return False
                End Try
            End Get
        End Property

        Public ReadOnly Property Enabled() As BoolMessage Implements WWD_SSLServer_Administration.Enabled
            Get
                Try
                    Return mobjWWDSSLServer.Enabled
                Catch ex As Exception
                    mobjMessageCatcher.Listen(ex.Message)
                    ' On failure, the property's implicit return value is given Succeeded False
                    ' and the error text, so callers see the failure in the result as well as
                    ' through the catcher.
                    Enabled.Succeeded = False
                    Enabled.Message = ex.Message
                End Try
            End Get
        End Property

        Public Function Enable(ByVal Port As Short) As BoolMessage Implements WWD_SSLServer_Administration.Enable

            Try
                Return mobjWWDSSLServer.Enable(Port)
            Catch ex As Exception
                ' Enable fills its result the same way but bypasses the catcher and raises the raw
                ' exception directly.
                Enable.Succeeded = False
                Enable.Message = ex.Message
                RaiseException(ex)
            End Try

        End Function

#End Region

#End Region

#Region " Event Handlers "

        ''' <summary>
        ''' Each handler below relays one catcher event unchanged through this proxy's inherited
        ''' raise methods, so listeners on the proxy also see what the catcher produces while
        ''' filtering.
        ''' </summary>
        Private Sub mobjMessageCatcher_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjMessageCatcher.ExceptionMessage

            RaiseException(ErrorMessage, ExceptionType)

        End Sub

        Private Sub mobjMessageCatcher_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjMessageCatcher.ExceptionMessages

            RaiseException(ErrorMessages)

        End Sub

        Private Sub mobjMessageCatcher_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjMessageCatcher.ExceptionPage

            RaiseException(ErrorPageURL)

        End Sub

        Private Sub mobjMessageCatcher_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjMessageCatcher.ExceptionReflection

            RaiseException(Ex, BustedObjectToReflect)

        End Sub

        Private Sub mobjMessageCatcher_Message(ByVal What As String) Handles mobjMessageCatcher.Message

            RaiseMessage(What)

        End Sub

        Private Sub mobjMessageCatcher_Message2(ByVal What As String, ByVal What2 As String) Handles mobjMessageCatcher.Message2

            RaiseMessage(What, What2)

        End Sub

        Private Sub mobjMessageCatcher_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjMessageCatcher.Message3

            RaiseMessage(What, What2, What3)

        End Sub

#End Region

    End Class
End Namespace
