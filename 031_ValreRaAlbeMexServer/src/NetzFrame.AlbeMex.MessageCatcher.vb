' Sorts exceptions and message text into the kinds it recognises and those it does not, and turns
' the recognised ones into plainer messages. Exceptions from known data providers get the database
' name as a prefix, are raised as database errors and are written to the Windows event log. A
' missing certificate data file and a failed server connection are raised as certificate errors,
' and anything else goes to Xception.Handler. String input flows from the typed overload through
' the single-string overload into the collection overload. That overload raises a message for each
' recognised phrase and raises the rest together as one exception.
Imports System.Collections.Specialized

Imports ValreRa.NetzFrame.Syztem


Public Class MessageCatcher
  Inherits ObjectZ

#Region "Methods"
  ''' <summary>
  ''' The exception's Source is checked first, and a provider case applies only when the whole
  ''' Source string equals one of the listed names.
  ''' </summary>
  Public Sub Listen(ByVal Ex As Exception)

    Try


      If Ex.Source Is Nothing = False Then

        Dim Source As String = Ex.Source.ToString

        Select Case Source

          Case ".Net SqlClient Data Provider"
            Dim Message As String = String.Concat("( SQL Server ) : ", _
              Ex.Message)
            RaiseException(Message, ExceptionType.ServerDataBase)
            WriteError(Message)
          Case "Microsoft OLE DB Provider for Visual FoxPro"
            Dim Message As String = String.Concat("( FoxPro ) : ", _
              Ex.Message)
            RaiseException(Message, ExceptionType.ServerDataBase)
            WriteError(Message)
          Case "Microsoft JET Database Engine"
            Dim Message As String = String.Concat("( Access ) : ", _
              Ex.Message)
            RaiseException(Message, ExceptionType.ServerDataBase)
            WriteError(Message)
          Case "System.Data.OracleClient"
            Dim Message As String = String.Concat("( Oracle ) : ", Ex.Message)
            RaiseException(Message, ExceptionType.ServerDataBase)
            WriteError(Message)
          Case "IBM.Data.DB2"
            Dim Message As String = String.Concat("( DB2 ) : ", Ex.Message)
            RaiseException(Message, ExceptionType.ServerDataBase)
            WriteError(Message)

          Case Else

            ' With no provider match, the message text decides. A failed remote connection is
            ' reported with a fixed message in place of the original.
            If InStr(Ex.Message, "ValreRa.AlbeMex.128.dat does not exist.") > 0 Then
              RaiseException(Ex.Message, ExceptionType.ServerCertificate)
              WriteError(Ex.Message)
            Else

              If InStr(Ex.Message, "The underlying connection was closed: Unable to connect to the remote server") > 0 Then
                Dim Message As String = "Can not enable AlbeMex SSL Server from the AlbeMex Service."
                RaiseException(Message, ExceptionType.ServerCertificate)
                WriteError(Message)
              Else

                ThrowException(Ex)

              End If

            End If


        End Select
      Else

        ' Without a Source, only the first 50 characters of the full exception text are searched
        ' for the OleDb type name. Math.Min keeps Substring in range, so a 30-character text is
        ' searched whole.
        Dim strEx As String = Ex.ToString
        strEx = strEx.Substring(0, Math.Min(50, strEx.Length))

        If InStr(strEx, "System.Data.OleDb.OleDbException:") > 0 Then

          Dim Message As String = String.Concat("( MySQL ) : ", Ex.Message)
          ' Unlike the provider cases, this one is raised without an exception type.
          RaiseException(Message)
          WriteError(Message)

        Else
          ThrowException(Ex)
        End If

      End If






    Catch Exc As Exception
      ' Anything thrown while handling, including from Xception.Handler or the event log write, is
      ' reported here instead of leaving the method.
      RaiseException(Exc)
    End Try
  End Sub

  Public Sub Listen(ByVal Message As String, ByVal ExceptionType As ExceptionType)
    Try
      ' For example, ServerDataBase with message "x" becomes "ServerDataBase Error: x" before the
      ' phrase checks run.
      Dim Msg As String = String.Concat(ExceptionType.ToString, " Error: ", Message)
      Listen(Msg)
    Catch Ex As Exception
      RaiseException(Ex)
    End Try
  End Sub
  Public Sub Listen(ByVal Message As String)
    Try
      ' Wrapping the text lets single-message callers share the phrase matching of the collection
      ' overload.
      Dim Messages As New StringCollection
      Messages.Add(Message)
      Listen(Messages)
    Catch Ex As Exception
      RaiseException(Ex)
    End Try

  End Sub
  ''' <summary>
  ''' The caller's collection is changed, because recognised messages are removed from it. An empty
  ''' collection raises nothing.
  ''' </summary>
  Public Sub Listen(ByVal Messages As StringCollection)

    Try

      If Messages.Count > 0 Then

        ' Matches are gathered first and removed after the loop, because removing from a
        ' StringCollection during For Each would invalidate the enumerator.
        Dim ToRemove As New StringCollection

        Dim Message As String

        For Each Message In Messages

          ' The checks run in order and the first match wins. A message containing "OK" anywhere
          ' is treated as success before any other phrase is tested.
          If InStr(Message, "OK") > 0 Then
            RaiseMessage(Message)
            ToRemove.Add(Message)
          Else
            If InStr(Message, "Object reference not set to an instance of an object") > 0 Then
              RaiseMessage("No connection made.")
              ToRemove.Add(Message)
            Else
              If InStr(Message, "The requested service has already been started.") > 0 Then
                RaiseMessage("LAN messenger service started.")
                ToRemove.Add(Message)
              Else
                If InStr(Message, "Database : Invalid path or file name.") > 0 Then
                  RaiseMessage(String.Concat(Message, " - Set file permissions to include (ASPNET) ASP.Net Machine Account Read/Write.", _
                                             "Data files must be local to IIS for HTTPS channel or,", _
                                             " (less secure) have file permissions set to Everyone Read/Write to access data files on network shares."))
                  ToRemove.Add(Message)
                Else
                  If InStr(Message, "It is already opened exclusively by another user, or you need permission to view its data.") > 0 Then
                    RaiseMessage(String.Concat(Message, " - Set file permissions to include (ASPNET) ASP.Net Machine Account Read/Write.", _
                                               "Data files must be local to IIS for HTTPS channel or,", _
                                               " (less secure) have file permissions set to Everyone Read/Write to access data files on network shares."))
                    ToRemove.Add(Message)
                  Else
                    If InStr(Message, "Server.Base not Enabled.") > 0 Then
                      RaiseMessage("This AlbeMex channel has not been opened by the Administrator.")
                      ToRemove.Add(Message)
                    End If
                  End If
                End If
              End If
            End If
          End If
        Next


        If ToRemove.Count > 0 Then
          Dim rMessage As String
          For Each rMessage In ToRemove
            ' Remove drops the first equal string only, but ToRemove holds one entry per matched
            ' message, so duplicates are each removed.
            Messages.Remove(rMessage)
          Next
        End If

        If Messages.Count > 0 Then
          ' All unrecognised messages that remain are raised together in one call.
          RaiseException(Messages)
        End If


      End If

    Catch Ex As Exception

      RaiseException(Ex)
    End Try


  End Sub
  ''' <summary>
  ''' Writes under the "AlbeMex Server" event source. WriteEntry can throw when that source is not
  ''' registered and cannot be created, and the calling Listen's catch then reports the failure.
  ''' </summary>
  Friend Sub WriteError(ByVal Message As String)
    EventLog.WriteEntry("AlbeMex Server", _
                        Message, _
                        EventLogEntryType.Error)
  End Sub
  Friend Sub WriteInfo(ByVal Message As String)
    EventLog.WriteEntry("AlbeMex Server", _
                        Message, _
                        EventLogEntryType.Information)
  End Sub
  Private Sub ThrowException(ByVal Ex As Exception)
    Xception.Handler(Ex)
  End Sub

#End Region

End Class
