Partial Public Class TwoProxy

   ''' <summary>
   ''' As CheckProxy2, for the first proxy: a CheckP1Connect handler answers through Check.
   ''' </summary>
   Private Sub CheckProxy1()
       Try
           mbooProxyConnected = False
           If (Proxy1 Is Nothing) Then
               RaiseEvent NewProxy1()
           End If
           RaiseEvent CheckP1Connect(mbooCheck, mobjProxy1)
           If (mbooProxyConnected) Then
               menuP1Status = Status.Connected
               RaiseEvent P1_Connected()
           Else
               menuP1Status = Status.Failed
               RaiseEvent P1_Failed()
           End If
       Catch Ex As Exception
           RaiseException(Ex)
       End Try
   End Sub

End Class
