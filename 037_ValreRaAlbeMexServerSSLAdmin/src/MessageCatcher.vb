' Sorts error and status texts by substring into user messages, exceptions or leftovers. Listen
' with one string wraps it in a collection. The collection overload tests each entry against an
' ordered list of phrases and raises a message or exception for the first match. It then removes
' the matched entries and raises whatever remains as one exception.
Imports System.Collections.Specialized
Imports ValreRa.NetzFrame.Syztem

Public Class MessageCatcher
    Inherits ValreRa.NetzFrame.Syztem.ObjectZ

#Region " Business Logix "

    Public Sub Listen(ByVal Message As String)

        Try
            Dim lcolMessages As New StringCollection
            lcolMessages.Add(Message)

            Listen(lcolMessages)
        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

    Public Sub Listen(ByVal Messages As StringCollection)

        Try
            ' An empty collection raises nothing, while a Nothing collection throws here and is
            ' reported by the final catch.
            If Messages.Count > 0 Then
                Dim lcolMessagesProcessed As New StringCollection
                Dim lstrMessage As String
                For Each lstrMessage In Messages
                    ' The tests run top to bottom and the first hit wins. "OK" anywhere makes a
                    ' text a plain message. A remoting "Requested Service not found" text becomes
                    ' "SSL Server not found." rather than reaching the general "Exception" branch.
                    If InStr(lstrMessage, "OK") > 0 Then
                        MyBase.RaiseMessage(lstrMessage)
                        lcolMessagesProcessed.Add(lstrMessage)
                    ElseIf InStr(lstrMessage, "Object reference not set to an instance of an object") > 0 Then
                        ' Throwing leaves the loop, so later entries go unexamined, nothing is
                        ' removed, and the outer catch reports the new exception.
                        Throw New Exception("Object reference not set to an instance of an object")
                    ElseIf InStr(lstrMessage, "Channel has been configured on port") > 0 Then
                        MyBase.RaiseMessage(lstrMessage)
                        lcolMessagesProcessed.Add(lstrMessage)
                    ElseIf InStr(lstrMessage, "The underlying connection was closed: Could not establish trust relationship with remote server.") > 0 Then
                        MyBase.RaiseMessage(Nothing, "SSL server unavailable.")
                        lcolMessagesProcessed.Add(lstrMessage)
                    ElseIf InStr(lstrMessage, "Server encountered an internal error. To get more info turn on customErrors") > 0 Then
                        MyBase.RaiseMessage(Nothing, "SSL server unavailable.")
                        lcolMessagesProcessed.Add(lstrMessage)
                    ElseIf InStr(lstrMessage, "The underlying connection was closed: Unable to connect to the remote server.") > 0 Then
                        MyBase.RaiseMessage(Nothing, "SSL server unavailable.")
                        lcolMessagesProcessed.Add(lstrMessage)
                    ElseIf InStr(lstrMessage, "System.Runtime.Remoting.RemotingException: Requested Service not found") > 0 Then
                        MyBase.RaiseMessage(Nothing, "SSL Server not found.")
                        lcolMessagesProcessed.Add(lstrMessage)
                    ElseIf InStr(lstrMessage, "Channel has been configured on port") > 0 Then
                        MyBase.RaiseMessage(lstrMessage)
                        lcolMessagesProcessed.Add(lstrMessage)
                    ElseIf InStr(lstrMessage, "Parse Error, no assembly associated with Xml key") > 0 Then
                        MyBase.RaiseException("AlbeMex client and server version mismatch. Please update servers and clients to the same version.", ValreRa.NetzFrame.Syztem.ExceptionType.Fatal)
                        lcolMessagesProcessed.Add(lstrMessage)
                    ElseIf InStr(lstrMessage, "Exception") > 0 Then
                        MyBase.RaiseException("AlbeMex SSL server : " & lstrMessage, ValreRa.NetzFrame.Syztem.ExceptionType.Fatal)
                        lcolMessagesProcessed.Add(lstrMessage)
                    End If
                Next
                ' Removal waits until after the loop because the collection cannot change during
                ' For Each. Each handled copy is listed once, so duplicates are removed one for
                ' one from the caller's own collection.
                If lcolMessagesProcessed.Count > 0 Then
                    Dim lstrMessageProcessed As String
                    For Each lstrMessageProcessed In lcolMessagesProcessed
                        Messages.Remove(lstrMessageProcessed)
                    Next
                End If
                If Messages.Count > 0 Then
                    ' Example: given "Server OK" and "Timeout", the first is raised as a message
                    ' and removed, and a collection holding only "Timeout" is raised as an
                    ' exception.
                    MyBase.RaiseException(Messages)
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

#End Region

End Class
