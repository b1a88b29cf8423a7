Imports ValreRa.NetzFrame.Syztem

Namespace NetzFrame.Desk.Controls4
''' <summary>
''' Adds a host-driven check to the boxed combo. On the base Validating event it raises its own
''' Validating event with the combo text and a shared result wrapper. The host reports its verdict
''' through that wrapper, and the wrapper's Received handler sets whether focus is held.
''' </summary>
<Serializable()> Public Class ValidatingColorCaptionBoxedComboBox
    Inherits ColorCaptionBoxedComboBox

    Public Event Validating(ByVal Text As String, ByVal ValidationResult As Data.Com.ValidationResultMessageWrapper)
    ''' <summary>
    ''' Created once in the constructor and reused on every validation. Its Received event is what
    ''' feeds mbooCancel and the error or info message.
    ''' </summary>
    Private WithEvents mobjValidationResult As Data.Com.ValidationResultMessageWrapper

    ''' <summary>
    ''' mbooCancel carries the last Received verdict back into the validating handler.
    ''' mbooErrorRaised records that a message was already shown, so the generic one is not added on
    ''' top.
    ''' </summary>
    Private mbooCancel As Boolean, mbooErrorRaised As Boolean

    Sub New()
        MyBase.New()
        Try
            InitializeComponent()
            mobjValidationResult = New Data.Com.ValidationResultMessageWrapper
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The caption gets " (+)" when required or " (#)" when optional. The InStr check keeps
            ' the marker from being appended twice if Load runs again.
            If Caption <> "" Then
                If IsRequired Then
                    If InStr(Caption, "(+)") <= 0 Then Caption = Caption & " (+)"
                ElseIf IsOptional Then
                    If InStr(Caption, "(#)") <= 0 Then Caption = Caption & " (#)"
                Else
                    ' A control that is neither required nor optional is treated as misconfigured.
                    ' The exception is routed to RaiseException by the Catch below.
                    Throw New Exception("Box_Load condition error.")
                End If
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub ValidatingColorCaptionBoxedComboBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
        Try
            mbooErrorRaised = False
            If Not e.Cancel Then
                ' The host is expected to post its result through the wrapper during this call.
                ' mbooCancel is not reset here, so if nothing is posted it keeps the value from
                ' the previous Received.
                RaiseEvent Validating(ComboBox1.Text, mobjValidationResult)
                e.Cancel = mbooCancel
            End If
            If Not e.Cancel Then
                ' Validated is raised as a string, as an integer when the text parses as one, and
                ' as an object, so listeners of each RaiseValidated form are reached.
                RaiseValidated(ComboBox1.Text.Trim)
                If TextIsInteger Then RaiseValidated(TextAsInteger)
                RaiseValidated(CObj(ComboBox1.Text.Trim))
            Else
                ' Only added when Received has not already reported the failure, so the user sees
                ' one message.
                If Not mbooErrorRaised Then ValidationError("is not valid.")
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub ValidationError(ByVal Message As String, Optional ByVal UseCaption As Boolean = True)
        Try
            CaptionColor = Caption_Color.Red
            ' With caption "Name (+)" and message "is not valid." this raises "Name is not
            ' valid.". When UseCaption is False, as for host messages, the message is raised
            ' alone.
            RaiseValidationError(CStr(IIf(UseCaption, CaptionClean & " ", "")) & Message)
            mbooErrorRaised = True
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Strips the required or optional marker. It returns Nothing when the control is neither
    ''' required nor optional.
    ''' </summary>
    Private ReadOnly Property CaptionClean() As String
        Get
            If IsRequired Then
                Return Caption.Replace(" (+)", "")
            ElseIf IsOptional Then
                Return Caption.Replace(" (#)", "")
            End If
        End Get
    End Property

    Private Sub mobjValidationResult_Received(ByVal aValidationResult As Data.Validation.Result) Handles mobjValidationResult.Received
        Try
            ' On success the host's message is passed on as information. On failure it is shown
            ' without the caption prefix, and mbooErrorRaised is set through ValidationError.
            mbooCancel = Not aValidationResult.Succeeded
            If aValidationResult.Succeeded Then
                RaiseMessage(aValidationResult.Message)
            Else
                ValidationError(aValidationResult.Message, False)
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
        Xception.Handler(Ex)
    End Sub

End Class
End Namespace
