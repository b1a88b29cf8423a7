' Checks a credit-card expiry month and year that arrive as strings from the base class's
' MonthValidated and YearValidated events. When the control validates, it rejects a missing month,
' then a missing year, then a month earlier than today's in the current year. On success it raises
' Validated with a MonthYear built from both strings. Both child events must have fired before
' this control's Validating runs; otherwise a field is still Nothing and validation is cancelled.
Option Explicit On 

Imports ValreRa.NetzFrame.Syztem

Namespace NetzFrame.Desk.Controls4
    <Serializable()> Public Class CreditCardExpirationDateComboBox

        ''' <summary>
        ''' mstrMonth and mstrYear stay Nothing until the matching child event reports a value, and
        ''' Nothing is read as "not entered". No shown code clears them afterwards.
        ''' </summary>
        Private mstrMonth As String
        Private mstrYear As String
        Public Sub New()
            MyBase.New()

            Try
                'This call is required by the Component Designer.
                InitializeComponent()

                'Add any initialization after the InitializeComponent() call

            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
        End Sub
        Private Sub CreditCardExpirationDateComboBox_MonthValidated(ByVal Month As String) Handles MyBase.MonthValidated
            mstrMonth = Month
        End Sub
        Private Sub CreditCardExpirationDateComboBox_YearValidated(ByVal Year As String) Handles MyBase.YearValidated
            mstrYear = Year
        End Sub
        Private Sub CreditCardExpirationDateComboBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
            Try

                ' The month is checked first, so when both values are missing only the month error
                ' is raised and only the month text is highlighted.
                If mstrMonth Is Nothing Then
                    e.Cancel = True
                    GroupBox1.ForeColor = Color.Red
                    RaiseValidationError("Month not entered.")
                    ' The whole month text is selected so the user can type over it straight away.
                    Me.MonthComboBox1.ComboBox1.Select(0, Me.MonthComboBox1.ComboBox1.Text.Length)
                    Return

                End If

                If mstrYear Is Nothing Then
                    e.Cancel = True
                    GroupBox1.ForeColor = Color.Red
                    RaiseValidationError("Year not entered.")
                    Me.YearNowFutureComboBox1.ComboBox1.Select(0, Me.YearNowFutureComboBox1.ComboBox1.Text.Length)
                    Return
                End If


                Dim intTheYearToday As Integer
                intTheYearToday = Date.Today.Year
                ' CInt throws on a non-numeric year, and the Catch below handles that. Only a year
                ' equal to the current year leads to the month comparison; every other year goes
                ' straight to ValidatedMY.
                Select Case CInt(mstrYear)
                    Case intTheYearToday 'this year
                        Dim intTheMonthToday, intMonth As Integer
                        intTheMonthToday = Date.Today.Month

                        intMonth = CInt(mstrMonth)
                        ' For example, if today is in month 5 of the current year, "05" is
                        ' accepted with an expiry notice, "03" is cancelled as expired, and "08"
                        ' is accepted.
                        Select Case intMonth
                            Case intTheMonthToday 'this month
                                ValidatedMY(e)
                                ' This runs after ValidatedMY has already raised "OK", so this
                                ' notice is the last message raised.
                                Me.RaiseMessage("Card expires this month.")
                            Case Is < intTheMonthToday
                                e.Cancel = True

                                GroupBox1.ForeColor = Color.Red
                                RaiseValidationError("Card has expired.")
                                Me.MonthComboBox1.ComboBox1.Select(0, Me.MonthComboBox1.ComboBox1.Text.Length)

                            Case Else
                                ValidatedMY(e)
                        End Select

                    Case Else
                        ValidatedMY(e)
                End Select

            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Clears the cancel flag, turns the caption black, raises "OK", and then packs the two
        ''' stored strings unchanged into a MonthYear that is passed to RaiseValidated.
        ''' </summary>
        Private Sub ValidatedMY(ByRef e As System.ComponentModel.CancelEventArgs)
            Try
                e.Cancel = False
                GroupBox1.ForeColor = Color.Black

                Me.RaiseMessage("OK")

                Dim MonthYear As New ValreRa.NetzFrame.Data.MonthYear
                With MonthYear
                    .Month = mstrMonth
                    .Year = mstrYear
                End With

                RaiseValidated(MonthYear)

            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
        End Sub
        Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
            Xception.Handler(Ex)
        End Sub
    End Class
End Namespace
