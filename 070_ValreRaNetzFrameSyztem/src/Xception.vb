' Turns an exception or a message into an error report and opens it. The text is formatted and
' placed with the developer details in an INI-style section of key=value lines. That section is
' written to a file in the folder that Environment.FindGACRoot returns, and the file's path is
' then typed into a Process. Handler is the entry point: StrungOutDeveloper builds the lines,
' FormatZ escapes the values, WriteAllFileText and WriteText write the file, and OpenErrorFile
' launches it. A thread-static flag stops a failure inside that Process from starting another
' report, and failures inside the reporter go to the event log instead.
Imports ValreRa.NetzFrame.Syztem.WebzDesk

Namespace ValreRa.NetzFrame.Syztem

    <Serializable()> _
    Public Class Xception

#Region " Constants: Replace "

        'PRIVATE STRING CONSTANTS...
        Private Const consLF_Replace = ">%@#$!&LF_Replace%@$#!&<"
        ''' <summary>
        ''' Placeholder tokens that FormatZ puts in place of line ends, equals signs and square
        ''' brackets. They keep a value from ending its line, splitting at a key separator or
        ''' looking like a section header.
        ''' </summary>
        Private Const consEQ_Replace = ">((&^@EQ_Replace!^#$&))<"
        Private Const consBraceLeft_Replace = ">^$#@BL_Replace&*()*<"
        Private Const consBraceRight_Replace = ">&#^!BR_Replace%*@!<"

#End Region

#Region " Static Variables "

        ''' <summary>
        ''' Computed once, when the type is first used. Every report overwrites this same file, so
        ''' only the latest report is kept.
        ''' </summary>
        Private Shared sstrPathFileName As String = _
            Environment.FindGACRoot() & "ValreRa.NetzFrame.Syztem.Error.nzex"

        ''' <summary>
        ''' True while the report is being opened. A Process that fails reports through Handler,
        ''' which then goes to the event log instead of opening another Process.
        ''' </summary>
        <ThreadStatic()> Private Shared sbooOpening As Boolean

#End Region

#Region " Public Shared Subs "

        ''' <summary>
        ''' Uses a freshly made DeveloperInfo in place of caller details.
        ''' </summary>
        Public Shared Sub Handler(ByVal Message As String, _
                                  ByVal ExceptionType As ExceptionType)
            Handler(Message, ExceptionType, New DeveloperInfo)
        End Sub
        ''' <summary>
        ''' For the message "disk full" with type System, the report text is "Exception type :
        ''' System |Exception message : disk full".
        ''' </summary>
        Public Shared Sub Handler(ByVal Message As String, _
                                  ByVal ExceptionType As ExceptionType, _
                                  ByVal aDeveloperInfo As DeveloperInfo)
            Try
                'STRING BUILDER...
                Dim strTextOut As String = _
                    "Exception type : " & _
                    ExceptionType.ToString & _
                    " |Exception message : " & Message
                ' The throw is caught just below, so the text goes to the event log and the report
                ' file is left untouched.
                If sbooOpening Then Throw New System.Exception("Report not opened: " & strTextOut)
                'WRITE ERROR FILE...
                WriteAllFileText( _
                    sstrPathFileName, _
                    StrungOutDeveloper(aDeveloperInfo, strTextOut))
                'OPEN ERROR FILE...
                OpenErrorFile()
            Catch Ex As System.Exception
                ' Any failure, including the throw above, ends here. The two Handler bodies use
                ' different source names, so log entries show which one failed.
                EventLog.WriteEntry("ValreRa.NetzFrame.Syztem.Xception 1", Ex.Message, EventLogEntryType.Error)
            End Try
        End Sub
        Public Shared Sub Handler(ByVal Ex As System.Exception)
            Handler(Ex, New DeveloperInfo)
        End Sub
        ''' <summary>
        ''' Same flow as the message form, except that the text comes from ErrorMessage.
        ''' </summary>
        Public Shared Sub Handler(ByVal Ex As System.Exception, _
                                  ByVal aDeveloperInfo As DeveloperInfo)
            Try
                'ERROR MESSAGE...
                Dim strTextOut As String = _
                    ErrorMessage(Ex)
                If sbooOpening Then Throw New System.Exception("Report not opened: " & strTextOut)
                'WRITE ERROR FILE...
                WriteAllFileText( _
                    sstrPathFileName, _
                    StrungOutDeveloper(aDeveloperInfo, strTextOut))
                'OPEN ERROR FILE...
                OpenErrorFile()
            Catch Ex2 As System.Exception
                EventLog.WriteEntry("ValreRa.NetzFrame.Syztem.Xception 2", Ex2.Message, EventLogEntryType.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Shows the error text in the ErrorReportForm window, from which it can be saved or sent.
        ''' </summary>
        Public Shared Sub ShowErrorReport(ByVal Ex As System.Exception)
            Try
                ' ShowDialog blocks until the user closes the form; the form is disposed after
                ' that.
                Dim objForm As New ErrorReportForm(ErrorMessage(Ex))
                objForm.ShowDialog()
                objForm.Dispose()
            Catch Ex2 As System.Exception
                EventLog.WriteEntry("ValreRa.NetzFrame.Syztem.Xception", Ex2.Message, EventLogEntryType.Error)
            End Try
        End Sub
        Public Shared Sub ShowErrorBox(ByVal Message As String)
            MsgBox(Message, MsgBoxStyle.Critical)
        End Sub

