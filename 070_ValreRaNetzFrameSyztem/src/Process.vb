' Runs an external program, by default the command shell, as a child process with its three
' standard streams redirected. It types one or more command lines into the child's input and
' returns what the child writes to standard output. Each Run goes Boot, then Command, then
' Results. Boot starts the child and keeps its streams in the fields, Command writes the lines and
' closes input, and Results drains both output streams, waits for the exit and calls Kill to
' release everything. Failures go through RaiseException to Xception.Handler, and the Exited event
' relays the child's own exit.
Namespace ValreRa.NetzFrame.Syztem

    <Serializable()> _
    Partial Public Class Process
        Inherits ObjectZ

#Region " Abstraction "

#End Region

#Region " Construction "

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal CallerLocation As String)
            MyBase.New(CallerLocation)
        End Sub
        ''' <summary>
        ''' Sets the program to start instead of the cmd.exe default that the other constructors
        ''' keep. The CallerLocation passed to the base is read again in Boot, where it becomes the
        ''' child's working directory if it is not empty.
        ''' </summary>
        Public Sub New( _
                        ByVal CallerLocation As String, _
                        ByVal ExecutableFileName As String)
            MyBase.New(CallerLocation)
            mstrExecutableFileName = ExecutableFileName
        End Sub

#End Region

#Region " Raise Objects "

        ''' <summary>
        ''' Raised from Process_Exited when the child ends. Boot sets no synchronizing object, so
        ''' handlers may run on a thread pool thread rather than on the caller's thread.
        ''' </summary>
        Public Event Exited()

#End Region

#Region " Protected Variables "

        ''' <summary>
        ''' Holds at most one child per instance. Boot replaces it on each run, and Kill sets it
        ''' back to Nothing.
        ''' </summary>
        Private mobjProcess As Diagnostics.Process
        ''' <summary>
        ''' Taken from the child in Boot. Command writes to and closes the input writer, Results
        ''' reads the two readers, and Kill closes all three.
        ''' </summary>
        Private mstrmIn As IO.StreamWriter
        Private mstrmOut As IO.StreamReader
        Private mstrmError As IO.StreamReader
        Private mstrExecutableFileName As String = "cmd.exe"
        Private mbooSetInput As Boolean

#End Region

#Region " Instantiation/Destruction "

        ''' <summary>
        ''' Must run before Command and Results, because it fills the stream fields they use. An
        ''' empty executable name throws here and is reported, and no child is started.
        ''' </summary>
        Private Sub Boot( _
                 Optional ByVal ShowCommandWindow As Boolean = False, _
                 Optional ByVal CommandWindowStyle As Diagnostics.ProcessWindowStyle = ProcessWindowStyle.Normal)
            Try
                If mstrExecutableFileName <> "" Then
                    'PROCESS...
                    mobjProcess = New System.Diagnostics.Process()
                    mobjProcess.StartInfo.FileName = mstrExecutableFileName
                    ' Shell execute must be off for the standard streams to be redirected; with it
                    ' on, Start rejects the redirect settings.
                    mobjProcess.StartInfo.UseShellExecute = False
                    'WINDOW...
                    If ShowCommandWindow Then
                        mobjProcess.StartInfo.WindowStyle = _
                            CommandWindowStyle
                    Else
                        ' WindowStyle is applied only when a window is asked for; otherwise
                        ' CreateNoWindow keeps the console hidden.
                        mobjProcess.StartInfo.CreateNoWindow = True
                    End If
                    mobjProcess.StartInfo.RedirectStandardError = True
                    mobjProcess.StartInfo.RedirectStandardInput = True
                    mobjProcess.StartInfo.RedirectStandardOutput = True
                    If Not CallerLocation = "" Then
                        ' In this platform's separators: MONO_IOMAP does not map the folder that
                        ' the child starts in, and a child that cannot enter it ends at once.
                        mobjProcess.StartInfo.WorkingDirectory = CallerLocation.Replace("\"c, IO.Path.DirectorySeparatorChar)
                    End If
                    'EVENTZ...
                    mobjProcess.EnableRaisingEvents = True
                    ' The handler is attached before Start, so a child that ends at once still
                    ' raises Exited.
                    AddHandler mobjProcess.Exited, AddressOf Process_Exited
                    'START...
                    mobjProcess.Start()
                    'STREAMS...
                    mstrmIn = mobjProcess.StandardInput
                    mstrmIn.Flush()
                    ' AutoFlush sends each Write to the child at once instead of holding it in the
                    ' writer's buffer until Close.
                    mstrmIn.AutoFlush = True
                    mstrmOut = mobjProcess.StandardOutput
                    mstrmError = mobjProcess.StandardError
                Else
                    Throw New System.Exception("mstrExecutableFileName is nothing.")
                End If
            Catch Ex As System.Exception
                RaiseException(Ex)
            End Try
        End Sub

        ''' <summary>
        ''' Closing input after the line marks the end of the child's input. A shell reading
        ''' commands from input then runs the line and exits, which is what lets Results reach the
        ''' end of output. Because input is then closed, a second Command after the same Boot would
        ''' throw.
        ''' </summary>
        Private Sub Command(ByVal Line As String)
            Try
                With mstrmIn
                    .Write(Line & System.Environment.NewLine)
                    .Close()
                End With
            Catch Ex As System.Exception
                RaiseException(Ex)
            End Try
        End Sub
        ''' <summary>
        ''' Sends every line before closing input once, so a shell runs them in order within one
        ''' child. An empty array just closes input.
        ''' </summary>
        Private Sub Command(ByVal Lines As String())
            Try
                For Each strX As String In Lines
                    With mstrmIn
                        .Write(strX & System.Environment.NewLine)
                    End With
                Next
                mstrmIn.Close()
            Catch Ex As System.Exception
                RaiseException(Ex)
            End Try
        End Sub

        ''' <summary>
        ''' Splits this program's own argument text at each slash and strips double quotes. For
        ''' example, /a "x" /b gives three parts: an empty one before the first slash, "a x " with
        ''' its trailing space kept, and "b".
        ''' </summary>
        Public Shared ReadOnly Property CommandLineArgs() As String()
            Get
                Try
                    Dim strExecutingCommand As String = _
                        Microsoft.VisualBasic.Command()
                    Dim intX, intUB As Integer
                    Dim strArrayExecutingCommand() As String = _
                        strExecutingCommand.Split("/"c)
                    intUB = strArrayExecutingCommand.Length - 1
                    For intX = 0 To intUB
                        strArrayExecutingCommand(intX) = _
                            Replace(strArrayExecutingCommand(intX), """", "")
                    Next
                    ' A command line with no slash gives one element; when that element compares
                    ' equal to Nothing under VB string comparison, the property returns Nothing
                    ' instead of a one-element array.
                    If strArrayExecutingCommand.Length = 1 AndAlso _
                       strArrayExecutingCommand(0) = Nothing Then
                        Return Nothing
                    Else
                        Return strArrayExecutingCommand
                    End If
                Catch Ex As System.Exception
                    ' After reporting, the getter ends without a Return, so callers get Nothing.
                    RaiseException(Ex)
                End Try
            End Get
        End Property
        ''' <summary>
        ''' Resolves through this namespace's Environment type, not System.Environment. On failure
        ''' it reports and returns Nothing.
        ''' </summary>
        Public Shared ReadOnly Property AssemblyLocation() As String
            Get
                Try
                    Return Environment.Location( _
                        Environment.SyztemLocation.ExecutingAssembly)
                Catch Ex As System.Exception
                    RaiseException(Ex)
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Error output is read to its end alongside standard output. Non-empty error text is reported
        ''' as ExceptionType.System, yet the output is still returned. Once the process has ended,
        ''' Kill releases the streams and the process object.
        ''' </summary>
        Private Function Results() As String
            ' Standard error is read on a task while standard output is read on this thread. This
            ' way a child that fills the error pipe cannot stall while this thread waits on
            ' output; reading the two streams one after the other could block both sides.
            Try
                'ERROR...
                Dim tskError As System.Threading.Tasks.Task(Of String) = mstrmError.ReadToEndAsync()
                'RESULTS...
                Dim strResults As String = mstrmOut.ReadToEnd()
                ' Result blocks until the error stream reaches its end, which happens once the
                ' child closes it.
                Dim strError As String = tskError.Result
                If strError <> "" Then
                    'PARSE...
                    RaiseException(strError, ExceptionType.System)
                End If
                'RELEASE...
                mobjProcess.WaitForExit()
                ' Waiting first means Kill finds the child already ended, so Kill only closes the
                ' streams and does not terminate the child.
                Kill()
                Return strResults
            Catch Ex As System.Exception
                RaiseException(Ex)
            End Try
        End Function

        ''' <summary>
        ''' Joins the program text and its arguments with one space and runs them as a single line.
        ''' For cmd.exe that line is typed into the shell, not passed as arguments to the shell
        ''' itself.
        ''' </summary>
        Public Function Run( _
                        ByVal CommandLine As String, _
                        ByVal CommandLineArgs As String, _
               Optional ByVal ShowCommandWindow As Boolean = False, _
               Optional ByVal CommandWindowStyle As Diagnostics.ProcessWindowStyle = ProcessWindowStyle.Normal) As String
            Try
                'RETURN...
                Return Run(CommandLine & " " & CommandLineArgs, ShowCommandWindow, CommandWindowStyle)
            Catch Ex As System.Exception
                RaiseException(Ex)
            End Try
        End Function
        ''' <summary>
        ''' Each call starts a fresh child, so shell state such as a changed folder or variable does
        ''' not carry over between calls. On failure the result is Nothing.
        ''' </summary>
        Public Function Run( _
                        ByVal CommandLine As String, _
               Optional ByVal ShowCommandWindow As Boolean = False, _
               Optional ByVal CommandWindowStyle As Diagnostics.ProcessWindowStyle = ProcessWindowStyle.Normal) As String
            Try
                'BOOT...
                Boot(ShowCommandWindow, CommandWindowStyle)
                'COMMAND...
                Command(CommandLine)
                'RESULTS...
                Return Results()
            Catch Ex As System.Exception
                RaiseException(Ex)
            End Try
        End Function
        ''' <summary>
        ''' Lets several lines share one child, so state set by an early line holds for the later
        ''' ones.
        ''' </summary>
        Public Function Run( _
                        ByVal CommandLines() As String, _
               Optional ByVal ShowCommandWindow As Boolean = False, _
               Optional ByVal CommandWindowStyle As Diagnostics.ProcessWindowStyle = ProcessWindowStyle.Normal) As String
            Try
                'BOOT...
                Boot(ShowCommandWindow, CommandWindowStyle)
                'COMMAND...
                Command(CommandLines)
                'RESULTS...
                Return Results()
            Catch Ex As System.Exception
                RaiseException(Ex)
            End Try
        End Function

        ''' <summary>
        ''' Terminates the child only if it is still running, then closes the three streams before
        ''' the process object. Since mobjProcess becomes Nothing, a repeated call does nothing.
        ''' </summary>
        Public Sub Kill()
            Try
                If Not mobjProcess Is Nothing Then
                    With mobjProcess
                        If Not .HasExited Then .Kill()
                        mstrmError.Close()
                        mstrmIn.Close()
                        mstrmOut.Close()
                        .Close()
                    End With
                    mobjProcess = Nothing
                End If
            Catch Ex As System.Exception
                RaiseException(Ex)
            End Try
        End Sub
        Private Sub Process_Exited(ByVal sender As Object, ByVal e As EventArgs)
            Try
                RaiseEvent Exited()
            Catch Ex As System.Exception
                RaiseException(Ex)
            End Try
        End Sub

        ''' <summary>
        ''' Hides the base class's one-argument reporter for this type and sends failures to
        ''' Xception.Handler. If that handler itself throws, the message is written to the event log
        ''' under this class's source name.
        ''' </summary>
        Protected Overloads Shared Sub RaiseException(ByVal Ex As System.Exception)
            Try
                Xception.Handler(Ex)
            Catch Ex2 As System.Exception
                System.Diagnostics.EventLog.WriteEntry("ValreRa.NetzFrame.Syztem.Process", Ex2.Message, System.Diagnostics.EventLogEntryType.Error)
            End Try
        End Sub

#End Region

    End Class

End Namespace
