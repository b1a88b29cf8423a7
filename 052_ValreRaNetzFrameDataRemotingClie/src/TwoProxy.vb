Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Data.Remoting.Channels.Proxy
<System.Serializable()> _
Partial Public Class TwoProxy
   Inherits ObjectZ
   Public Enum ProxySelect
       None
       One
       Two
   End Enum
Public Enum Status
  Null
  NotConfigured
  Off
  Failed
  Onn
  Connected
  Selected
  ' The names that the desks give to these states.
  TurnedOff = Off
  NotConnected = Failed
  Configured = Onn
  ' The admin desk's names: a configured proxy can connect and is connected on first use; a
  ' failed one is disconnected, one turned off is disposed, and one not yet worked out is running.
  CanConnect = Onn
  Connecting = Onn
  Disconnected = Failed
  Disposed = Off
  Running = Null
End Enum
   
   Private menuP1Status As Status
   Private menuP2Status As Status

   Private menuProxySelect As ProxySelect

   Private mobjState As State
   Private WithEvents mobjProxy1 As Proxy

   Private WithEvents mobjProxy2 As Proxy

   Private mbooProxyConnected As Boolean


   Private WithEvents mbooCheck As BooleanMessageWrapper
   
   Public Sub New(ByRef aState As State)
      Try
           mobjState = aState
           ' Created here so the Received handler is wired before any connection check raises
           ' CheckP1Connect or CheckP2Connect.
           mbooCheck = New BooleanMessageWrapper()


      Catch Ex As Exception
          RaiseException(Ex)
      End Try
   End Sub
   
   Public Property Proxy1(Optional ByVal Reset As Boolean = False) As Proxy
     Get
         ' A reset only triggers ConnectP1 when no proxy object exists yet. An existing proxy is
         ' returned unchecked.
         If (Reset AndAlso mobjProxy1 Is Nothing) Then
         ConnectP1()
         End If
         Return mobjProxy1
     End Get
       Set(ByVal value As Proxy)
           Try
               mobjProxy1 = value
           Catch ex As Exception
               RaiseException(ex)
           End Try
       End Set
   End Property
   
   Public Property Proxy2(Optional ByVal Reset As Boolean = False) As Proxy
     Get
         If (Reset AndAlso mobjProxy2 Is Nothing) Then
         ConnectP2()
         End If
         Return mobjProxy2
     End Get
       Set(ByVal Value As Proxy)
           Try
               mobjProxy2 = Value
           Catch ex As Exception
               RaiseException(ex)
           End Try
       End Set
   End Property


   
   Public Property Proxy1_DomainHost() As String
       Get

          Return mobjState.Str("Proxy1", "DomainHost", "-1")
       End Get
       Set(ByVal Value As String)
           Try
               ' The port must be saved before the host. While the port is still -1, the new host
               ' is not written at all and the status is forced to NotConfigured.
               Dim aCP As Short = mobjState.Int("Proxy1", "ChannelPort", -1)
               Dim aDH As String = mobjState.Str("Proxy1", "DomainHost", "-1")
               
               If (aCP = -1) Then
                   menuP1Status = Status.NotConfigured
                   Exit Property
               End If
               If (Not aDH = Value) Then
                   'Write the value.
                   mobjState.Str("Proxy1", "DomainHost", "-1") = Value
                   If (aCP = -1) Then
                       menuP1Status = Status.NotConfigured
                   ElseIf (aCP = 0) Then
                       menuP1Status = Status.Off
                   ElseIf (Not Value = "" And aCP > 0 And Not Value = "-1") Then
                       menuP1Status = Status.Onn
                       RaiseEvent NewProxy1()
                   Else
                       menuP1Status = Status.NotConfigured
                   End If
                   
               End If
           Catch ex As Exception
               RaiseException(ex)
           End Try
       End Set
   End Property
   
   Public Property Proxy1_ChannelPort() As Short
       Get
           Return mobjState.Int("Proxy1", "ChannelPort", -1)
       End Get
       Set(ByVal Value As Short)
           Try
               ' The port is a Short, so only ports up to 32767 can be held. -1 means unset and 0
               ' means turned off.
               Dim aCP As Short = mobjState.Int("Proxy1", "ChannelPort", -1)
               Dim aDH As String = mobjState.Str("Proxy1", "DomainHost", "-1")
               
               ' Status is only recomputed when the port actually changes. Setting the same value
               ' again leaves the current status and raises no NewProxy1.
               If (Not aCP = Value) Then
                   'Write the value.
                   mobjState.Int("Proxy1", "ChannelPort", -1) = Value
                   If (aDH = "-1") Then
                       menuP1Status = Status.NotConfigured
                   ElseIf (Value = 0) Then
                       menuP1Status = Status.Off
                   ElseIf (Value > 0 And Not aDH = "-1" And Not aDH = "") Then
                       menuP1Status = Status.Onn
                       RaiseEvent NewProxy1()
                   Else
                       menuP1Status = Status.NotConfigured
                   End If
   
               End If
           Catch ex As Exception
               RaiseException(ex)
           End Try
       End Set
   End Property
   Public Property Proxy2_DomainHost() As String
       Get
           Return mobjState.Str("Proxy2", "DomainHost", "-1")
       End Get
       Set(ByVal Value As String)
           Try
               Dim aCP As Short = mobjState.Int("Proxy2", "ChannelPort", -1)
               Dim aDH As String = mobjState.Str("Proxy2", "DomainHost", "-1")
               
               If (aCP = -1) Then
                   menuP2Status = Status.NotConfigured
                   Exit Property
               End If
               
               If (Not aDH = Value) Then
                   'Write the value.
                   mobjState.Str("Proxy2", "DomainHost", "-1") = Value
                   If (aCP = -1) Then
                       menuP2Status = Status.NotConfigured
                   ElseIf (aCP = 0) Then
                       menuP2Status = Status.Off
                   ElseIf (Not Value = "" And aCP > 0 And Not Value = "-1") Then
                       menuP2Status = Status.Onn
                       RaiseEvent NewProxy2()
                   Else
                       menuP2Status = Status.NotConfigured
                   End If
               End If
           Catch ex As Exception
               RaiseException(ex)
           End Try
       End Set
   End Property
   Public Property Proxy2_ChannelPort() As Short
       Get
           Return mobjState.Int("Proxy2", "ChannelPort", -1)
       End Get
       Set(ByVal Value As Short)
           Try
               Dim aCP As Short = mobjState.Int("Proxy2", "ChannelPort", -1)
               Dim aDH As String = mobjState.Str("Proxy2", "DomainHost", "-1")
               
               If (Not aCP = Value) Then
               'Write the value.
               mobjState.Int("Proxy2", "ChannelPort", -1) = Value
                   If (aDH = "-1") Then
                       menuP2Status = Status.NotConfigured
                   ElseIf (Value = 0) Then
                       menuP2Status = Status.Off
                   ElseIf (Value > 0 And Not aDH = "-1" And Not aDH = "") Then
                       menuP2Status = Status.Onn
                       RaiseEvent NewProxy2()
                   Else
                       menuP2Status = Status.NotConfigured
                   End If
               End If
           Catch ex As Exception
               RaiseException(ex)
           End Try
       End Set
   End Property
   

   Public Property Tag(Optional ByVal Ref As String = "Tag") As String
       Get
           Return mobjState.Str("TwoProxy", Ref, "-1", True)
       End Get
       Set(ByVal Value As String)
           mobjState.Str("TwoProxy", Ref, "-1", True) = Value
       End Set
   End Property


   
   
   Public Event CheckP1Connect(ByVal Check As BooleanMessageWrapper, ByVal Proxy1 As Proxy)
   Public Event CheckP2Connect(ByVal Check As BooleanMessageWrapper, ByVal Proxy2 As Proxy)

   Public Property P1Status() As Status
       Set(ByVal value As Status)
           menuP1Status = value
       End Set
       Get
           ' Null is the enum's first member, so it is the field's default and means the status
           ' has not been worked out yet. SetStatus recomputes both proxies, so this first read
           ' can also raise P2 events.
           If (menuP1Status = Status.Null) Then
           SetStatus()
           End If
           Return menuP1Status
       End Get
   End Property
       Public Property P2Status() As Status
       Set(ByVal value As Status)
           menuP2Status = value
       End Set
       Get
           If (menuP2Status = Status.Null) Then
           SetStatus()
           End If
           Return menuP2Status
       End Get
   End Property

   Public ReadOnly Property SelectedProxy() As Proxy
       Get
           Try
               Select Case SelectProxy
                   Case ProxySelect.One
                       If mobjProxy1 Is Nothing Then
                           ' A NewProxy1 handler is expected to assign Proxy1. Whatever the field
                           ' holds afterwards is returned, which may still be Nothing.
                           RaiseEvent NewProxy1()
                       End If
                       Return mobjProxy1
                   Case ProxySelect.Two
                       If mobjProxy2 Is Nothing Then
                           RaiseEvent NewProxy2()
                       End If
                       Return mobjProxy2
                   Case ProxySelect.None
                       ' Falls through to Return Nothing after asking listeners to choose.
                       RaiseEvent PickAProxy()
                   Case Else
                       ' A saved selection outside 0 to 2 ends up here. The exception is caught
                       ' below, reported, and Nothing is returned.
                       Throw New Exception("SelectedProxy error.")
               End Select
           Catch Ex As Exception
               RaiseException(Ex)
           End Try
           Return Nothing
       End Get
   End Property
   Public Event PickAProxy()


   Public Property SelectProxy() As ProxySelect
       Get
           'Get the SelectProxy value
           Dim aIsOK As ProxySelect = mobjState.Int("TwoProxy", "ProxySelect", 0)
           Return aIsOK
       End Get
       Set(ByVal Value As ProxySelect)
           Try
               Dim aSI As Short = Value
               mobjState.Int("TwoProxy", "ProxySelect", 0) = aSI
           Catch Ex As Exception
               RaiseException(Ex)
           End Try
       End Set
   End Property
   Public Function ConnectP1() As Boolean
       Try
           If (menuP1Status = Status.Connected) Then
               CheckProxy1()
               'Connected due to fail/connection (usually)
               If (Not menuP1Status = Status.Connected) Then
                   ' The jump skips Return True and lands at the final Return Nothing, which
                   ' yields False for a Boolean.
                   GoTo Fail
               End If
               Return True
           ElseIf (menuP1Status = Status.Onn) Then
               CheckProxy1()
               'Connected due to fail/connection (usually)
               If (Not menuP1Status = Status.Connected) Then
                   GoTo Fail
               End If
               Return True
           
           ElseIf (menuP1Status = Status.Failed) Then
               CheckProxy1()
               Return False
           ElseIf (menuP1Status = Status.Off) Then
               RaiseEvent P1TurnedOff()
               Return False
           ElseIf (menuP1Status = Status.NotConfigured) Then
               ' This falls through to Return Nothing, so the result is False. A Null status
               ' matches no branch and also returns False without raising any event.
               RaiseEvent P1NotConfigured()
           End If
