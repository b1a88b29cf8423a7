Imports ValreRa.NetzFrame.Data.Remoting.Channel

Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Remoting

''' <summary>
''' Configure registers a TCP channel with SOAP formatting and remembers the server host, port and
''' object name. Open builds a proxy to that remote object, and Close unregisters the channel, so
''' Configure must run before either.
''' </summary>
<Serializable()> Friend Class TCPMarshalByRefObjectChannelProxy
	Inherits ValreRa.NetzFrame.Syztem.ObjectZ

#Region " Class Member Declarations "
	Private mobjTCPClientChannelConfig As ValreRa.NetzFrame.Data.Remoting.TcpClientChannelConfig

	Private mobjTCPChannel As TcpChannel

	''' <summary>
	''' Keeps the remote server's port separately, because the config's own Port is forced to 0
	''' before the channel is created.
	''' </summary>
	Private mintChannelPort As Integer
#End Region

	Public Sub Configure(ByVal DomainHost As String, ByVal ChannelPort As Integer, ByVal MarshalByRefObjectType As String)
		Try
			mintChannelPort = ChannelPort

			mobjTCPClientChannelConfig = New ChannelConfig
			mobjTCPClientChannelConfig.DomainHost = DomainHost
			' Port 0 lets the local channel take any free port for callbacks instead of listening
			' on the server's port.
			mobjTCPClientChannelConfig.Port = 0
			mobjTCPClientChannelConfig.MarshalByRefObjectType = MarshalByRefObjectType

			Dim objClientSink As New SoapClientFormatterSinkProvider()
			Dim objServerSink As New SoapServerFormatterSinkProvider()
			' Low limits which types the SOAP deserializer accepts on incoming calls.
			objServerSink.TypeFilterLevel = TypeFilterLevel.Low
			mobjTCPChannel = New TcpChannel( _
			CType(mobjTCPClientChannelConfig, Dictionary).Properties, _
			objClientSink, _
			objServerSink)

			' Calling Configure twice without Close registers a second channel, and if that
			' channel has the same name, registration throws and the error goes to RaiseException.
			ChannelServices.RegisterChannel(mobjTCPChannel)

		Catch ex As System.Exception
			RaiseException(ex)
		End Try

	End Sub

	Public Sub Configure(ByVal ChannelConfig As ValreRa.NetzFrame.Data.Remoting.TcpClientChannelConfig)
		Try
			mintChannelPort = ChannelConfig.Port
			ChannelConfig.Port = 0
			mobjTCPClientChannelConfig = ChannelConfig

			Dim objClientSink As New SoapClientFormatterSinkProvider()
			Dim objServerSink As New SoapServerFormatterSinkProvider()
			objServerSink.TypeFilterLevel = ChannelConfig.TypeFilterLevel


			' "-1" means there is no key file. With a key file, outgoing messages pass through
			' SOAP formatting and then encryption, and incoming ones are decrypted before the SOAP
			' formatter reads them.
			If ChannelConfig.EncryptionKeyPathFileName <> "-1" Then
				Dim objEncryptionClientSinkProvider As New EncryptionClientSinkProvider(ChannelConfig.EncryptionKeyPathFileName)
				objClientSink.Next = objEncryptionClientSinkProvider

                   Dim objEncryptionServerSinkProvider As New EncryptionServerSinkProvider(ChannelConfig.EncryptionKeyPathFileName)
                   objEncryptionServerSinkProvider.Next = objServerSink

				mobjTCPChannel = New TcpChannel( _
										CType(ChannelConfig, Dictionary).Properties, _
										objClientSink, _
										objEncryptionServerSinkProvider)
               Else
                   mobjTCPChannel = New TcpChannel( _
                   CType(ChannelConfig, Dictionary).Properties, _
                   objClientSink, _
                   objServerSink)
               End If

               ChannelServices.RegisterChannel(mobjTCPChannel)

		Catch ex As Exception
               RaiseException(ex)
		End Try

	End Sub

	Public Function Open(ByVal InterfaceType As Type) As Object

		Try
			If mobjTCPClientChannelConfig.DomainHost = "-1" Then
				Throw New System.Exception("TCPClientChannelConfig.DomainHost required.")
			End If

			If mintChannelPort = -1 Then
				Throw New System.Exception("TCPClientChannelConfig.Port required.")
			End If

			If mobjTCPClientChannelConfig.MarshalByRefObjectType = "-1" Then
				Throw New System.Exception("TCPClientChannelConfig.MarshalByRefObjectType required.")
			End If

			Dim strURL As String
			strURL = "tcp://" + mobjTCPClientChannelConfig.DomainHost + _
				":" + mintChannelPort.ToString() + "/" + _
				mobjTCPClientChannelConfig.MarshalByRefObjectType + ".soap"

			' GetObject only builds a local proxy for InterfaceType and makes no connection until
			' a method on it is called, so a wrong host or port shows up then, not here.
			Open = Activator.GetObject(InterfaceType, strURL)

		Catch ex As System.Exception
			RaiseException(ex)
		End Try

	End Function

	Public Sub Close()

		Try
			' If Configure has not run, the channel is Nothing, and the resulting exception goes
			' to RaiseException.
			ChannelServices.UnregisterChannel(mobjTCPChannel)
		Catch ex As System.Exception
			RaiseException(ex)
		End Try

	End Sub

End Class
