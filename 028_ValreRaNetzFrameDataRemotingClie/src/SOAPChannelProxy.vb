Imports Web = ValreRa.NetzFrame.Data.Remoting.Channel.Web
Imports System.Web.Services.Protocols


''' <summary>
''' Prepares a SOAP client supplied by the caller. Configure sets its URL, client certificate and
''' proxy, Open hands the same client back, and Close only drops the reference. Open returns Nothing
''' until a Configure overload has run.
''' </summary>
<Serializable()> Friend Class SOAPChannelProxy
	Inherits ValreRa.NetzFrame.Syztem.ObjectZ

	''' <summary>
	''' Holds a reference to the caller's object rather than a copy, so every setting made below
	''' changes the instance the caller keeps.
	''' </summary>
	Private mobjWebService As SoapHttpClientProtocol

#Region " Exposed Methods "
       Public Sub New(ByVal CallerLocation As String)
           MyBase.New(CallerLocation)
       End Sub

       ''' <summary>
       ''' The two-string call selects the DomainProxy overload that uses the process identity, with
       ''' the port fixed at 8080, and the certificate is loaded with the override flag set to True.
       ''' Clearing the certificates first means that calling Configure again on the same client
       ''' replaces the certificate instead of adding a second one.
       ''' </summary>
       Public Sub Configure(ByVal WSInterface As SoapHttpClientProtocol, ByVal URL As String, ByVal CertificatePathFileName As String, ByVal DomainProxy As String)
		Try
			mobjWebService = WSInterface
			mobjWebService.Url = URL

			'Clear out all previous instances of this certificate
			mobjWebService.ClientCertificates.Clear()
			'To use a client certificate, add it to the ClientCertificates
			'collection on the proxy class.
               mobjWebService.ClientCertificates.Add(ProxySupport.ClientCertificate(CertificatePathFileName, True))

               mobjWebService.Proxy = ProxySupport.DomainProxy(DomainProxy, "8080")
           Catch ex As Exception
               RaiseException(ex)
           End Try


       End Sub

	''' <summary>
	''' Same as the overload above, except that the proxy comes from system settings instead of a
	''' named server.
	''' </summary>
	Public Sub Configure(ByVal WSInterface As SoapHttpClientProtocol, ByVal URL As String, ByVal CertificatePathFileName As String)

		Try
			mobjWebService = WSInterface
			mobjWebService.Url = URL

			'Clear out all previous instances of this certificate
			mobjWebService.ClientCertificates.Clear()
			'To use a client certificate, add it to the ClientCertificates
			'collection on the proxy class.
               mobjWebService.ClientCertificates.Add(ProxySupport.ClientCertificate(CertificatePathFileName, True))

			mobjWebService.Proxy = ProxySupport.DomainProxy
		Catch ex As Exception
			RaiseException(ex)
		End Try

	End Sub

	''' <summary>
	''' Sets no certificate and does not clear existing ones, so certificates added by an earlier
	''' Configure on the same client stay attached.
	''' </summary>
	Public Sub Configure(ByVal WSInterface As SoapHttpClientProtocol, ByVal URL As String)
		Try
			mobjWebService = WSInterface
			mobjWebService.Url = URL
			mobjWebService.Proxy = ProxySupport.DomainProxy
		Catch ex As Exception
			RaiseException(ex)
		End Try

	End Sub

	Public Function Open() As SoapHttpClientProtocol
		Try
			Return mobjWebService
		Catch ex As Exception
			RaiseException(ex)
		End Try
	End Function

	''' <summary>
	''' Only forgets the client. Its URL, certificates and proxy are left as they are, and so is the
	''' process-wide certificate policy that ProxySupport installed.
	''' </summary>
	Public Sub Close()
		Try
			mobjWebService = Nothing
		Catch ex As Exception
			RaiseException(ex)
		End Try
	End Sub
#End Region

#Region " Class Member Declarations "
	Private WithEvents mobjProxySupport As ProxySupport
	''' <summary>
	''' Typed as Web because ProxySupport implements its methods privately, so they can only be
	''' called through the interface. The instance is created once, and the handlers below relay its
	''' events.
	''' </summary>
	Private ReadOnly Property ProxySupport() As Web
		Get
			Try
				If mobjProxySupport Is Nothing Then
					mobjProxySupport = New ProxySupport
				End If
				Return mobjProxySupport
			Catch ex As Exception
				RaiseException(ex)
			End Try
		End Get
	End Property
#End Region

#Region " Event Procedure Declarations "
	''' <summary>
	''' These handlers pass on ProxySupport's notifications, including Warning, through this
	''' object's own raise methods.
	''' </summary>
	Private Sub mobjProxySupport_Exception(ByVal Ex As System.Exception) Handles mobjProxySupport.Exception
		RaiseException(Ex)
	End Sub

	Private Sub mobjProxySupport_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjProxySupport.ExceptionMessage
		RaiseException(ErrorMessage, ExceptionType)
	End Sub

	Private Sub mobjProxySupport_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjProxySupport.ExceptionMessages
		RaiseException(ErrorMessages)
	End Sub

	Private Sub mobjProxySupport_Message(ByVal What As String) Handles mobjProxySupport.Message
		RaiseMessage(What)
	End Sub

	Private Sub mobjProxySupport_Warning(ByVal Message As String) Handles mobjProxySupport.Warning
		RaiseWarning(Message)
	End Sub
#End Region

End Class