Fail:
       Catch Ex As Exception
           RaiseException(Ex)
       End Try
       Return Nothing
   End Function
   Public Function ConnectP2() As Boolean
       Try
           If (menuP2Status = Status.Connected) Then
               CheckProxy2()
               'Connected due to fail/connection (usually)
               If (Not menuP2Status = Status.Connected) Then
                   GoTo Fail
               End If
               Return True
           ElseIf (menuP2Status = Status.Onn) Then
               CheckProxy2()
               'Connected due to fail/connection (usually)
               If (Not menuP2Status = Status.Connected) Then
                   GoTo Fail
               End If
               Return True
           
           ElseIf (menuP2Status = Status.Failed) Then
               CheckProxy2()
               Return False
          ElseIf (menuP2Status = Status.Off) Then
               RaiseEvent P2TurnedOff()
               Return False
           ElseIf (menuP2Status = Status.NotConfigured) Then
               RaiseEvent P2NotConfigured()
           End If
Fail:
       Catch Ex As Exception
           RaiseException(Ex)
       End Try
       Return Nothing
   End Function
   Private Sub CheckProxy2()
       Try
           ' The flag is cleared before each check, so a Received answer arriving after the
           ' previous check returned is discarded and cannot mark this check as connected.
           mbooProxyConnected = False
           'Connect.
           If (Proxy2 Is Nothing) Then
               RaiseEvent NewProxy2()
           End If
           ' A handler must answer through Check before this event returns, so that
           ' mbooCheck.Received sets mbooProxyConnected. With no handler or no answer, the proxy
           ' is marked Failed.
           RaiseEvent CheckP2Connect(mbooCheck, mobjProxy2)
           If (mbooProxyConnected) Then
               menuP2Status = Status.Connected
               RaiseEvent P2_Connected()
           Else
               menuP2Status = Status.Failed
               RaiseEvent P2_Failed()
           End If
       Catch Ex As Exception
           RaiseException(Ex)
       End Try
   End Sub
   Public Sub ConnectBothPs()
       Try
           ' Both connections are always attempted, even when the first succeeds. The event fires
           ' only when both return False.
           Dim aConP1 As Boolean = ConnectP1()
           Dim aConP2 As Boolean = ConnectP2()
           If (Not aConP1 And Not aConP2) Then
               RaiseEvent BothPsFailedToConnect()
           End If
       Catch Ex As Exception
           RaiseException(Ex)
       End Try
   End Sub

   
   Private Sub mbooCheck_Received(ByVal OK As Boolean) Handles mbooCheck.Received
       Try
           ' This is read by the CheckProxy routines right after their Check event returns, so
           ' only a synchronous answer counts.
           mbooProxyConnected = OK
       Catch ex As Exception
           RaiseException(ex)
	End Try
   End Sub

   ''' <summary>
   ''' Errors and messages from both proxies are passed on through this object's own RaiseException
   ''' and RaiseMessage.
   ''' </summary>
   Private Sub Proxy_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ExceptionType) Handles mobjProxy1.ExceptionMessage, mobjProxy2.ExceptionMessage
       RaiseException(ErrorMessage, ExceptionType)
   End Sub
   Private Sub Proxy_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjProxy1.ExceptionMessages, mobjProxy2.ExceptionMessages
       RaiseException(ErrorMessages)
   End Sub
   Private Sub Proxy_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjProxy1.ExceptionPage, mobjProxy2.ExceptionPage
       RaiseException(ErrorPageURL)
   End Sub
   Private Sub Proxy_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjProxy1.ExceptionReflection, mobjProxy2.ExceptionReflection
       RaiseException(Ex, BustedObjectToReflect)
   End Sub
   Private Sub Proxy_Message(ByVal What As String) Handles mobjProxy1.Message, mobjProxy2.Message
       RaiseMessage(What)
   End Sub
   Private Sub Proxy_Message2(ByVal What As String, ByVal What2 As String) Handles mobjProxy1.Message2, mobjProxy2.Message2
       RaiseMessage(What, What2)
   End Sub

   'Addhandler proxy.message3 as (what,what2,what3)
   Private Sub Proxy_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjProxy1.Message3
       RaiseMessage(What, What2, What3)
   End Sub
   Private Sub mobjProxy1_Exception(ByVal Ex As System.Exception) Handles mobjProxy1.Exception
       RaiseException(Ex)
   End Sub
   Private Sub mobjProxy2_Exception(ByVal Ex As System.Exception) Handles mobjProxy2.Exception
       RaiseException(Ex)
   End Sub
   Private Sub mobjProxy2_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjProxy2.Message3
       RaiseMessage(What, What2, What3)
   End Sub
   Public Event P1_CanConnect()
   Public Event P2_CanConnect()
   Public Event NewProxy1()
   Public Event NewProxy2()
   Public Event BothPsFailedToConnect()

   Public Event P1_Connected()
   Public Event P2_Connected()
   Public Event P1_Failed()
   Public Event P2_Failed()

   Public Event P2NotConfigured()
   Public Event P1NotConfigured()

   Public Event P1TurnedOff()
   Public Event P2TurnedOff()
   
   Public Event BothPsCanConnect()
   Public Event BothPsTurnedOff()
   Public Event BothPsTurnedOn()

