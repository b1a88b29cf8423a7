Imports System.Windows.Forms

Namespace NetzFrame.Desk.Controls2
    ''' <summary>
    ''' The browser's toolbar: the media toolbar's First, Forward, Back, Replay and Stop buttons,
    ''' and Larger, Smaller and Print, which raise events for the host to relay to the browser.
    ''' </summary>
    <Serializable()> Public Class WebBrowserControls
        Inherits MediaBrowserControls

        Public Event Larger()
        Public Event Smaller()
        Public Event Print()
        Friend WithEvents Button7 As New Button
        Friend WithEvents Button8 As New Button
        Friend WithEvents Button9 As New Button

        ''' <summary>
        ''' This constructor does not catch errors from AddButtons, so a layout failure reaches the
        ''' caller.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            AddButtons()
        End Sub

        Public Sub New(ByVal CallerAssemblyLocation As String)
            ' Unlike the parameterless constructor, a failure while adding the buttons is handed
            ' to RaiseException and construction continues.
            MyBase.New(CallerAssemblyLocation)
            Try
                AddButtons()
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        Private Sub AddButtons()
            ' The buttons sit side by side on one row, 72 pixels apart and 72 wide, so they touch.
            ' Their left edges are 368, 440 and 512, and intLeft ends at 584.
            Dim intLeft As Integer = 368
            For Each objButton As Button In New Button() {Button7, Button8, Button9}
                objButton.Cursor = Cursors.Hand
                objButton.Location = New System.Drawing.Point(intLeft, 8)
                objButton.Size = New System.Drawing.Size(72, 23)
                Me.GroupBox1.Controls.Add(objButton)
                intLeft += 72
            Next
            ' The ampersand marks each access key: Alt+L, Alt+M and Alt+P.
            Button7.Text = "&Larger"
            Button8.Text = "S&maller"
            Button9.Text = "&Print"
            ' Widening the group box to the end of the last button, plus 6 pixels, keeps all three
            ' visible: 584 + 6 gives 590.
            Me.GroupBox1.Width = intLeft + 6
        End Sub

        Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
            RaiseEvent Larger()
        End Sub

        Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
            RaiseEvent Smaller()
        End Sub

        Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
            RaiseEvent Print()
        End Sub
    End Class
End Namespace
