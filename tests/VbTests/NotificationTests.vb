Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports ValreRa.NetzFrame.Notification

''' <summary>
''' Stand-in for an SMTP server, on loopback: it takes one session, answers each command as a mail
''' server does and keeps the commands and the message that the client sent.
''' </summary>
Friend NotInheritable Class SmtpStandIn
    Implements IDisposable

    ''' <summary>
    ''' Listens on loopback at the given port. Dispose stops it, which makes a pending
    ''' AcceptTcpClient throw a SocketException, and Serve then returns without a session.
    ''' </summary>
    Private ReadOnly mListener As TcpListener
    ''' <summary>
    ''' A background thread, so a session that never ends cannot keep the test process alive. Wait
    ''' joins it.
    ''' </summary>
    Private ReadOnly mThread As Thread
    ''' <summary>
    ''' Filled on the serving thread with every line received outside a DATA block, in order. The
    ''' test reads it only after Wait returns.
    ''' </summary>
    Public ReadOnly Commands As New List(Of String)
    ''' <summary>
    ''' The body of the last DATA block, one AppendLine per received line. It stays empty until a
    ''' line holding only "." closes a block.
    ''' </summary>
    Public Message As String = ""

    Public Sub New(ByVal Port As Integer)
        mListener = New TcpListener(IPAddress.Loopback, Port)
        ' The listener is started before the thread. A client that connects right after
        ' construction is therefore queued, even before AcceptTcpClient runs.
        mListener.Start()
        mThread = New Thread(AddressOf Serve)
        mThread.IsBackground = True
        mThread.Start()
    End Sub

    ''' <summary>
    ''' Serves exactly one session. lobjData being Nothing means command mode, and a StringBuilder
    ''' means the body after DATA is being collected.
    ''' </summary>
    Private Sub Serve()
        Dim lobjAccepted As TcpClient
        ' A test that fails before sending stops the listener while it waits: no session.
        Try
            lobjAccepted = mListener.AcceptTcpClient()
        Catch ex As SocketException
            Return
        End Try
        Using lobjClient As TcpClient = lobjAccepted
            Dim lobjReader As New StreamReader(lobjClient.GetStream())
            Dim lobjWriter As New StreamWriter(lobjClient.GetStream())
            lobjWriter.AutoFlush = True
            ' SMTP lines end in CRLF. Setting NewLine makes every reply end that way, whatever
            ' Environment.NewLine is on the platform running the tests.
            lobjWriter.NewLine = vbCrLf
            ' The client waits for this 220 greeting before it sends its first command.
            lobjWriter.WriteLine("220 localhost ready")
            Dim lobjData As StringBuilder = Nothing
            Dim lstrLine As String = lobjReader.ReadLine()
            While lstrLine IsNot Nothing
                If lobjData IsNot Nothing Then
                    If lstrLine = "." Then
                        Message = lobjData.ToString()
                        lobjData = Nothing
                        lobjWriter.WriteLine("250 queued")
                    Else
                        lobjData.AppendLine(lstrLine)
                    End If
                Else
                    Commands.Add(lstrLine)
                    ' The verb is matched by its first space-separated word in upper case, so
                    ' "mail FROM:<x>" falls to Case Else and gets "250 ok". An empty line also
                    ' gets "250 ok".
                    Select Case lstrLine.Split(" "c)(0).ToUpperInvariant()
                        Case "DATA"
                            lobjData = New StringBuilder
                            lobjWriter.WriteLine("354 end with <CRLF>.<CRLF>")
                        Case "QUIT"
                            lobjWriter.WriteLine("221 bye")
                            ' After the 221 reply the loop ends. The Using block then closes the
                            ' connection.
                            Exit While
                        Case Else
                            lobjWriter.WriteLine("250 ok")
                    End Select
                End If
                ' ReadLine returns Nothing once the client closes the stream, and that ends the
                ' loop.
                lstrLine = lobjReader.ReadLine()
            End While
        End Using
    End Sub

    ''' <summary>Waits until the session has ended.</summary>
    Public Sub Wait()
        ' The wait is bounded at 10 s. If the session has not ended by then, the test goes on and
        ' its assertions see whatever has arrived.
        mThread.Join(10000)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Frees the port for the next test and releases a thread still blocked in AcceptTcpClient.
        mListener.Stop()
    End Sub

End Class

Public Class NotificationTests

    ''' <summary>
    ''' Email sends an HTML template that lies beside its caller (as 031 and 042 use it) to
    ''' the SMTP server named, on the SMTP port.
    ''' </summary>
    <Fact> Public Sub SendsAnHtmlTemplateOverSmtp()
        ' The folder path ends with a separator because the template path below is built by plain
        ' concatenation.
        Dim lstrCallerLocation As String = Path.Combine(Path.GetTempPath(), "valrera-mail") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(lstrCallerLocation)
        File.WriteAllText(lstrCallerLocation & "Notice.html", "<html><body>Your trial ends in <b>7</b> days.</body></html>")
        Dim lcolErrors As New List(Of String)
        ' 25 is the standard SMTP port, where Email is expected to connect.
        Using lobjSmtp As New SmtpStandIn(25)
            Dim lobjEmail As New Email(lstrCallerLocation)
            ' Email reports failures through its Exception event, not by throwing. They are
            ' collected here so that Assert.Empty can show their messages.
            AddHandler lobjEmail.Exception, Sub(ex) lcolErrors.Add(ex.Message)
            lobjEmail.SendAsHTML("Notice.html", "127.0.0.1", "user@mail.example", "desk@mail.example", "Trial", Web.Mail.MailPriority.High)
            ' Wait runs first so that the serving thread has finished writing Commands and Message
            ' before they are read.
            lobjSmtp.Wait()
            Assert.Empty(lcolErrors)
            ' If no command starts with this prefix, Find returns Nothing and the assertion fails.
            Assert.Contains("<desk@mail.example>", lobjSmtp.Commands.Find(Function(c) c.StartsWith("MAIL FROM:")))
            Assert.Contains("<user@mail.example>", lobjSmtp.Commands.Find(Function(c) c.StartsWith("RCPT TO:")))
            Assert.Contains("Subject: Trial", lobjSmtp.Message)
            Assert.Contains("text/html", lobjSmtp.Message)
            Assert.Contains("Your trial ends in <b>7</b> days.", lobjSmtp.Message)
        End Using
    End Sub

End Class