Public Sub SetStatus()
	Try
		' The host is checked before the port. For example, host "x" with port 0 gives Off and
		' raises P1TurnedOff, while host "" gives NotConfigured whatever the port. Onn raises
		' no event of its own.
		If Proxy1_DomainHost = "-1" Or Proxy1_DomainHost = "" Then
		    menuP1Status = Status.NotConfigured
		    RaiseEvent P1NotConfigured()
           ElseIf (Proxy1_ChannelPort > 0) Then
		    menuP1Status = Status.Onn
		ElseIf (Proxy1_ChannelPort = 0) Then
		    menuP1Status = Status.Off
		    RaiseEvent P1TurnedOff()
		ElseIf (Proxy1_ChannelPort < 0) Then
		    menuP1Status = Status.NotConfigured
		    RaiseEvent P1NotConfigured()
		End If
		If Proxy2_DomainHost = "-1" Or Proxy2_DomainHost = "" Then
		    menuP2Status = Status.NotConfigured
		    RaiseEvent P2NotConfigured()
           ElseIf (Proxy2_ChannelPort > 0) Then
		    menuP2Status = Status.Onn
		ElseIf (Proxy2_ChannelPort = 0) Then
		    menuP2Status = Status.Off
		    RaiseEvent P2TurnedOff()
		ElseIf (Proxy2_ChannelPort < 0) Then
		    menuP2Status = Status.NotConfigured
		    RaiseEvent P2NotConfigured()
		End If

          
           ' These combined events fire only when both proxies land on the same state. Off with
           ' Onn raises neither.
           If menuP1Status = Status.Off And menuP2Status = Status.Off Then
                   RaiseEvent BothPsTurnedOff()
           End If

           If menuP1Status = Status.Onn And menuP2Status = Status.Onn Then
                   RaiseEvent BothPsTurnedOn()
           End If


	Catch Ex As Exception
		RaiseException(Ex)
	End Try
End Sub

End Class 'TwoProxy
