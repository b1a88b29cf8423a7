' Adds keyboard shortcuts, Escape-to-clear and a right-click edit menu to a text box. The
' constructor creates the EditContextMenu before InitializeComponent and afterwards attaches its
' six click events to handlers. Those handlers call the base Copy, Cut, Paste, SelectAll and Undo,
' or remove the selection. Errors from each handler go to the shared
' ToolTipTextBox.RaiseException.
Imports System.Drawing
Imports System.Windows.Forms

<Serializable()> Public Class EditToolTipTextBox

    Sub New()
        MyBase.New()
        Me.EditContextMenu1 = New EditContextMenu
        InitializeComponent()
        AddHandler Me.EditContextMenu1.Copy_Click, AddressOf Copy_Click_
        AddHandler Me.EditContextMenu1.Cut_Click, AddressOf Cut_Click_
        AddHandler Me.EditContextMenu1.Paste_Click, AddressOf Paste_Click_
        AddHandler Me.EditContextMenu1.Delete_Click, AddressOf Del_Click_
        AddHandler Me.EditContextMenu1.SelectAll_Click, AddressOf SelectAll_Click_
        AddHandler Me.EditContextMenu1.Undo_Click, AddressOf Undo_Click_

    End Sub

    Private Sub EditToolTipTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' Uses the same Ctrl and Escape scheme as EditRichTextBox. Here SuppressKeyPress is
            ' used for Paste and Undo, which also marks the key as handled and keeps its KeyPress
            ' from reaching the control.
            If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                Select Case e.KeyCode
                    Case Keys.A
                        Me.SelectAll()
                    Case Keys.C
                        Me.Copy()
                    Case Keys.X
                        Me.Cut()
                    Case Keys.V
                        Me.Paste()
                        e.SuppressKeyPress = True
                    Case Keys.Z
                        Me.Undo()
                        e.SuppressKeyPress = True
                End Select
                Return
            End If
            Select Case e.KeyCode
                Case Keys.Escape
                    Me.Text = ""
            End Select
        Catch ex As Exception
            ToolTipTextBox.RaiseException(ex)
        End Try
    End Sub

    Private Sub EditToolTipTextBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Try
            Select Case e.Button
                Case MouseButtons.Right
                    ' Shows the menu exactly at the click point, in this control's coordinates,
                    ' without the offset that EditRichTextBox applies.
                    Me.EditContextMenu1.Show(Me, New Point(e.X, e.Y))
            End Select

        Catch ex As Exception
            ToolTipTextBox.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selection by rebuilding Text with String.Remove, leaving the clipboard alone.
    ''' With nothing selected the length is 0 and the text is reassigned unchanged. Assigning Text
    ''' resets the caret, so the saved SelectionStart is restored afterwards. For example, deleting
    ''' "lo" from "hello" at 3 leaves "hel" with the caret at 3.
    ''' </summary>
    Private Sub Del_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim Si As Integer = Me.SelectionStart
            Dim NewText As String = Me.Text.Remove(Me.SelectionStart, Me.SelectedText.Length)
            Me.Text = NewText
            Me.SelectionStart = Si
        Catch ex As Exception
            ToolTipTextBox.RaiseException(ex)
        End Try
    End Sub

    Private Sub Copy_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Copy()
        Catch ex As Exception
            ToolTipTextBox.RaiseException(ex)
        End Try
    End Sub

    Private Sub Cut_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Cut()
        Catch ex As Exception
            ToolTipTextBox.RaiseException(ex)
        End Try
    End Sub

    Private Sub Paste_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Paste()
        Catch ex As Exception
            ToolTipTextBox.RaiseException(ex)
        End Try
    End Sub

    Private Sub SelectAll_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.SelectAll()
        Catch ex As Exception
            ToolTipTextBox.RaiseException(ex)
        End Try
    End Sub

    Private Sub Undo_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Undo()
        Catch ex As Exception
            ToolTipTextBox.RaiseException(ex)
        End Try
    End Sub


End Class
