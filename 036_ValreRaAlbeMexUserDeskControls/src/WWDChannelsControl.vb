' Shows two port boxes, one for the HTTP channel and one for the HTTPS channel, plus two radio
' buttons that choose the channel in use and a test button. User changes go out to the host as
' events instead of being acted on here. The host fills the control with Set_State and reports
' test outcomes back through SetGUI, which rewrites the button caption, the radio choice and the
' box tooltips. Typing 0 in a box marks that channel off, while -1 or a double-click puts back the
' default port. Each handler passes failures to RaiseException and user hints to RaiseMessage,
' both from the base class.
Option Explicit On 

Imports ValreRa.System.Exception
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.AlbeMex.User.Client

Public Class WWDChannelsControl : Inherits ValreRa.NetzFrame.Desk.Controls0.StateUserControlZ

    ''' <summary>
    ''' Raised only after the box passes Validating, so the port lies between 0 and 32767.
    ''' </summary>
    Public Event HTTPChannelPortChanged(ByVal Port As Short)
    Public Event HTTPSChannelPortChanged(ByVal Port As Short)
    Public Event TestWWD()
    ''' <summary>
    ''' Raised from CheckRadioButtons whenever a radio button's Checked state changes and one of
    ''' them ends up checked.
    ''' </summary>
    Public Event UseChannel(ByVal ProtocolType As ProtocolType)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The radio button is selected before the boxes are filled, and each text assignment then runs
    ''' the TextChanged handlers: 0 switches that channel's GUI to off and -1 is replaced by the
    ''' default port. An unrecognised protocol string leaves both radio buttons unchecked.
    ''' </summary>
    Public Sub Set_State(ByVal HTTPport As Integer, ByVal HTTPSPort As Integer, ByVal ProtocolType As String)
        Try
            SelectProtocol(GetProtocolType(ProtocolType))
            TextBox1.Text = HTTPport.ToString
            TextBox2.Text = HTTPSPort.ToString
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Matching is exact and case-sensitive, so "http" or an empty string yields ProtocolType.Null.
    ''' </summary>
    Private Function GetProtocolType(ByVal Input As String) As ProtocolType
        Try
            Select Case Input
                Case "HTTP"
                    Return ProtocolType.HTTP
                Case "HTTPS"
                    Return ProtocolType.HTTPS
                Case Else
                    Return ProtocolType.Null
            End Select
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function
    ''' <summary>
    ''' OFF and Failed outcomes check the other channel's radio button, so a channel that is off or
    ''' failing is not left selected; the OFF cases also write 0 into that channel's box.
    ''' </summary>
    Public Sub SetGUI(ByVal GUISet As GUISet)
        Try
            Select Case GUISet
                '<HTTP>      
                Case GUISet.HTTP_OK
                    RadioButton1.Checked = True
                    Button1.Text = "&Succeeded"

                    ToolTip1.SetToolTip(TextBox1, "On")

                Case GUISet.HTTP_OFF
                    RadioButton2.Checked = True
                    Button1.Text = "&Off"
                    ' If the text actually changes, this assignment re-enters
                    ' TextBox1_TextChanged, which matches "0" and runs this case once more.
                    TextBox1.Text = "0"

                    ToolTip1.SetToolTip(TextBox1, "Off")

                Case GUISet.HTTP_Failed
                    RadioButton2.Checked = True
                    Button1.Text = "&Failed"

                    ToolTip1.SetToolTip(TextBox1, "")


                    '<HTTPS>
                Case GUISet.HTTPS_OK

                    RadioButton2.Checked = True
                    Button1.Text = "&Succeeded"

                    ToolTip1.SetToolTip(TextBox2, "On")

                Case GUISet.HTTPS_OFF
                    RadioButton1.Checked = True
                    Button1.Text = "&Off"
                    TextBox2.Text = "0"

                    ToolTip1.SetToolTip(TextBox2, "Off")

                Case GUISet.HTTPS_Failed
                    RadioButton1.Checked = True
                    Button1.Text = "&Failed"

                    ToolTip1.SetToolTip(TextBox2, "")


                ' Resets only the caption; the radio buttons, box text and tooltips keep their
                ' previous state.
                Case GUISet.Null


                    Button1.Text = "&Test"

            End Select
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' In the Else branch both buttons are cleared, and CheckRadioButtons then raises no UseChannel
    ''' because neither is checked.
    ''' </summary>
    Private Sub SelectProtocol(ByVal aProtocolType As ProtocolType)
        Try
            Select Case aProtocolType
                Case ProtocolType.HTTP
                    RadioButton1.Checked = True

                Case ProtocolType.HTTPS
                    RadioButton2.Checked = True

                Case Else
                    RadioButton1.Checked = False
                    RadioButton2.Checked = False

            End Select

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    '<Start> RadioButtons
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        Try
            ' Clears any pending hint; the RadioButton2 handler does not do this.
            RaiseMessage("")

            CheckRadioButtons()

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' RadioButton1 wins if both are checked, and nothing is raised when neither is. Because
    ''' checking one button can also change the other, a single click may raise UseChannel from both
    ''' handlers.
    ''' </summary>
    Private Sub CheckRadioButtons()
        Try
            If RadioButton1.Checked = True Then
                RaiseEvent UseChannel(ProtocolType.HTTP)

            ElseIf RadioButton2.Checked = True Then
                RaiseEvent UseChannel(ProtocolType.HTTPS)

            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        Try
            CheckRadioButtons()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    '</END> RadioButtons

    '<Start> Button1
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' Only the box of the selected channel is checked; the other box may stay empty.
            If CheckForBlanks() Then 'Check for blank entries
                RaiseEvent TestWWD()
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '</END> Button1


    '<Start> HTTP TextBox
    Private Function CheckForBlanks() As Boolean
        Try
            ' Any state other than RadioButton1 checked, including neither button checked, falls
            ' through to the HTTPS box. Only an exactly empty string counts as blank, so spaces
            ' pass here.
            If RadioButton1.Checked = True Then
                If TextBox1.Text = "" Then
                    RaiseMessage("HTTP port is blank.")
                    Return False
                Else
                    Return True
                End If

            Else

                If TextBox2.Text = "" Then
                    RaiseMessage("HTTPS port is blank.")
                    Return False
                Else
                    Return True
                End If

            End If

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Try
            Dim text As String = DirectCast(sender, TextBox).Text.Trim
            ' -1 asks for the default port 80; the assignment fires this handler again, where "80"
            ' matches neither case.
            If text = "-1" Then
                TextBox1.Text = "80"
            ElseIf text = "0" Then
                SetGUI(GUISet.HTTP_OFF)
            End If

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' CShort throws on empty text, non-numeric text and values above 32767, and all of these land
    ''' in the inner Catch. Any of them, or a negative value, sets e.Cancel, which keeps focus in
    ''' the box and suppresses Validated. Decimal text is rounded rather than refused, so "80.6"
    ''' passes as 81.
    ''' </summary>
    Private Sub TextBox1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox1.Validating
        Try

            Dim text As String = DirectCast(sender, TextBox).Text.Trim

            Try
                Dim test As Short = CShort(text)
                If test < 0 Then
                    e.Cancel = True
                    RaiseMessage("Port cannot be negative.")
                End If
            Catch
                e.Cancel = True
                RaiseMessage("Must be numeric value.")

            End Try

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Try

            ' Runs only after Validating leaves e.Cancel false, so this conversion accepts the
            ' same text that was checked there.
            Dim text As Short = CShort(DirectCast(sender, TextBox).Text.Trim)

            RaiseEvent HTTPChannelPortChanged(text)

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    '</END> HTTP TextBox

    '<Start> HTTPS TextBox
    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        Try
            Dim text As String = DirectCast(sender, TextBox).Text.Trim
            ' Same rule as the HTTP box, with 443 as the default port.
            If text = "-1" Then
                TextBox2.Text = "443"
            ElseIf text = "0" Then
                SetGUI(GUISet.HTTPS_OFF)
            End If

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same checks as TextBox1_Validating, applied to the HTTPS box.
    ''' </summary>
    Private Sub TextBox2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox2.Validating
        Try

            Dim text As String = DirectCast(sender, TextBox).Text.Trim

            Try
                Dim test As Short = CShort(text)
                If test < 0 Then
                    e.Cancel = True
                    RaiseMessage("Port cannot be negative.")
                End If
            Catch
                e.Cancel = True
                RaiseMessage("Must be numeric value.")

            End Try

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Try

            Dim text As Short = CShort(DirectCast(sender, TextBox).Text.Trim)

            ' Carries the same 0 to 32767 range as the HTTP port event.
            RaiseEvent HTTPSChannelPortChanged(text)

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub
    '</END> HTTPS TextBox

    '<Start> Both TextBoxs
    Private Sub TextBox_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.MouseEnter, TextBox2.MouseEnter
        Try
            MouseMessage(DirectCast(sender, TextBox).Text.Trim)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub TextBox_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.MouseLeave, TextBox2.MouseLeave
        Try
            MouseMessage("")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The argument is the box content: 0 (an off channel) gets a hint on turning it on, any other
    ''' non-empty value a hint on turning it off, and an empty string clears the hint.
    ''' </summary>
    Private Sub MouseMessage(ByVal Text As String)
        Try
            If Text = "" Then
                RaiseMessage("")
            ElseIf Text = "0" Then
                RaiseMessage("Input channel port number or double-click to turn on channel.")
            Else
                RaiseMessage("Input 0 to turn off channel.")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the default port, which passes through TextBox1_TextChanged, but
    ''' HTTPChannelPortChanged is not raised until the box is validated.
    ''' </summary>
    Private Sub TextBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.DoubleClick
        Try
            TextBox1.Text = "80"
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub TextBox2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.DoubleClick
        Try
            ' Like the HTTP box, the port event for 443 waits until the box is validated.
            TextBox2.Text = "443"
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub TextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Enter, TextBox2.Enter
        Try
            ' Entering either box discards the caption from the last test, so the button reads
            ' Test again.
            SetGUI(GUISet.Null)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    '</END> Both TextBoxs


End Class
