' Provides a month picker in which each piece of typed text is autocompleted against ComboBox1's
' items. SetGUI turns a two-digit month code into its English name: it shows the name as a tooltip
' and raises MonthSelected with the code and MonthSelectedEnglish with the name. SetGUI runs when
' the selected value changes and again on Validating, where any text that is not a month cancels
' validation. mbooCancel carries SetGUI's verdict to Validating. mbooDoOnce lets the first
' keystroke after focus clear the previous error message and the red caption.
Option Explicit On 

Imports ValreRa.NetzFrame.Syztem

Namespace NetzFrame.Desk.Controls4
    <Serializable()> Public Class MonthComboBox

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        ''' <summary>
        ''' Returns Month in numbers, 01-12.
        ''' </summary>
        Public Event MonthSelected(ByVal Month As String)
        ''' <summary>
        ''' MonthSelectedEnglish is raised right after MonthSelected and carries the English month
        ''' name, for example "March" for "03".
        ''' </summary>
        Public Event MonthSelectedEnglish(ByVal Month As String)
        ''' <summary>
        ''' mbooCancel is set by SetGUI and read by Validating; it is True only when the last text
        ''' checked was not a month.
        ''' </summary>
        Dim mbooCancel As Boolean
        ''' <summary>
        ''' mbooDoOnce is set on Enter and cleared by the first TextChanged, so the message and
        ''' caption color are reset once per focus.
        ''' </summary>
        Dim mbooDoOnce As Boolean
        Private Sub ComboBox1_Value(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedValueChanged
            Try
                ' When SelectedIndex is -1, the text does not match a list item, so no event is
                ' raised here and the check is left to Validating.
                If ComboBox1.SelectedIndex <> -1 Then
                    Dim strm As String
                    strm = ComboBox1.Text.Trim
                    SetGUI(strm)
                End If
            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
        End Sub
        Private Sub Combobox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged
            Try
                If mbooDoOnce Then
                    Me.RaiseMessage("")
                    GroupBox1.ForeColor = Color.Black
                    mbooDoOnce = False
                End If
                Dim strMonth As String
                ' The sender is ComboBox1, the only control this handler is attached to.
                strMonth = CType(CType(sender, ComboBox).Text, String)
                FindItem(strMonth)
            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
        End Sub
        Private Sub FindItem(ByVal Text As String)
            Try
                ' The first item that starts with the typed text, ignoring case, replaces the
                ' text. The completed tail is then selected so that further typing overwrites it.
                ' For example, typing "1" against an item "10" sets the text to "10" with
                ' SelectionStart 1 and SelectionLength 1.
                For Each item As Object In ComboBox1.Items
                    If item.ToString.ToLower.StartsWith(Text.ToLower) AndAlso
                       ComboBox1.Text <> item.ToString Then
                        ComboBox1.Text = item.ToString
                        ComboBox1.SelectionStart = Text.Length
                        ComboBox1.SelectionLength = ComboBox1.Text.Trim.Length - Text.Length
                        Exit For
                    End If
                Next item
            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
        End Sub
        Private Sub SetGUI(ByVal Month As String)
            Try
                ' The flag is cleared first, so only the Case Else branch leaves it True.
                mbooCancel = False

                Select Case Month
                    Case "01"
                        ToolTip1.SetToolTip(Me.ComboBox1, "January")


                        RaiseEvent MonthSelected(Month)
                        RaiseEvent MonthSelectedEnglish("January")

                    Case "02"
                        ToolTip1.SetToolTip(Me.ComboBox1, "February")

                        RaiseEvent MonthSelected(Month)
                        RaiseEvent MonthSelectedEnglish("February")

                    Case "03"
                        ToolTip1.SetToolTip(Me.ComboBox1, "March")

                        RaiseEvent MonthSelected(Month)
                        RaiseEvent MonthSelectedEnglish("March")

                    Case "04"
                        ToolTip1.SetToolTip(Me.ComboBox1, "April")

                        RaiseEvent MonthSelected(Month)
                        RaiseEvent MonthSelectedEnglish("April")

                    Case "05"
                        ToolTip1.SetToolTip(Me.ComboBox1, "May")

                        RaiseEvent MonthSelected(Month)
                        RaiseEvent MonthSelectedEnglish("May")

                    Case "06"
                        ToolTip1.SetToolTip(Me.ComboBox1, "June")

                        RaiseEvent MonthSelected(Month)
                        RaiseEvent MonthSelectedEnglish("June")

                    Case "07"
                        ToolTip1.SetToolTip(Me.ComboBox1, "July")

                        RaiseEvent MonthSelected(Month)
                        RaiseEvent MonthSelectedEnglish("July")

                    Case "08"
                        ToolTip1.SetToolTip(Me.ComboBox1, "August")

                        RaiseEvent MonthSelected(Month)
                        RaiseEvent MonthSelectedEnglish("August")

                    Case "09"
                        ToolTip1.SetToolTip(Me.ComboBox1, "September")

                        RaiseEvent MonthSelected(Month)
                        RaiseEvent MonthSelectedEnglish("September")

                    Case "10"
                        ToolTip1.SetToolTip(Me.ComboBox1, "October")

                        RaiseEvent MonthSelected(Month)
                        RaiseEvent MonthSelectedEnglish("October")

                    Case "11"
                        ToolTip1.SetToolTip(Me.ComboBox1, "November")

                        RaiseEvent MonthSelected(Month)
                        RaiseEvent MonthSelectedEnglish("November")

                    Case "12"
                        ToolTip1.SetToolTip(Me.ComboBox1, "December")

                        RaiseEvent MonthSelected(Month)
                        RaiseEvent MonthSelectedEnglish("December")

                    ' A single digit is padded with a leading zero in the combo's own text, and
                    ' SetGUI then runs again on the result. For example, "7" becomes "07", which
                    ' gives the tooltip July. Writing Text also triggers TextChanged and FindItem.
                    Case "1", "2", "3", "4", "5", "6", "7", "8", "9"
                        Me.ComboBox1.Text = "0" & Me.ComboBox1.Text.Trim
                        SetGUI(Me.ComboBox1.Text.Trim)


                    ' Anything else, for example "13" or "Jan", clears the tooltip and marks the
                    ' month as invalid.
                    Case Else
                        ToolTip1.SetToolTip(Me.ComboBox1, vbNullString)

                        mbooCancel = True

                End Select
            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
        End Sub
        Private Sub MonthComboBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
            Try
                ' SetGUI is run again on the current text so the verdict matches what is shown now
                ' and does not depend on an earlier selection; this also raises the month events
                ' again.
                SetGUI(Me.ComboBox1.Text.Trim)
                e.Cancel = mbooCancel
                If e.Cancel Then
                    RaiseValidationError("Month not valid.")
                    Me.GroupBox1.ForeColor = Color.Red
                End If
            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
        End Sub
        Private Sub MonthComboBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Validated
            Try
                ' Validated follows only when Validating was not cancelled, so this text is a
                ' month that SetGUI accepted, for example "07" after padding.
                RaiseValidated(Me.ComboBox1.Text.Trim)
            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
        End Sub


        Private Sub Me_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.Enter
            Try
                ' While the combo box has focus, the group caption is bold and the entry text
                ' stays regular.
                SetFontStyle(Me.GroupBox1, FontStyle.Bold)
                SetFontStyle(Me.ComboBox1, FontStyle.Regular)
                mbooDoOnce = True
            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
        End Sub

        Private Sub Me_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.Leave
            Try
                SetFontStyle(Me.GroupBox1, FontStyle.Regular)

                ' Clearing the selection on leave removes any autocomplete highlight that is still
                ' shown.
                Me.ComboBox1.SelectionLength = 0
            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Exceptions from the base Exception event are passed to Xception.Handler.
        ''' </summary>
        Private Sub Mybase_Exception(ByVal Ex As System.Exception) Handles MyBase.Exception
            Xception.Handler(Ex)
        End Sub
    End Class
End Namespace
