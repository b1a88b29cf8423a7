' Extends an editing control with Ctrl shortcuts, Escape-to-clear, a right-click menu and
' line-oriented append helpers. The AppendText overloads share one rule: they skip null or empty
' text and end each appended piece with vbCrLf, so successive calls land on separate lines.
' Strings exposes the same lines as a StringCollection copy. Each member except the constructor
' catches its own exceptions and passes them to RaiseException.
Imports System.Windows.Forms
Imports System.Collections.Specialized
Imports ValreRa.NetzFrame.Syztem
Imports System.Drawing

<Serializable()> Public Class EditRichTextBox

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub EditToolTipTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' Reads the live keyboard state through Control.ModifierKeys rather than e.Modifiers.
            ' When Ctrl is down the method returns after the shortcut switch, so Ctrl+Escape does
            ' not clear the text, and other Ctrl combinations pass through untouched.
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
                        ' Marking Paste and Undo as handled keeps the base control from also
                        ' acting on the keystroke; Ctrl+A, C and X are left unhandled.
                        e.Handled = True
                    Case Keys.Z
                        Me.Undo()
                        e.Handled = True
                End Select
                Return
            End If
            Select Case e.KeyCode
                Case Keys.Escape
                    ' Only reached without Ctrl, and it clears the whole text.
                    Me.Text = String.Empty
            End Select
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub EditToolTipTextBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Try
            Select Case e.Button
                Case MouseButtons.Right
                    ' Opens the menu 10 pixels left of and above the click, in this control's
                    ' coordinates. For example, a click at (50, 30) shows it at (40, 20).
                    Me.EditContextMenu1.Show(Me, New Point(e.X - 10, e.Y - 10))
            End Select
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With ControlLineFeedFirst set, a vbCrLf is prefixed so the text starts on a fresh line, and
    ''' a trailing break is added only if missing. For example, "abc" and "abc" &amp; vbCrLf both
    ''' append vbCrLf &amp; "abc" &amp; vbCrLf. An empty Line appends nothing, not even the leading
    ''' break.
    ''' </summary>
    Public Overloads Sub AppendText(ByVal Line As String, ByVal ControlLineFeedFirst As Boolean)
        Try
            If Line Is Nothing Then Return
            If ControlLineFeedFirst Then
                If Not (Line Is Nothing) And Not (Line = String.Empty) Then
                    If Line.EndsWith(vbCrLf) Then
                        MyBase.AppendText(vbCrLf & Line)
                    Else
                        MyBase.AppendText(vbCrLf & Line & vbCrLf)
                    End If
                End If
            Else
                If Not (Line Is Nothing) And Not (Line = String.Empty) Then
                    If Line.EndsWith(vbCrLf) Then
                        MyBase.AppendText(Line)
                    Else
                        MyBase.AppendText(Line & vbCrLf)
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A Nothing or empty Line appends nothing. VB's = treats Nothing as equal to String.Empty, so
    ''' evaluating both sides of the non-short-circuit And touches no member of a null string.
    ''' </summary>
    Public Overloads Sub AppendText(ByVal Line As String)
        Try
            If Not (Line Is Nothing) And Not (Line = String.Empty) Then
                If Line.EndsWith(vbCrLf) Then
                    MyBase.AppendText(Line)
                Else
                    MyBase.AppendText(Line & vbCrLf)
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the single-line rule to each element, so null and empty elements are skipped and
    ''' every other element becomes exactly one line.
    ''' </summary>
    Public Overloads Sub AppendText(ByVal Lines As String())
        Try
            If Lines Is Nothing Then Return
            For Each lin As String In Lines
                If Not (lin Is Nothing) And Not (lin = String.Empty) Then
                    If lin.EndsWith(vbCrLf) Then
                        MyBase.AppendText(lin)
                    Else
                        MyBase.AppendText(lin & vbCrLf)
                    End If
                End If
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With the flag set, each non-empty element gets a period before its trailing vbCrLf unless it
    ''' already ends in one, and the caller's array is rewritten in place. For example, "Done" &amp;
    ''' vbCrLf becomes "Done." &amp; vbCrLf, both in the array and in the text, while "Ok." is
    ''' appended unchanged. Without the flag it defers to the String() overload.
    ''' </summary>
    Public Overloads Sub AppendText(ByVal Lines As String(), ByVal AddPeriodToEndOfEachLine As Boolean)
        Try
            If Lines Is Nothing Then Return
            If AddPeriodToEndOfEachLine Then
                If Not (Lines Is Nothing) Then
                    For xin As Integer = 0 To Lines.GetLength(0) - 1
                        If Not (Lines(xin) Is Nothing) And Not (Lines(xin) = String.Empty) Then
                            Dim body As String = Lines(xin)
                            If body.EndsWith(vbCrLf) Then body = body.Substring(0, body.Length - 2)
                            If Not body.EndsWith(".") Then
                                ' The Substring is taken while body still has its old length. It
                                ' therefore recovers the stripped vbCrLf, or "" when there was
                                ' none, and puts it back after the period.
                                Lines(xin) = body & "." & Lines(xin).Substring(body.Length)
                                body &= "."
                            End If
                            MyBase.AppendText(body & vbCrLf)
                        End If
                    Next xin
                End If
            Else
                Me.AppendText(Lines)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Get builds a new collection from Lines on every read, so changes to the returned collection
    ''' do not reach the control. After a reported exception it returns Nothing.
    ''' </summary>
    Public Property Strings() As StringCollection
        Get
            Try
                Dim sc As New StringCollection
                For Each li As String In Me.Lines
                    sc.Add(li)
                Next
                Return sc
            Catch ex As Exception
                RaiseException(ex)
            End Try
            Return Nothing
        End Get
        Set(ByVal Value As StringCollection)
            Try
                ' Nothing leaves the text unchanged. An empty collection gives a zero-length
                ' array, which clears the text. Otherwise the last element gets a trailing vbCrLf
                ' before the array is assigned to Lines.
                If Not Value Is Nothing Then
                    Dim lineArray(Value.Count - 1) As String
                    Value.CopyTo(lineArray, 0)
                    Dim indx As Integer = lineArray.GetUpperBound(0)
                    If indx >= 0 Then
                        lineArray(indx) &= vbCrLf
                    End If
                    Me.Lines = lineArray
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Set
    End Property

    Private Sub Del_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The selection start is saved first and restored
            ' afterwards. The selection is removed without touching the clipboard. With
            ' nothing selected, nothing is removed.
            Dim Si As Integer = Me.SelectionStart
            Me.SelectedText = String.Empty
            Me.SelectionStart = Si
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' These handlers forward to the base editing methods, with the same error reporting as the
    ''' other members.
    ''' </summary>
    Private Sub Copy_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Copy()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Cut_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Cut()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Paste_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Paste()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub SelectAll_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.SelectAll()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Undo_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Undo()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Protected and Shared, so derived classes can reuse it. Exceptions go to Xception.Handler. If
    ''' that call itself throws, the second exception's message is written to the Windows event log
    ''' as an error under this class's source name.
    ''' </summary>
    Protected Shared Sub RaiseException(ByVal ex As System.Exception)
        Try
            Xception.Handler(ex)
        Catch ex2 As Exception
            System.Diagnostics.EventLog.WriteEntry("ValreRa.NetzFrame.Desk.Controls1.EditRichTextBox", ex2.Message, EventLogEntryType.Error)
        End Try
    End Sub

End Class
