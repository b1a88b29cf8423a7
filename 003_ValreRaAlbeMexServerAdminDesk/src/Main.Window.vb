' Turns server status and error text into user-facing messages or exceptions. The single-string
' overload wraps its text in a StringCollection and hands it to the collection overload, so both
' share one matching path. Each string is checked against known substrings in a fixed order, and
' the first match decides whether it goes to RaiseMessage or RaiseException, often with friendlier
' text or a help page name. Recognized strings are then removed from the caller's collection, and
' whatever is left is raised together as one exception.
Imports ValreRa.NetzFrame.Desk.Controls1
Imports ValreRa.NetzFrame.Desk.Controls2
Imports ValreRa.NetzFrame.Memory
Imports ValreRa.PayDesk.User.Desk
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data
Imports ValreRa.NetzFrame.Payment

Public Class MessageCatcher
    Inherits ObjectZ

    Dim Q As Char = Chr(34)

    ''' <summary>
    ''' A lone message that matches nothing is still reported, because it stays in the one-element
    ''' collection and reaches RaiseException(Messages) in the other overload.
    ''' </summary>
    Public Sub Listen(ByVal Message As String)
        Try
            Dim aMessageCollection As New System.Collections.Specialized.StringCollection
            aMessageCollection.Add(Message)
            Listen(aMessageCollection)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Changes the caller's collection: after it returns, the collection holds only strings that no
    ''' branch recognized. An empty collection does nothing.
    ''' </summary>
    Public Sub Listen(ByVal Messages As System.Collections.Specialized.StringCollection)
        Try
            If Messages.Count > 0 Then
                Dim arMessages As New System.Collections.Specialized.StringCollection
                Dim s As String
                ' Only the first matching branch runs for each string, so branch order matters.
                ' For example, a string containing both "OK" and "Exception" is reported as a
                ' message, not a warning.
                For Each s In Messages
                    ' InStr returns a 1-based position, or 0 when the text is absent, so "> 0"
                    ' means "contains". This check is case-sensitive and matches "OK" anywhere in
                    ' the string.
                    If InStr(s, "OK") > 0 Then
                        RaiseMessage(s)
                        arMessages.Add(s)
                    ElseIf InStr(s.ToLower, "http channel has been created for") > 0 Then
                        RaiseMessage("HTTP channel opened.")
                        arMessages.Add(s)
                    ElseIf InStr(s.ToLower, "http channel has been configured on port") > 0 Then
                        RaiseMessage(s)
                        arMessages.Add(s)
                    ElseIf InStr(s.ToLower, "https channel has been configured on port") > 0 Then
                        RaiseMessage(s)
                        arMessages.Add(s)
                    ElseIf InStr(s, "Object reference not set to an instance of an object") > 0 Then
                        RaiseMessage("No connection made.")
                        arMessages.Add(s)
                    ElseIf InStr(s, "HTTP Channel") > 0 And InStr(s, "is open") > 0 Then
                        RaiseMessage(s)
                        arMessages.Add(s)
                    ElseIf InStr(s, "Unable to load DLL (oci.dll)") > 0 Then
                        ' The text passed here and in the next branches is a help page file name,
                        ' not a sentence.
                        RaiseException("Exception - Unable to load DLL - oci_dl.htm")
                        arMessages.Add(s)
                    ElseIf InStr(s, "The 'MySqlProv' provider is not registered on the local machine.") > 0 Then
                        RaiseException("MySqlProv_provider_is_ not_registered.htm")
                        arMessages.Add(s)
                    ElseIf InStr(s, "405") > 0 And InStr(s, "Channel has been configured on port") = 0 Then
                        RaiseException("405 Error.htm")
                        arMessages.Add(s)
                    ElseIf InStr(s, "The 'VFPOLEDB' provider is not registered on the local machine") > 0 Then
                        RaiseException("The 'VFPOLEDB' (FoxPro) data provider is not registered on the AlbeMex server." & vbCrLf & "See AlbeMex Service Manager on the AlbeMex server and press the FoxPro button." & vbCrLf & "Also, FoxPro and Access database files must have System Full Access privledges set on the file.", ExceptionType.Warning)
                        arMessages.Add(s)
                    ElseIf InStr(s, "Database connection disabled.") > 0 Then
                        RaiseMessage("Database connection disabled.", "Fill checkbox next to AlbeMex Key to enable.")
                        arMessages.Add(s)
                    ElseIf InStr(s, "Encryption keyfile does not exist") > 0 Then
                        RaiseException("Please create a new Trusted Encryption Key File with AlbeMex - Service Manager." & vbCrLf & "Then save Key File to clients (ex: AlbeMex - Desk) installation folder.", ExceptionType.Warning)
                        arMessages.Add(s)
                    ElseIf InStr(s, "Specified keyfile does not exist") > 0 Then
                        RaiseException("Please create a new Trusted Encryption Key File with AlbeMex - Service Manager." & vbCrLf & "Then save Key File to clients (ex: AlbeMex - Desk) installation folder.", ExceptionType.Warning)
                        arMessages.Add(s)
                    ElseIf InStr(s, "DataProvider_Type is set to DataProviderType.None") > 0 Then
                        RaiseException("Select a server type.", ExceptionType.Notice)
                        arMessages.Add(s)
                    ElseIf InStr(s, "System.Net.Sockets.SocketException: Only one usage of each socket address (protocol/network address/port) is normally permitted") > 0 Then
                        RaiseException("Channel port being used by another application." & vbCrLf & "You may be opening and closing channels too quickly." & vbCrLf & "Or, an IIS server may be using port and needs to be reconfigured.", ExceptionType.Error)
                        arMessages.Add(s)
                    ElseIf InStr(s, "Channel has been configured on port") > 0 Then
                        RaiseMessage(s)
                        arMessages.Add(s)
                    ElseIf InStr(s, "AlbeMex.Server.config") > 0 Then
                        RaiseException(New Exception(s))
                        arMessages.Add(s)
                    ElseIf InStr(s, "IBM.Data.DB2.DB2Connection") > 0 Then
                        RaiseException("Please install the DB2 Runtime Client on the AlbeMex server." & vbCrLf & "See: AlbeMex - Service Manager : More Software tab.")
                        arMessages.Add(s)
                    ElseIf InStr(s, "Exception") > 0 Then
                        RaiseException(s, ExceptionType.Warning)
                        arMessages.Add(s)
                    End If
                Next
                ' Removal waits until after the loop because changing a StringCollection while
                ' enumerating it throws. Remove deletes one occurrence per call, and duplicates
                ' were added once each, so every matched copy is removed.
                If arMessages.Count > 0 Then
                    Dim m As String
                    For Each m In arMessages
                        Messages.Remove(m)
                    Next
                End If
                If Messages.Count > 0 Then
                    RaiseException(Messages)
                End If
            End If
        Catch ex As Exception
            ' Failures here are reported through RaiseException instead of being thrown to the
            ' caller.
            RaiseException(ex)
        End Try
    End Sub

End Class
