Imports System.Web.Mail

Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.HardDrive

''' <summary>
''' Serializable mail sender; the caller location given at construction is used by ReadHTMLFile as a
''' prefix for HTML file names.
''' </summary>
<Serializable()> Public Class Email
    Inherits ObjectZ

    Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
    End Sub

    ''' <summary>
    ''' Builds one MailMessage from the arguments, adds any attachments, then sends it through the
    ''' named SMTP server.
    ''' </summary>
    Public Sub Send(ByVal SMTPServer As String, ByVal AddressTo As String, ByVal AddressFrom As String, ByVal Subject As String, ByVal Body As String, ByVal MailFormat As MailFormat, ByVal Priority As MailPriority, Optional ByVal AttachmentFileNames() As String = Nothing)
        Try
            Dim MailZ As New MailMessage

            ' An empty recipient skips building and sending entirely, so nothing is sent and no
            ' error is raised.
            If AddressTo <> "" Then
                If Not AttachmentFileNames Is Nothing Then
                    Dim AttachmentFileName As String
                    For Each AttachmentFileName In AttachmentFileNames
                        MailZ.Attachments.Add(New MailAttachment(AttachmentFileName))
                    Next
                End If

                MailZ.Priority = Priority
                MailZ.From = AddressFrom
                MailZ.To = AddressTo
                MailZ.Subject = Subject
                MailZ.Body = Body
                MailZ.BodyFormat = MailFormat

                ' SmtpServer is a shared property of SmtpMail, so this setting applies
                ' process-wide and must be set before each Send.
                SmtpMail.SmtpServer = SMTPServer
                SmtpMail.Send(MailZ)
            End If
        Catch ex As Exception
            RaiseException(ex)
            ' The inner exception is reported as well, so the cause of a wrapped failure is not
            ' lost.
            If Not ex.InnerException Is Nothing Then RaiseException(ex.InnerException)
        End Try
    End Sub

    Public Sub SendAsHTML(ByVal HTMLFileName As String, ByVal SMTPServer As String, ByVal AddressTo As String, ByVal AddressFrom As String, ByVal Subject As String, ByVal Priority As MailPriority, Optional ByVal AttachmentFileNames() As String = Nothing)
        Try
            ' The file is read before Send is called, so a failed read has already gone through
            ' ReadHTMLFile's own handler.
            Send(SMTPServer, AddressTo, AddressFrom, Subject, ReadHTMLFile(HTMLFileName), MailFormat.Html, Priority, AttachmentFileNames)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Function ReadHTMLFile(ByVal FileName As String) As String
        Try
            ' The name is appended with no separator, so "C:\App\" and "mail.htm" give
            ' "C:\App\mail.htm".
            Dim HtmlFile As New TextFile(CallerLocation & FileName)

            HtmlFile.Open(FileOpenMode.Read)

            Return HtmlFile.AsStringBuilderWithCrLfs.ToString
        Catch ex As Exception
            ' If RaiseException returns, no Return runs and the function yields Nothing.
            RaiseException(ex)
        End Try
    End Function
End Class
