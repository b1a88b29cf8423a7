' Shows a price amount with a "$" prefix and checks the displayed text as money when the label
' validates. Amount keeps the raw string and writes "$" plus it into Label2. The Validating
' handler runs Check.Money on that trimmed text, cancels on failure and raises the result's
' message. Errors from the setter, the handlers and the check object go through RaiseException to
' the base Exception event, which passes them to Xception.Handler.
Imports ValreRa.NetzFrame.Data.Screen
Imports ValreRa.NetzFrame.Data.Validation
Imports System.ComponentModel

Namespace NetzFrame.Desk.Controls4

    ''' <summary>
    ''' Re-Usable Price Label Displaying Value Pricing Amount for Screen.
    ''' Can substituted with your own DLL of your choice.
    ''' </summary>
    <Serializable()> _
    Public Class PriceLabel

        ''' <summary>
        ''' WithEvents lets mobjValidationCheck_Exception receive this check object's Exception
        ''' event.
        ''' </summary>
        Private WithEvents mobjValidationCheck As ValreRa.NetzFrame.Data.Validation.Check

        Private mstrPriceAmount As String

        Public Sub New()
            MyBase.New()
            InitializeComponent()
            mobjValidationCheck = New ValreRa.NetzFrame.Data.Validation.Check
        End Sub

        Public Property Amount() As String
            Get	'Return String
                Return mstrPriceAmount
            End Get
            Set(ByVal Value As String) 'Set String
                Try
                    ' The raw value is stored without "$", so setting "12.50" reads back as
                    ' "12.50" while Label2 shows "$12.50".
                    mstrPriceAmount = Value
                    Me.Label2.Text = "$" & Value
                Catch Ex As Exception
                    RaiseException(Ex)
                End Try
            End Set
        End Property

        Private Sub Label2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Label2.Validating
            Try
                Dim objValidationGuideResult As ValreRa.NetzFrame.Data.Validation.Result
                ' The text checked includes the "$" that Amount adds.
                objValidationGuideResult = mobjValidationCheck.Money(Me.Label2.Text.Trim)
                e.Cancel = (objValidationGuideResult.Succeeded = False)
                ' The message is raised whether the check passed or failed.
                Me.RaiseMessage(objValidationGuideResult.Message)
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub

        Private Sub Me_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
            Try
                ' Focus bolds the caption; Me_Leave resets only the caption.
                SetFontStyle(GroupBox1, FontStyle.Bold)
                SetFontStyle(Label1, FontStyle.Regular)
                SetFontStyle(Label2, FontStyle.Regular)
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub

        Private Sub Me_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
            Try
                SetFontStyle(GroupBox1, FontStyle.Regular)
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub

        Private Sub mobjValidationCheck_Exception(ByVal Ex As System.Exception) Handles mobjValidationCheck.Exception
            RaiseException(Ex)
        End Sub

        Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
            ValreRa.NetzFrame.Syztem.Xception.Handler(Ex)
        End Sub
    End Class
End Namespace
