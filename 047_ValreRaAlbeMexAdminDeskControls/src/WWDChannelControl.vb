' A Windows Forms control with one panel for an HTTP channel (GroupBox1, TextBox1, Button1) and
' one for an HTTPS channel (GroupBox2, TextBox2, Button2), each holding a port and an open/close
' button. The host drives the look through SetGUI, which sets each group's enabled state, button
' caption, tooltips and the button's Tag. The Tag stores the channel state: True means open, False
' means closed and Nothing means unknown. A button click reads that Tag and raises either the
' matching Open event with the port parsed from the text box, or the Close event. Text changes and
' double clicks fill in default ports, and caught errors go to RaiseException.
Imports System.Windows.Forms
Imports ValreRa.NetzFrame.Desk.Controls0
Imports System.ComponentModel
Imports ValreRa.AlbeMex.Connections
Public NotInheritable Class WWDChannelControl

    ''' <summary>
    ''' The open events carry the port typed in the matching text box, converted with CShort; the
    ''' close events carry no data.
    ''' </summary>
    Public Event OpenHTTPSChannel(ByVal Port As Short)
    Public Event OpenHTTPChannel(ByVal Port As Short)
    Public Event CloseHTTPSChannel()
    Public Event CloseHTTPChannel()

    ''' <summary>
    ''' Text shown through RaiseMessage when the mouse enters TextBox1. Only the HTTPChannel case of
    ''' SetGUI sets it, so it stays Nothing until that case has run.
    ''' </summary>
    Private mstrMouseMessage As String

