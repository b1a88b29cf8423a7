Imports ValreRa.NetzFrame.Syztem

''' <summary>
''' A text box with Add and Find buttons, which raise Add_Click or Find_Click with the trimmed
''' text. An empty text raises neither and asks for one.
''' </summary>
<Serializable()> Public Class AddFindTextbox
    Inherits StateUserControlZ

    ''' <summary>
    ''' Each event carries the trimmed text. Which one is raised depends only on the button clicked.
    ''' </summary>
    Public Event Add_Click(ByVal Text As String)
    Public Event Find_Click(ByVal Text As String)
    Friend WithEvents GroupBox1 As New GroupBox
    Friend WithEvents TextBox1 As New TextBox
    Friend WithEvents Button1 As New Button
    Friend WithEvents Button2 As New Button

    Public Sub New()
        MyBase.New()
        Try
            ' The text box spans x 8 to 160. Add sits at 168 and Find at 228, each 58 wide, so
            ' Find ends at 286, inside the 294-wide group box.
            Me.TextBox1.Location = New System.Drawing.Point(8, 24)
            Me.TextBox1.Size = New System.Drawing.Size(152, 22)
            Me.Button1.Text = "&Add"
            Me.Button1.Location = New System.Drawing.Point(168, 23)
            Me.Button2.Text = "&Find"
            Me.Button2.Location = New System.Drawing.Point(228, 23)
            Me.Button1.Size = New System.Drawing.Size(58, 23)
            Me.Button2.Size = New System.Drawing.Size(58, 23)
            ' The text box and both buttons are placed in GroupBox1, which is the only control
            ' added to this one.
            Me.GroupBox1.Controls.AddRange(New Control() {Me.TextBox1, Me.Button1, Me.Button2})
            Me.GroupBox1.Size = New System.Drawing.Size(294, 60)
            Me.Controls.Add(Me.GroupBox1)
            Me.Size = New System.Drawing.Size(296, 64)
        Catch ex As Exception
            ' Layout errors go to RaiseException, so construction can finish with the control only
            ' partly built.
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reset clears only the text and raises no event.
    ''' </summary>
    Public Sub Reset()
        Me.TextBox1.Text = ""
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The check uses the trimmed text, so a text of only spaces counts as empty. For example,
        ' "  " gives the message instead of Add_Click.
        If Me.TextBox1.Text.Trim = "" Then RaiseMessage("Type a key.") Else RaiseEvent Add_Click(Me.TextBox1.Text.Trim)
    End Sub
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Me.TextBox1.Text.Trim = "" Then RaiseMessage("Type a key.") Else RaiseEvent Find_Click(Me.TextBox1.Text.Trim)
    End Sub
End Class
