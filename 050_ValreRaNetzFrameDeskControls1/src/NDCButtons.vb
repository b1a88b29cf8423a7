Imports ValreRa.NetzFrame.Syztem

'NEW DELETE COPY BUTTONS
<Serializable()> Public Class NDCButtons
    Inherits UserControlZ

    ''' <summary>
    ''' The three events carry no arguments, so a host reacts to New_Click, Delete_Click and
    ''' Copy_Click without reaching the buttons themselves.
    ''' </summary>
    Public Event New_Click()
    Public Event Delete_Click()
    Public Event Copy_Click()
    Friend WithEvents Button1 As New Button
    Friend WithEvents Button2 As New Button
    Friend WithEvents Button3 As New Button

    Public Sub New()
        MyBase.New()
        Try
            Dim intLeft As Integer = 0
            ' Lays out the buttons side by side in 58-pixel steps. Their left edges are 0, 58 and
            ' 116, and each is 58 wide, so the row ends at 174, inside the 176-wide control set
            ' below.
            For Each objButton As Button In New Button() {Button1, Button2, Button3}
                objButton.Location = New System.Drawing.Point(intLeft, 0)
                objButton.Size = New System.Drawing.Size(58, 23)
                Me.Controls.Add(objButton)
                intLeft += 58
            Next
            Button1.Text = "&New"
            Button2.Text = "&Delete"
            Button3.Text = "C&opy"
            Me.Size = New System.Drawing.Size(176, 24)
        Catch ex As Exception
            ' A failure during setup goes to RaiseException instead of escaping the constructor.
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent New_Click()
    End Sub
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        RaiseEvent Delete_Click()
    End Sub
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        RaiseEvent Copy_Click()
    End Sub
    ''' <summary>
    ''' Handles this control's own Exception event by passing the exception to Xception.Handler.
    ''' </summary>
    Private Sub MeException(ByVal Ex As Exception) Handles MyClass.Exception
        Xception.Handler(Ex)
    End Sub
End Class
