Option Explicit On

Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Syztem

Namespace NetzFrame.Desk.Controls4

''' <summary>
''' Offers the current year and a set number of following years. Typed text is completed to the
''' first matching year, and validation rejects any text not in the list. Enter and Leave adjust
''' font styles, and the first edit after Enter clears a previous error.
''' </summary>
<Serializable()> Public Class YearNowFutureComboBox : Inherits ValidatingUserControlZ
    Public Event YearSelected(ByVal Year As String)

    ''' <summary>
    ''' Zero counts as unset, and the getter turns it into 5, so the value 0 cannot be kept.
    ''' </summary>
    Private mintHowManyFutureYears As Short
    ''' <summary>
    ''' Set on Enter so only the first text change after entering clears the message and the red
    ''' group colour.
    ''' </summary>
    Private mbooDoOnce As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Property HowManyFutureYears() As Short
        Get
            If mintHowManyFutureYears = Nothing Then mintHowManyFutureYears = 5
            Return mintHowManyFutureYears
        End Get
        Set(ByVal Value As Short)
            mintHowManyFutureYears = Value
        End Set
    End Property

    Private Sub YearNowFutureComboBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SuspendLayout()
            ' Building the list the first time also sets the text to the current year.
            ComboBox1.Items.AddRange(Years)
            ResumeLayout()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub ComboBox1_Value(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedValueChanged
        Try
            ' SelectedIndex is -1 while the text does not match a selected item, so no year is
            ' reported then.
            If ComboBox1.SelectedIndex <> -1 Then
                RaiseEvent YearSelected(ComboBox1.Text.Trim)
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub Combobox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged
        Try
            If mbooDoOnce Then
                RaiseMessage("")
                GroupBox1.ForeColor = Color.Black
                mbooDoOnce = False
            End If

            ' FindItem may set Text, which raises TextChanged again. That second pass finds the
            ' text already equal to the item and stops.
            FindItem(CType(sender, ComboBox).Text)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub FindItem(ByVal Text As String)
        Try
            Dim Item As Object
            For Each Item In ComboBox1.Items
                ' An empty search text matches the first item. Matching ignores case, and only the
                ' first match is used.
                If Item.ToString.ToLower.StartsWith(Text.ToLower) Then
                    If ComboBox1.Text <> Item.ToString Then
                        ComboBox1.Text = Item.ToString
                        ' The typed part stays unselected and the completed remainder is selected.
                        ' For example, typing "20" against a four-character item gives
                        ' SelectionStart 2 and SelectionLength 2, so further typing replaces the
                        ' completion.
                        ComboBox1.SelectionStart = Text.Length
                        ComboBox1.SelectionLength = ComboBox1.Text.Trim.Length - Text.Length
                    End If
                    Exit For
                End If
            Next
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Function Years() As String()
        Try
            Dim FutureYears As Short = HowManyFutureYears
            ' A Static local keeps one array per instance across calls. Its upper bound
            ' FutureYears gives FutureYears + 1 slots, so the default of 5 holds six years from
            ' the current one.
            Static Lastyears(FutureYears) As String
            Dim Loopw As Integer, FirstYear As Integer
            Dim LastYear As Integer, Position As Integer
            ' A filled last slot marks the list as built, so later calls return the same array
            ' without rebuilding.
            If Lastyears(FutureYears) = Nothing Then
                FirstYear = Date.Today.Year
                LastYear = FirstYear + FutureYears
                ComboBox1.Text = FirstYear.ToString
                For Loopw = FirstYear To LastYear
                    Lastyears(Position) = Loopw.ToString
                    Position += 1
                Next
            End If
            ' If an exception was caught, the function falls through and returns Nothing.
            Return Lastyears
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function

    Private Sub ComboBox1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboBox1.Validating
        Try
            Dim str As String, strarray() As String, Match As Boolean
            str = ComboBox1.Text
            strarray = Years()
            For Each item As String In strarray
                ' The comparison is exact and case-sensitive on the untrimmed text, so a year with
                ' a leading space fails.
                If str = item Then Match = True
            Next
            If Not Match Then
                e.Cancel = True
                GroupBox1.ForeColor = Color.Red
                RaiseValidationError("Year not valid.")
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub ComboBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.Validated
        Try
            ' Raised only after Validating passed, with the trimmed year text.
            RaiseValidated(ComboBox1.Text.Trim)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub Me_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.Enter
        Try
            SetFontStyle(GroupBox1, FontStyle.Bold)
            SetFontStyle(ComboBox1, FontStyle.Regular)
            ' Arms the one-time reset in the TextChanged handler.
            mbooDoOnce = True
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub Me_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.Leave
        Try
            SetFontStyle(GroupBox1, FontStyle.Regular)
            ' Clears the selection left by autocompletion so no highlighted tail remains after
            ' focus leaves.
            ComboBox1.SelectionLength = 0
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub Mybase_Exception(ByVal Ex As System.Exception) Handles MyBase.Exception
        Xception.Handler(Ex)
    End Sub
End Class
End Namespace
