Imports ValreRa.NetzFrame.Desk.Controls0

''' <summary>
''' The first face of the error report: what happened, the developer's message and the View,
''' Send and Don't Send buttons, each of which the report form handles.
''' </summary>
<Serializable()> _
Public Class ErrorReportSplashControl
    Inherits UserControlZ

    ''' <summary>
    ''' Button clicks are forwarded as View, Send and DontSend; the form that hosts this control
    ''' decides what each one does.
    ''' </summary>
    Public Event View()
    Public Event Send()
    Public Event DontSend()
    ''' <summary>
    ''' Hovering onto and off each button is passed on as well, with one event per button and
    ''' direction.
    ''' </summary>
    Public Event MouseEnter_ViewButton()
    Public Event MouseLeave_ViewButton()
    Public Event MouseEnter_SendButton()
    Public Event MouseLeave_SendButton()
    Public Event MouseEnter_DontSendButton()
    Public Event MouseLeave_DontSendButton()

    Friend WithEvents Label1 As New Label
    ''' <summary>
    ''' Holds the developer's message; it starts hidden, disabled and read-only, so nothing shows
    ''' until a host turns it on.
    ''' </summary>
    Friend WithEvents DeveloperTextBox As New TextBox
    Friend WithEvents ViewButton As New Button
    Friend WithEvents SendButton As New Button
    Friend WithEvents DontSendButton As New Button

    Public Sub New()
        MyBase.New()
        Try
            Label1.Text = "The program has met an error. Send the error report so it can be fixed?"
            Label1.Location = New System.Drawing.Point(8, 8)
            Label1.Size = New System.Drawing.Size(510, 36)
            DeveloperTextBox.Multiline = True
            DeveloperTextBox.ReadOnly = True
            DeveloperTextBox.Location = New System.Drawing.Point(8, 48)
            DeveloperTextBox.Size = New System.Drawing.Size(510, 72)
            DeveloperTextBox.Enabled = False
            DeveloperTextBox.Visible = False
            ViewButton.Text = "&View"
            SendButton.Text = "&Send"
            DontSendButton.Text = "&Don't Send"
            ' The buttons are 100 wide with 10 between them, at x 198, 308 and 418; the last ends
            ' at 518, the right edge of the label and text box (8 + 510).
            Dim intX As Integer = 198
            For Each objButton As Button In New Button() {ViewButton, SendButton, DontSendButton}
                objButton.Location = New System.Drawing.Point(intX, 130)
                objButton.Size = New System.Drawing.Size(100, 28)
                intX += 110
            Next
            ' All five controls are added in one AddRange after their layout is set.
            Controls.AddRange(New Control() {Label1, DeveloperTextBox, ViewButton, SendButton, DontSendButton})
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each handler below only re-raises its event; no state is kept here.
    ''' </summary>
    Private Sub ViewButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewButton.Click
        RaiseEvent View()
    End Sub
    Private Sub SendButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendButton.Click
        RaiseEvent Send()
    End Sub
    Private Sub DontSendButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DontSendButton.Click
        RaiseEvent DontSend()
    End Sub
    Private Sub ViewButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewButton.MouseEnter
        RaiseEvent MouseEnter_ViewButton()
    End Sub
    Private Sub ViewButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewButton.MouseLeave
        RaiseEvent MouseLeave_ViewButton()
    End Sub
    Private Sub SendButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendButton.MouseEnter
        RaiseEvent MouseEnter_SendButton()
    End Sub
    Private Sub SendButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendButton.MouseLeave
        RaiseEvent MouseLeave_SendButton()
    End Sub
    Private Sub DontSendButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DontSendButton.MouseEnter
        RaiseEvent MouseEnter_DontSendButton()
    End Sub
    Private Sub DontSendButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DontSendButton.MouseLeave
        RaiseEvent MouseLeave_DontSendButton()
    End Sub

End Class
