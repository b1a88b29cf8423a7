Imports ValreRa.NetzFrame.Syztem

'ADD DELETE BUTTONS
<Serializable()> Public Class ADButtons
    Inherits UserControlZ

    ''' <summary>
    ''' Both events carry no data. The host decides what to add or delete when Button1 raises Add or
    ''' Button2 raises Delete.
    ''' </summary>
    Public Event Add()
    Public Event Delete()
    Friend WithEvents GroupBox1 As New GroupBox
    Friend WithEvents Button1 As New Button
    Friend WithEvents Button2 As New Button

    Public Sub New()
        MyBase.New()
        Try
            Button1.Text = "&Add"
            ' The buttons are 56 wide, so Add spans x 8 to 64 and Delete starts at 64, right where
            ' Add ends. Both fit inside the 128-wide group box.
            Button1.Location = New System.Drawing.Point(8, 20)
            Button2.Text = "&Delete"
            Button2.Location = New System.Drawing.Point(64, 20)
            For Each objButton As Button In New Button() {Button1, Button2}
                objButton.Size = New System.Drawing.Size(56, 23)
                Me.GroupBox1.Controls.Add(objButton)
            Next
            Me.GroupBox1.Size = New System.Drawing.Size(128, 52)
            Me.Controls.Add(Me.GroupBox1)
            Me.Size = New System.Drawing.Size(128, 55)
        Catch ex As Exception
            ' Layout errors are handed to RaiseException instead of thrown, so construction can
            ' finish with the control only partly built.
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent Add()
    End Sub
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        RaiseEvent Delete()
    End Sub
    ''' <summary>
    ''' Exceptions reported through the Exception event go to Xception.Handler and are not rethrown.
    ''' </summary>
    Private Sub MeException(ByVal Ex As Exception) Handles MyClass.Exception
        Xception.Handler(Ex)
    End Sub
End Class