#End Region

#Region " Shared Private Functions "

        ''' <summary>
        ''' The flag is set before the Process starts and cleared in Finally, so it resets even when
        ''' Run throws. Because the flag is thread-static, a report on another thread is not
        ''' blocked.
        ''' </summary>
        Private Shared Sub OpenErrorFile()
            sbooOpening = True
            Try
                Dim objProcess As New Process()
                ' Types the report's path as the command line to the default executable. Run
                ' returns only after that child's output has ended.
                objProcess.Run(sstrPathFileName)
            Finally
                sbooOpening = False
            End Try
        End Sub

        ''' <summary>
        ''' Builds the report lines: the [ErrorReport] header, then one key=value line for each
        ''' field that is not Nothing, in a fixed order. Only the message and error text pass
        ''' through FormatZ; the name, key and address values are written as given.
        ''' </summary>
        Private Shared Function StrungOutDeveloper( _
                        ByVal aDeveloperInfo As DeveloperInfo, _
                        ByVal ErrorText As String) _
                                    As Specialized.StringCollection
            Try
                'STRING ARRAY...
                Dim AllText As New _
                    Specialized.StringCollection
                'APPEND...
                AllText.Add("[ErrorReport]")
                If Not aDeveloperInfo.CompanyName = Nothing Then
                    AllText.Add("CompanyName=" & aDeveloperInfo.CompanyName)
                End If
                If Not aDeveloperInfo.LicenseKey = Nothing Then
                    AllText.Add("LicenseKey=" & aDeveloperInfo.LicenseKey)
                End If
                If Not aDeveloperInfo.ErrorReportKey = Nothing Then
                    AllText.Add("ErrorReportKey=" & aDeveloperInfo.ErrorReportKey)
                End If
                If Not aDeveloperInfo.ErrorReportEmailAddress = Nothing Then
                    AllText.Add("ErrorReportEmailAddress=" & aDeveloperInfo.ErrorReportEmailAddress)
                End If
                If Not aDeveloperInfo.ErrorReportMessage = Nothing Then
                    AllText.Add("ErrorReportMessage=" & FormatZ(aDeveloperInfo.ErrorReportMessage))
                End If
                If Not ErrorText = Nothing Then
                    AllText.Add("ErrorText=" & FormatZ(ErrorText))
                End If
                'RETURN...
                Return AllText
            Catch Ex As System.Exception
                RaiseException(Ex)
            End Try
        End Function
        ''' <summary>
        ''' Trims the text, then replaces each line end (CRLF, or LF as in Mono's stack traces).
        ''' For example, "a=b" becomes "a" &amp; consEQ_Replace &amp; "b". Callers pass only strings
        ''' that are not empty, since Trim on Nothing would throw.
        ''' </summary>
        Private Shared Function FormatZ(ByVal aString As String) _
                                                                As String
            Try
                'TRIM...
                aString = aString.Trim
                'REPLACE CRLF AND LF...
                If InStr(aString, vbLf) > 0 Then
                    ' CRLF is folded to LF first, so each line end becomes one token and no
                    ' carriage return is left behind. For example, "a" CR LF "b" becomes "a" &
                    ' consLF_Replace & "b".
                    aString = aString.Replace(vbCrLf, vbLf).Replace(vbLf, consLF_Replace)
                End If
                'REPLACE "="...
                If InStr(aString, "=") > 0 Then
                    aString = aString.Replace("=", consEQ_Replace)
                End If
                'REPLACE "["...
                If InStr(aString, "[") > 0 Then
                    ' None of the tokens contains "=", "[" or "]", so a later step never alters a
                    ' token that an earlier step inserted.
                    aString = aString.Replace("[", consBraceLeft_Replace)
                End If
                'REPLACE "]"...
                If InStr(aString, "]") > 0 Then
                    aString = aString.Replace("]", consBraceRight_Replace)
                End If
                'RETURN...
                Return aString
            Catch Ex As System.Exception
                RaiseException(Ex)
            End Try
        End Function
        ''' <summary>
        ''' Joins the source, message, stack trace and target site with " | " separators and skips
        ''' any part that is Nothing. Inner exceptions are not included, and a Nothing argument
        ''' gives a fixed text.
        ''' </summary>
        Private Shared Function ErrorMessage( _
                    ByVal Exception As System.Exception) As String
            Try
                If Not Exception Is Nothing Then
                    'STRING...
                    Dim StringZ As New Text.StringBuilder
                    If Not Exception.Source Is Nothing Then
                        StringZ.Append("Source: " & _
                            Exception.Source.ToString.Trim & " | ")
                    End If
                    If Not Exception.Message Is Nothing Then
                        StringZ.Append("Message: " & _
                            Exception.Message.ToString.Trim & " | ")
                    End If
                    If Not Exception.StackTrace Is Nothing Then
                        StringZ.Append("Stack Trace: " & _
                            Format(Exception.StackTrace) & " | ")
                    End If
                    If Not Exception.TargetSite Is Nothing Then
                        StringZ.Append("Target Site: " & _
                            Exception.TargetSite.ToString.Trim)
                    End If
                    Return StringZ.ToString
                Else
                    Return "No Exception To Parse"
                End If
            Catch Ex As System.Exception
                ' Failures here go straight to the event log, and the function returns Nothing.
                EventLog.WriteEntry("ValreRa.NetzFrame.Syztem.Xception", Ex.Message, EventLogEntryType.Error)
            End Try
        End Function
        ''' <summary>
        ''' Deletes any .ini file of that name from the same folder, then creates or truncates
        ''' PathFileName and writes the lines to it. FileShare.None keeps other readers out until
        ''' the stream closes. On failure it logs and returns False, but Handler opens the file
        ''' either way.
        ''' </summary>
        Private Shared Function WriteAllFileText( _
                          ByVal PathFileName As String, _
                          ByVal AllText As Specialized.StringCollection) As Boolean
            Try
                'DELETE DeveloperInfo_File IF EXISTS WAS ALREADY GENERATED...
                Dim strPathFileName_DeveloperInfo As String = _
                    Environment.FindGACRoot() & "ValreRa.NetzFrame.Syztem.Error.ini"
                If System.IO.File.Exists(strPathFileName_DeveloperInfo) Then
                    System.IO.File.Delete(strPathFileName_DeveloperInfo)
                End If
                'CREATE STREAMWRITER OF ERROR FILE...
                Dim objFS As New IO.FileStream( _
                    PathFileName, _
                    IO.FileMode.Create, _
                    IO.FileAccess.Write, _
                    IO.FileShare.None)
                Dim objSW As New IO.StreamWriter(objFS)
                'WRITE ERROR FILE TEXT...
                WriteText(objSW, AllText)
                ' Closing the writer flushes its buffer into the file stream, which is closed
                ' after it.
                objSW.Close()
                objFS.Close()
                'RETURN...
                Return True
            Catch Ex As System.Exception
                RaiseException(Ex)
                'RETURN...
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Writes each entry on its own line, in collection order. The ByRef parameters are never
        ''' reassigned.
        ''' </summary>
        Private Shared Sub WriteText( _
                        ByRef pobjSW As IO.StreamWriter, _
                        ByRef AllText As System.Collections.Specialized.StringCollection)
            Try
                Dim intX As Integer
                For intX = 0 To AllText.Count - 1
                    pobjSW.WriteLine( _
                        AllText(intX).ToString)
                Next
            Catch Ex As System.Exception
                RaiseException(Ex)
            End Try
        End Sub

        ''' <summary>
        ''' Only writes to the event log and never calls Handler, so a failure while building or
        ''' writing a report cannot start another report.
        ''' </summary>
        Private Shared Sub RaiseException(ByVal Ex As System.Exception)
            EventLog.WriteEntry("ValreRa.NetzFrame.Syztem.Xception", Ex.Message)
        End Sub

#End Region


    End Class

End Namespace
