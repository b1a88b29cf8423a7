' Sorts status and error strings into user messages or exceptions. Each string is checked by
' substring against a fixed list of known phrases. A match is reported through the inherited
' RaiseMessage or RaiseException, often with friendlier text, and is dropped from the caller's
' collection. Anything left unmatched is reported together in one final RaiseException call.
Option Explicit On 
Option Strict On

Imports System.Collections.Specialized
Imports ValreRa.NetzFrame.Syztem

Friend Class MessageCatcher : Inherits NetzFrame.Syztem.ObjectZ

#Region " Declarations "

    Dim m_ProxyMessagesChar As Char = Chr(34)

#End Region

#Region " Methods "

    ''' <summary>
    ''' Wrapping the string in a one-item collection means an unmatched message still reaches the
    ''' final collection-wide RaiseException.
    ''' </summary>
    Public Sub Listen(ByVal Message As String)

        Try

            Dim Messages As New StringCollection

            Messages.Add(Message)

            Listen(Messages)

        Catch ex As System.Exception

            RaiseException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Changes its argument: recognised strings are removed, so afterwards the caller's collection
    ''' holds only the unmatched ones. Branches are tried in order and the first match wins. So a
    ''' string containing OK becomes a plain message even if it also carries an error text, and the
    ''' broad Exception test comes last so that the specific phrases win.
    ''' </summary>
    Public Sub Listen(ByVal Messages As StringCollection)

        Try

            Dim RemoveMessages As StringCollection
            Dim Message As String

            If Messages.Count > 0 Then

                ' Matches are collected separately because removing items from Messages inside its
                ' own For Each would invalidate the enumerator.
                RemoveMessages = New StringCollection

                For Each Message In Messages

                    ' InStr returns the 1-based position, or 0 when the text is absent. Under the
                    ' default binary compare, every test here is case-sensitive.
                    If InStr(Message, "OK") > 0 Then

                        RaiseMessage(Message)
                        RemoveMessages.Add(Message)

                    ElseIf InStr(Message, "System.Runtime.Remoting.RemotingException: Requested Service not found") > 0 Then

                        RaiseMessage("Server not available.")
                        RemoveMessages.Add(Message)

                    ElseIf InStr(Message, "PKCS7 padding is invalid and cannot be removed.") > 0 Then

                        RaiseException("Please create a new Trusted Encryption Key File with AlbeMex - Service Manager (if you have not done so already)." & vbCrLf & "Then save Key File to clients (ex: AlbeMex - Desk) installation folder.", ExceptionType.Configuration)
                        RemoveMessages.Add(Message)

                    ElseIf InStr(Message, "ValreRa.AlbeMex.128.dat Does not exist.") > 0 Then

                        RaiseException("Please create a new Trusted Encryption Key File with AlbeMex - Service Manager (if you have not done so already)." & vbCrLf & "Then save Key File to clients (ex: AlbeMex - Desk) installation folder.", ExceptionType.Configuration)
                        RemoveMessages.Add(Message)

                    ElseIf InStr(Message, "The underlying connection was closed: Unable to connect to the remote server.") > 0 Then

                        RaiseException(Message, ExceptionType.Configuration)
                        RemoveMessages.Add(Message)

                    ElseIf InStr(Message, "mobjHTTPChannelProxy Is Nothing") > 0 Then

                        RaiseException("HTTP channel proxy creation error.", ExceptionType.Configuration)
                        RemoveMessages.Add(Message)

                    ElseIf InStr(Message, "channel is already registered") > 0 Then

                        RaiseException(Message, ExceptionType.Configuration)
                        RemoveMessages.Add(Message)

                    ElseIf InStr(Message, "channel http is already registered") > 0 Then

                        ' Needs its own branch: "channel http is already registered" does not
                        ' contain "channel is already registered" as a substring.
                        RaiseException(Message, ExceptionType.Configuration)
                        RemoveMessages.Add(Message)

                    ElseIf InStr(Message, "channel is already redirected") > 0 Then

                        RaiseException(Message, ExceptionType.Configuration)
                        RemoveMessages.Add(Message)

                    ElseIf InStr(Message, "invalid character") > 0 Then

                        RaiseException("Please select a channel in Options and restart Desk.", ExceptionType.Configuration)
                        RemoveMessages.Add(Message)

                    ElseIf InStr(Message, "no assembly associated with Xml key") > 0 Then

                        RaiseException("Xml key error - Connection to server failed.", ExceptionType.Configuration)
                        RemoveMessages.Add(Message)

                    ElseIf InStr(Message, "Exception") > 0 Then

                        RaiseException(Message, ExceptionType.Configuration)
                        RemoveMessages.Add(Message)

                    End If
                Next

                ' Remove drops only the first equal item, but a repeated string is also listed
                ' twice in RemoveMessages, so every copy goes. For example, {OK, OK, timeout}
                ' leaves just timeout.
                If RemoveMessages.Count > 0 Then

                    For Each Message In RemoveMessages

                        Messages.Remove(Message)

                    Next

                End If

                If Messages.Count > 0 Then

                    RaiseException(Messages)

                End If
            End If

        Catch ex As System.Exception

            RaiseException(ex)

        End Try
    End Sub

#End Region

End Class