#Region " New "

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Each case changes only one channel's controls, except NotConnected and Reset, which affect
    ''' both. Open is read only by the HTTPChannel and HTTPSChannel cases. A button captioned Close
    ''' has Tag True, Open has False, and "?" has Nothing.
    ''' </summary>
    Public Sub SetGUI(ByVal GUISetType As GUISetType, Optional ByVal Open As Boolean = False)
        Try
            Select Case GUISetType
                ' Only captions and tags are cleared; group enabled state and port text are left
                ' as they were.
                Case Desk.Controls.GUISetType.NotConnected
                    Button1.Text = "?"
                    Button1.Tag = Nothing
                    Button2.Text = "?"
                    Button2.Tag = Nothing
                Case Desk.Controls.GUISetType.HTTPChannel
                    GroupBox1.Enabled = True
                    If Open Then
                        ' The port is locked while the channel is open, so the shown port stays
                        ' the one that was opened.
                        TextBox1.ReadOnly = True
                        Button1.Text = "C&lose"
                        Button1.Tag = True
                        mstrMouseMessage = "HTTP port set when opened."
                        ToolTip1.SetToolTip(TextBox1, "Read only.")
                    Else
                        TextBox1.ReadOnly = False
                        Button1.Text = "O&pen"
                        Button1.Tag = False
                        mstrMouseMessage = "Configure HTTP port."
                        ToolTip1.SetToolTip(TextBox1, "Input port number.")
                    End If
                Case Desk.Controls.GUISetType.HTTPSChannel
                    GroupBox2.Enabled = True
                    ' Only the tooltip changes here; TextBox2.ReadOnly is not set in this case.
                    ToolTip1.SetToolTip(TextBox2, "Read only.")
                    If Open Then
                        Button2.Text = "C&lose"
                        Button2.Tag = True
                        ToolTip1.SetToolTip(Button2, "Will reset IIS.")
                    Else
                        Button2.Text = "O&pen"
                        Button2.Tag = False
                        ToolTip1.SetToolTip(Button2, "Enable AlbeMex SSL server.")
                    End If
                ' The ON cases enable the group and change a tooltip, but leave the button caption
                ' and Tag as they were.
                Case Desk.Controls.GUISetType.HTTPChannelON
                    GroupBox1.Enabled = True
                    ToolTip1.SetToolTip(TextBox1, "Input port number.")
                Case Desk.Controls.GUISetType.HTTPSChannelON
                    GroupBox2.Enabled = True
                    ToolTip1.SetToolTip(TextBox2, "Input port number or to turn off channel input 0.")
                Case Desk.Controls.GUISetType.HTTPChannelOFF
                    GroupBox1.Enabled = False
                    Button1.Text = "?"
                    Button1.Tag = Nothing
                    ' Writing "0" fires TextBox1_TextChanged, which keeps it, since Defaultt
                    ' replaces only "-1".
                    TextBox1.Text = "0"
                    ToolTip1.SetToolTip(TextBox1, "Double click or set port number.")
                Case Desk.Controls.GUISetType.HTTPSChannelOFF
                    GroupBox2.Enabled = False
                    Button2.Text = "?"
                    Button2.Tag = Nothing
                    TextBox2.Text = "0"
                    ToolTip1.SetToolTip(TextBox2, "Double click or set port number.")
                Case Desk.Controls.GUISetType.HTTPChannelNotConfigured
                    GroupBox1.Enabled = False
                    Button1.Text = "?"
                    Button1.Tag = Nothing
                    ToolTip1.SetToolTip(TextBox1, "Configure in options settings.")
                Case Desk.Controls.GUISetType.HTTPSChannelNotConfigured
                    GroupBox2.Enabled = False
                    Button2.Text = "?"
                    Button2.Tag = Nothing
                    ToolTip1.SetToolTip(TextBox2, "Configure in options settings.")
                ' Only the tooltip changes; the group's enabled state and the button keep their
                ' current values.
                Case Desk.Controls.GUISetType.HTTPSChannelFailed
                    ToolTip1.SetToolTip(TextBox2, "See administrator.")
                Case Desk.Controls.GUISetType.Reset
                    ' Runs both OFF cases in turn: both groups are disabled, both buttons show "?"
                    ' with Tag Nothing, and both ports become "0".
                    SetGUI(Desk.Controls.GUISetType.HTTPChannelOFF)
                    SetGUI(Desk.Controls.GUISetType.HTTPSChannelOFF)
            End Select
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Public Sub Reset()
        Try
            SetGUI(Desk.Controls.GUISetType.Reset)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' A Nothing Tag is rebuilt from the caption first. A "?" caption gives True, so the
            ' click raises CloseHTTPChannel.
            If Button1.Tag Is Nothing Then RecButton(1)
            If Not CBool(Button1.Tag) Then
                ' CShort of the trimmed text: "8080" gives 8080, while "70000" or "abc" throws.
                ' The exception is caught below and no event is raised.
                RaiseEvent OpenHTTPChannel(CShort(TextBox1.Text.Trim))
            Else
                RaiseEvent CloseHTTPChannel()
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            If Button2.Tag Is Nothing Then RecButton(2)
            If Not CBool(Button2.Tag) Then
                RaiseEvent OpenHTTPSChannel(CShort(TextBox2.Text.Trim))
            Else
                RaiseEvent CloseHTTPSChannel()
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets a button's Tag from its caption, lowercased and searched for "open": a match gives
    ''' False, and any other caption, such as "?", gives True.
    ''' </summary>
    Private Sub RecButton(ByVal Index As Short)
        Try
            If Index = 1 Then
                If InStr(Button1.Text.ToLower, "open") > 0 Then
                    Button1.Tag = False
                Else
                    Button1.Tag = True
                End If


            ElseIf Index = 2 Then
                If InStr(Button2.Text.ToLower, "open") > 0 Then
                    Button2.Tag = False
                Else
                    Button2.Tag = True
                End If
            Else
                ' The local Catch catches this at once and passes it to RaiseException.
                Throw New Exception("RecButton Index error.")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The text is parsed on each read. If the conversion throws, the error goes to RaiseException
    ''' and control reaches the end of Get, so the property returns 0.
    ''' </summary>
    Public Property HTTPChannelPort() As Short
        Get
            Try
                Return CShort(TextBox1.Text.Trim)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
        Set(ByVal value As Short)
            Try
                ' Setting -1 writes "-1", and the TextChanged handler turns it into "80". That
                ' fires TextChanged again with "80", which is kept.
                TextBox1.Text = value.ToString
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Set
    End Property

    Public Property HTTPSChannelPort() As Short
        Get
            Try
                Return CShort(TextBox2.Text.Trim)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
        Set(ByVal value As Short)
            Try
                ' As with the HTTP port, a value of -1 ends up as "443" through
                ' TextBox2_TextChanged.
                TextBox2.Text = value.ToString
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Set
    End Property

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Try
            ' Only text that is exactly "-1" is replaced; the text is not trimmed, so " -1" stays
            ' as typed.
            TextBox1.Text = Defaultt(CType(sender, TextBox).Text, "80")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both text boxes. CShort is used only to test the text, and its result is unused. On
    ''' failure a message is sent through RaiseMessage, and e.Cancel is left unset, so focus still
    ''' moves on.
    ''' </summary>
    Private Sub Numeric_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TextBox1.Validating, TextBox2.Validating
        Try
            Try
                Dim lInt As Short = CShort(CType(sender, TextBox).Text.Trim)

            Catch
                RaiseMessage("Must be numeric value.")
            End Try
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        Try
            TextBox2.Text = Defaultt(CType(sender, TextBox).Text, "443")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps "-1" to Output, or to "" when Output is Nothing, and returns any other input unchanged.
    ''' For example, ("-1", "443") gives "443" and ("25", "443") gives "25".
    ''' </summary>
    Private Function Defaultt(ByVal Input As String, Optional ByVal Output As String = Nothing) As String
        Try
            If Input = "-1" Then
                If Not Output Is Nothing Then
                    Return Output
                Else
                    Return ""
                End If
            Else
                Return Input
            End If

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Sub TextBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Enter
        ' Selects the whole port on focus, so typing replaces it instead of appending to it.
        TextBox1.SelectAll()
    End Sub

    Private Sub TextBox2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Enter
        TextBox2.SelectAll()
    End Sub

    Private Sub TextBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.MouseEnter
        ' The message depends on the last HTTPChannel call to SetGUI: "HTTP port set when opened."
        ' when open, or "Configure HTTP port." when closed.
        RaiseMessage(mstrMouseMessage)
    End Sub

    Private Sub TextBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.MouseLeave
        RaiseMessage("")
    End Sub

    Private Sub TextBox2_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.MouseEnter
        ' Unlike TextBox1, the HTTPS box always shows the same hover message.
        RaiseMessage("Set in options settings.")
    End Sub

    Private Sub TextBox2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.MouseLeave
        RaiseMessage("")
    End Sub

    Private Sub TextBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.DoubleClick
        Try
            ' Double click fills in the HTTP default of 80, which passes through TextChanged
            ' unchanged.
            TextBox1.Text = "80"
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub TextBox2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.DoubleClick
        Try
            ' Double click fills in the HTTPS default of 443, the same value TextBox2_TextChanged
            ' uses for "-1".
            TextBox2.Text = "443"
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

End Class
