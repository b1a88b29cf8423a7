Imports ValreRa.NetzFrame.Data.base.Objects

Partial Public NotInheritable Class EmailMessage

  ''' <summary>
  ''' Gives each parameter of the procedure the message's current value of the same name, without
  ''' the '@': the priority as its database code, the address lists delimited by ';', the
  ''' attachments and delivery options as their text. Other parameters keep their values.
  ''' </summary>
  Private Sub SprocVals(ByVal sproc As ISqlServerStoredProcedure)
    For Each lamkey As String In sproc.Parameters.KeyList
      Dim lamname As String = lamkey.TrimStart("@"c)
      Dim lamprop = If(GetType(EmailMessage).GetProperty(lamname & "Delimited"), GetType(EmailMessage).GetProperty(lamname))
      If lamprop Is Nothing OrElse lamprop.GetIndexParameters().Length > 0 Then Continue For
      Dim lamval As Object = lamprop.GetValue(Me, Nothing)
      If lamname = "Priority" Then lamval = PriorityConv(menumPriority)
      If TypeOf lamval Is Attachments OrElse TypeOf lamval Is DeliveryNotificationOptions Then lamval = lamval.ToString()
      sproc.Parameters(lamkey).Value = lamval
    Next
  End Sub

End Class
