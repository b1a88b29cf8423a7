' Keeps an SSL admin proxy enabled by calling Enable once in Open and again on each tick of a
' one-minute timer, raising Feedback with each tick's result. Open always starts with Close, then
' builds and opens a fresh proxy for the given host and port, and starts the timer before the
' first Enable. Close stops and replaces the timer, then closes and drops the proxy. The proxy's
' exception, message and warning events are passed on through the base class.
Imports System.Timers
Imports System.Diagnostics
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.AlbeMex.Server.SSL

Public Class KeepSSLAlive
  Inherits ObjectZ

#Region "Events"
  Public Shadows Event Feedback(ByVal Result As BoolMessage)
#End Region

#Region "Properties"
  ''' <summary>
  ''' The interval is 60000 ms, one minute. Because this is a WithEvents field, assigning a new
  ''' timer in Close moves the Elapsed handler onto the new timer.
  ''' </summary>
  Private WithEvents mobjTimer As New Timers.Timer(60000)
  Private WithEvents mobjSSLAdminClientProxy As SSL.Admin.Client.Proxy
#End Region

#Region "Methods"
  Public Function Open(ByVal HTTPSPort As Short, ByVal DomainHost As String) As BoolMessage

    Try
      ' A second Open first closes the proxy of the one before.
      Close()
      mobjSSLAdminClientProxy = New SSL.Admin.Client.Proxy
      mobjSSLAdminClientProxy.Configure(DomainHost, HTTPSPort)
      mobjSSLAdminClientProxy.Open()

      mobjTimer.Enabled = True

      Dim Result As BoolMessage = mobjSSLAdminClientProxy.Enable(32766)

      ' A failed first Enable stops the timer and closes the proxy through Close, so no ticks follow.
      If Result.Succeeded = False Then
        Close()
      End If
      Return Result
    Catch Ex As Exception
      ' After the exception is reported, the function falls through and returns Nothing.
      RaiseException(Ex)
    End Try
  End Function
  Public Sub Close()

    Try
      mobjTimer.Enabled = False
      mobjTimer.Close()
      ' Close disposes the old timer, so a new one with the same interval is put in place for a
      ' later Open. The new timer starts disabled.
      mobjTimer = New Timers.Timer(60000)
      If mobjSSLAdminClientProxy IsNot Nothing Then
        mobjSSLAdminClientProxy.Close(ValreRa.NetzFrame.Data.Remoting.Client.ProxyType.HTTPChannel)
        ' Clearing the WithEvents field also unhooks the handlers below from the closed proxy.
        mobjSSLAdminClientProxy = Nothing
      End If
    Catch Ex As Exception

      RaiseException(Ex)
    End Try

  End Sub
  Private Sub mobjTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mobjTimer.Elapsed
    Try
      ' A tick already under way when Close dropped the proxy has nothing to enable.
      Dim Proxy As SSL.Admin.Client.Proxy = mobjSSLAdminClientProxy
      If Proxy Is Nothing Then Exit Sub
      Dim Result As BoolMessage = Proxy.Enable(32766)
      Debug.WriteLine("SSL keep alive succeeded : " & _
                      Result.Succeeded.ToString)
      Debug.WriteLine("SSL keep alive message : " & _
                      Result.Message)

      ' With no synchronizing object set, Timers.Timer raises Elapsed on a thread-pool thread, so
      ' Feedback arrives there and not on the thread that called Open.
      RaiseEvent Feedback(Result)
    Catch Ex As Exception
      RaiseException(Ex)
    End Try

  End Sub
  ''' <summary>
  ''' The inner catch only covers a failure inside RaiseException itself.
  ''' </summary>
  Private Sub mobjSSLAdminClientProxy_Exception(ByVal Ex As System.Exception) Handles mobjSSLAdminClientProxy.Exception
    Try
      RaiseException(Ex)
    Catch Exc As Exception
      RaiseException(Exc)
    End Try
  End Sub
  Private Sub mobjSSLAdminClientProxy_Message(ByVal What As String) Handles mobjSSLAdminClientProxy.Message
    Try
      RaiseMessage(What)
    Catch Exc As Exception
      RaiseException(Exc)
    End Try
  End Sub
  Private Sub mobjSSLAdminClientProxy_Warning(ByVal Message As String) Handles mobjSSLAdminClientProxy.Warning
    Try
      RaiseWarning(Message)
    Catch Exc As Exception
      RaiseException(Exc)
    End Try
  End Sub
#End Region

End Class
