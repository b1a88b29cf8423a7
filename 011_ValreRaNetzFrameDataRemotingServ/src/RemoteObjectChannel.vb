Imports System
Imports System.Security.Cryptography
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Remoting.Channels.Http
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.Remoting.Channel

''' <summary>
''' Hosts remote objects over an HTTP channel that both listens and calls out, using SOAP
''' formatting; call Configure once, then Open for each type to publish, and Close to stop
''' listening.
''' </summary>
<Serializable()> Public Class HTTPMarshalByRefObjectChannel
    Inherits ValreRa.NetzFrame.Syztem.ObjectZ

    ''' <summary>
    ''' Port recorded only after the channel has been registered, so Open's message shows the port
    ''' of the last successful Configure.
    ''' </summary>
    Dim mintHTTPChannelPort As Integer
    ''' <summary>
    ''' Left Nothing when Configure fails, and Open checks for that; Close does not clear it.
    ''' </summary>
    Dim mobjHttpChannel As Channels.Http.HttpChannel

    ''' <summary>
    ''' Builds a plain SOAP channel on the given port; for example, 8080 becomes the single "port"
    ''' entry of the property table handed to HttpChannel.
    ''' </summary>
    Public Sub Configure(ByVal ChannelPort As Integer)

        Try

            Dim lobjHTTPChannelProperties As New Hashtable()
            lobjHTTPChannelProperties.Add("port", ChannelPort)

            Dim lclhfSoapHttpServerFormatterSinkProvider As SoapClientFormatterSinkProvider
            Dim lservhfSoapHttpServerFormatterSinkProvider As New SoapServerFormatterSinkProvider()
            ' Low filter level limits which types the server formatter will deserialize from
            ' incoming SOAP messages.
            lservhfSoapHttpServerFormatterSinkProvider.TypeFilterLevel = TypeFilterLevel.Low
            lclhfSoapHttpServerFormatterSinkProvider = New SoapClientFormatterSinkProvider()

            ' The client provider handles outgoing calls made through this channel, and the server
            ' provider handles incoming requests on the port.
            mobjHttpChannel = New Channels.Http.HttpChannel(lobjHTTPChannelProperties, lclhfSoapHttpServerFormatterSinkProvider, lservhfSoapHttpServerFormatterSinkProvider)

            ' Registration starts listening; a port already in use or a channel already registered
            ' throws here and lands in the Catch, leaving the port field unchanged.
            Channels.ChannelServices.RegisterChannel(mobjHttpChannel)

            mintHTTPChannelPort = ChannelPort

        Catch ex As Exception

            ' Any failure in building or registering the channel is passed to RaiseException
            ' instead of being rethrown here.
            RaiseException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Takes the channel properties, port and filter level from a config object, and can insert
    ''' encryption providers when a key file path is supplied.
    ''' </summary>
    Public Sub Configure(ByVal ChannelConfig As HttpServerChannelConfig)

        Try

            Dim servhfSoapHttpServerFormatterSinkProvider As New SoapServerFormatterSinkProvider()
            servhfSoapHttpServerFormatterSinkProvider.TypeFilterLevel = ChannelConfig.TypeFilterLevel
            Dim clhfSoapHttpServerFormatterSinkProvider As New SoapClientFormatterSinkProvider()

            ' A key path of "-1" means no encryption, and the channel uses the SOAP providers
            ' alone.
            If Not ChannelConfig.EncryptionKeyPathFileName = "-1" Then

                ' On the server side the encryption provider comes first and the formatter is its
                ' Next, so it handles the raw stream before the SOAP formatter deserializes it.
                Dim esinkp As IServerChannelSinkProvider = New EncryptionServerSinkProvider(ChannelConfig.EncryptionKeyPathFileName)
                ' Errors raised inside the encryption providers are reported through this object's
                ' RaiseException.
                AddHandler DirectCast(esinkp, EncryptionServerSinkProvider).Exception, AddressOf RaiseException
                DirectCast(esinkp, EncryptionServerSinkProvider).Next = servhfSoapHttpServerFormatterSinkProvider

                Dim clEsinkp As IClientChannelSinkProvider = New EncryptionClientSinkProvider(ChannelConfig.EncryptionKeyPathFileName)
                AddHandler DirectCast(clEsinkp, EncryptionClientSinkProvider).Exception, AddressOf RaiseException
                ' On the client side the order is reversed: the formatter serializes first, and
                ' the encryption provider handles the serialized stream after it.
                clhfSoapHttpServerFormatterSinkProvider.Next = clEsinkp

                ' The config object must also be a Dictionary; if the cast fails, the channel
                ' stays unset and the exception goes to RaiseException.
                mobjHttpChannel = New Channels.Http.HttpChannel(DirectCast(ChannelConfig, Dictionary).Properties, clhfSoapHttpServerFormatterSinkProvider, esinkp)

            Else

                mobjHttpChannel = New Channels.Http.HttpChannel(DirectCast(ChannelConfig, Dictionary).Properties, clhfSoapHttpServerFormatterSinkProvider, servhfSoapHttpServerFormatterSinkProvider)

            End If

            Channels.ChannelServices.RegisterChannel(mobjHttpChannel)

            ' ChannelConfig.Port is read only for the message; the port actually bound comes from
            ' the Properties table.
            mintHTTPChannelPort = ChannelConfig.Port

        Catch ex As Exception

            RaiseException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Publishes the type as a Singleton, so one server instance answers every client, at the URI
    ''' "&lt;full type name&gt;.soap"; for example, MyNs.Svc becomes MyNs.Svc.soap.
    ''' </summary>
    Public Function Open(ByVal MarshalByRefObjectType As Type) As BoolMessage

        Try

            ' A channel that Configure could not make listens nowhere.
            If mobjHttpChannel Is Nothing Then Throw New Exception("HTTP Channel could not be created.")

            ' The type stays registered when the channel closes, and Mono refuses its URI a second
            ' time (the .NET Framework replaces it): a channel opened again serves it as it was.
            If Not Array.Exists(RemotingConfiguration.GetRegisteredWellKnownServiceTypes(), Function(e) e.ObjectUri = MarshalByRefObjectType.ToString & ".soap") Then
                Runtime.Remoting.RemotingConfiguration.RegisterWellKnownServiceType(MarshalByRefObjectType, MarshalByRefObjectType.ToString & ".soap", Runtime.Remoting.WellKnownObjectMode.Singleton)
            End If

            Dim lstrMessage As String = "HTTP Channel has been created for : " + MarshalByRefObjectType.ToString() + " on port : " + mintHTTPChannelPort.ToString()

            Open.Message = lstrMessage

            RaiseMessage(lstrMessage)

            ' Succeeded is set only once registration and the message have both gone through; on
            ' failure, Message carries the exception text instead.
            Open.Succeeded = True

        Catch ex As Exception

            Open.Message = ex.Message
            RaiseException(ex)

        End Try

    End Function

    ''' <summary>
    ''' Stops the channel from listening; registered service types stay in place.
    ''' </summary>
    Public Sub Close()

        Try

            Channels.ChannelServices.UnregisterChannel(mobjHttpChannel)

        Catch ex As Exception

            RaiseException(ex)

        End Try

    End Sub

End Class

''' <summary>
''' Server-only TCP counterpart of the HTTP class, with no client sink chain; the same Configure,
''' Open, Close order applies.
''' </summary>
<Serializable()> Public Class TCPMarshalByRefObjectChannel
    Inherits ValreRa.NetzFrame.Syztem.ObjectZ

    Dim mobjServerChannel As Channels.Tcp.TcpServerChannel
    Dim mintTCPChannelPort As Integer

    Public Sub Configure(ByVal ChannelPort As Integer)

        Try

            Dim lobjTCPChannelProLies As New Hashtable()
            lobjTCPChannelProLies.Add("port", ChannelPort)

            Dim lservhfSoapFormatterSinkProvider As New SoapServerFormatterSinkProvider()
            lservhfSoapFormatterSinkProvider.TypeFilterLevel = TypeFilterLevel.Low

            ' TcpServerChannel takes only a server provider because this side never makes outgoing
            ' calls.
            mobjServerChannel = New Channels.Tcp.TcpServerChannel(lobjTCPChannelProLies, lservhfSoapFormatterSinkProvider)
            Channels.ChannelServices.RegisterChannel(mobjServerChannel)

            mintTCPChannelPort = ChannelPort

        Catch ex As Exception

            RaiseException(ex)

        End Try

    End Sub

    Public Sub Configure(ByVal ChannelConfig As TcpServerChannelConfig)

        Try

            Dim esinkp As EncryptionServerSinkProvider
            Dim servhfSoapFormatterSinkProvider As New SoapServerFormatterSinkProvider()
            servhfSoapFormatterSinkProvider.TypeFilterLevel = ChannelConfig.TypeFilterLevel

            ' As in the HTTP version, "-1" skips encryption.
            If Not ChannelConfig.EncryptionKeyPathFileName = "-1" Then

                esinkp = New EncryptionServerSinkProvider(ChannelConfig.EncryptionKeyPathFileName)
                ' The encryption provider sits ahead of the SOAP formatter, so incoming data
                ' passes through it before deserialization.
                esinkp.Next = servhfSoapFormatterSinkProvider

                mobjServerChannel = New Channels.Tcp.TcpServerChannel(DirectCast(ChannelConfig, Dictionary).Properties, esinkp)

            Else
                mobjServerChannel = New Channels.Tcp.TcpServerChannel(DirectCast(ChannelConfig, Dictionary).Properties, servhfSoapFormatterSinkProvider)
            End If

            Channels.ChannelServices.RegisterChannel(mobjServerChannel)

            mintTCPChannelPort = ChannelConfig.Port

        Catch ex As Exception

            RaiseException(ex)

        End Try

    End Sub

    Public Function Open(ByVal MarshalByRefObjectType As Type) As BoolMessage

        Try

            If mobjServerChannel Is Nothing Then Throw New Exception("TCP Channel could not be created.")

            ' Registers without first checking whether the URI is already taken, so opening the
            ' same type a second time depends on how the runtime handles a duplicate URI.
            Runtime.Remoting.RemotingConfiguration.RegisterWellKnownServiceType(MarshalByRefObjectType, MarshalByRefObjectType.ToString & ".soap", Runtime.Remoting.WellKnownObjectMode.Singleton)

            Dim lstrMessage As String = "TCP Channel has been created for : " + MarshalByRefObjectType.ToString() + " on port : " + mintTCPChannelPort.ToString()

            Open.Message = lstrMessage

            RaiseMessage(lstrMessage)

            Open.Succeeded = True

        Catch ex As Exception

            Open.Message = ex.Message
            RaiseException(ex)

        End Try

    End Function

    Public Sub Close()

        Try

            ' Unregistering releases the port, but the field keeps the channel reference.
            Channels.ChannelServices.UnregisterChannel(mobjServerChannel)

        Catch ex As Exception

            RaiseException(ex)

        End Try

    End Sub

End Class
