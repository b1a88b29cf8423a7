''' <summary>
''' A combo box that completes the typed text with the first item that starts with it, and
''' selects the completed part so the next keystroke replaces it.
''' </summary>
<Serializable()> Public Class AutoTextComboBox
    Inherits System.Windows.Forms.ComboBox

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        Try
            MyBase.OnKeyUp(e)
            ' Deleting and moving keys leave the text as the user made it.
            If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Or (e.KeyCode >= Keys.PageUp And e.KeyCode <= Keys.Down) Then Exit Sub
            Dim strTyped As String = Me.Text.Substring(0, Me.SelectionStart)
            If strTyped = "" Then Exit Sub
            Dim intFound As Integer = Me.FindString(strTyped)
            If intFound < 0 Then Exit Sub
            Me.Text = Me.Items(intFound).ToString
            Me.SelectionStart = strTyped.Length
            Me.SelectionLength = Me.Text.Length - strTyped.Length
        Catch ex As Exception
            ValreRa.NetzFrame.Syztem.Xception.Handler(ex)
        End Try
    End Sub
End Class
