Imports ValreRa.NetzFrame.Syztem

Namespace NetzFrame.Desk.Controls4
''' <summary>
''' Validates the boxed textbox in a fixed order on the base Validating event. It checks the
''' required rule, then at most one character-class rule, then an optional dynamic expression, then
''' the host's own Validating handler. Only when every step passes is Validated raised. Each failure
''' shows one message and cancels, which keeps focus in the box.
''' </summary>
<Serializable()> Public Class ValidatingColorCaptionBoxedTextbox
    Inherits ColorCaptionBoxedTextbox

    Public Event Validating(ByVal Text As String, ByVal ValidationResult As Data.Com.ValidationResultMessageWrapper)

    ''' <summary>
    ''' The expression is appended to the trimmed text and evaluated as code. For example, text "25"
    ''' with expression "&gt; 10" evaluates "25 &gt; 10".
    ''' </summary>
    Private mstrValidatingExpression As String, mbooCancel As Boolean
    Private mbooTextIsAllLettersAndNumbers As Boolean
    Private mbooTextIsAllLetters As Boolean
    Private mbooTextIsAllNumbers As Boolean
    Private WithEvents mobjValidationResult As Data.Com.ValidationResultMessageWrapper
    Private WithEvents mobjStringZ As Data.StringZ
    ''' <summary>
    ''' Created only when a non-empty expression is set. Validation uses it only while the
    ''' expression is non-empty.
    ''' </summary>
    Private mobjDynaCode As Code.Compiler.DynaCode
    Private mbooErrorRaised As Boolean

    Sub New()
        MyBase.New()
        Try
            InitializeComponent()
            mobjValidationResult = New Data.Com.ValidationResultMessageWrapper
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub Box_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Caption = "" Then Exit Sub
            If IsRequired Then
                If InStr(Caption, "(+)") <= 0 Then Caption = Caption & " (+)"
            ElseIf IsOptional Then
                If InStr(Caption, "(#)") <= 0 Then Caption = Caption & " (#)"
            Else
                Throw New Exception("Box_Load condition error.")
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' The three character-class flags are independent. Validating tests only the first one set, in
    ''' the order letters-and-numbers, letters, numbers.
    ''' </summary>
    Public Property TextIsAllLetersAndNumbers() As Boolean
        Get
            Return mbooTextIsAllLettersAndNumbers
        End Get
        Set(ByVal Value As Boolean)
            mbooTextIsAllLettersAndNumbers = Value
        End Set
    End Property
    Public Property TextIsAllLetters() As Boolean
        Get
            Return mbooTextIsAllLetters
        End Get
        Set(ByVal Value As Boolean)
            mbooTextIsAllLetters = Value
        End Set
    End Property
    Public Property TextIsAllNumbers() As Boolean
        Get
            Return mbooTextIsAllNumbers
        End Get
        Set(ByVal Value As Boolean)
            mbooTextIsAllNumbers = Value
        End Set
    End Property

    Public Property ValidatingExpression() As String
        Get
            Return mstrValidatingExpression
        End Get
        Set(ByVal Value As String)
            mstrValidatingExpression = Value
            If Value <> "" Then mobjDynaCode = New Code.Compiler.DynaCode
        End Set
    End Property

    ''' <summary>
    ''' Created on first use so controls that never use a character-class rule do not allocate it.
    ''' </summary>
    Private ReadOnly Property StringZ() As Data.StringZ
        Get
            If mobjStringZ Is Nothing Then mobjStringZ = New Data.StringZ
            Return mobjStringZ
        End Get
    End Property

    Private Sub ValidatingColorCaptionBoxedTextbox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
        Try
            mbooErrorRaised = False
            ' A required box that is empty or only spaces fails here and skips every later step.
            If IsRequired And TextBox1.Text.Trim = "" Then
                e.Cancel = True
                ValidationError("is required.")
                Exit Sub
            End If

            ' Each failing branch shows its own message through ValidationError, which sets
            ' mbooErrorRaised.
            If mbooTextIsAllLettersAndNumbers Then
                If Not StringZ.IsAllNumbersAndLetters(TextBox1.Text.Trim) Then
                    e.Cancel = True
                    ValidationError("must be letters and numbers only.")
                End If
            ElseIf mbooTextIsAllLetters Then
                If Not StringZ.IsAllLetters(TextBox1.Text.Trim) Then
                    e.Cancel = True
                    ValidationError("must be letters only.")
                End If
            ElseIf mbooTextIsAllNumbers Then
                If Not StringZ.IsAllNumbers(TextBox1.Text.Trim) Then
                    e.Cancel = True
                    ValidationError("must be numbers only.")
                End If
            End If
            ' If a character check already cancelled, the expression and host steps are skipped
            ' and no generic message is added.
            If Not e.Cancel Then
                ' A False result cancels without a message of its own, so the generic "is not
                ' valid." below is shown.
                If mstrValidatingExpression <> "" Then e.Cancel = Not mobjDynaCode.Evaluate(TextBox1.Text.Trim & " " & mstrValidatingExpression)
                If Not e.Cancel Then
                    ' The untrimmed text goes to the host. mbooCancel then holds whatever Received
                    ' last set, since it is not reset here.
                    RaiseEvent Validating(TextBox1.Text, mobjValidationResult)
                    e.Cancel = mbooCancel
                End If
                If Not e.Cancel Then
                    RaiseValidated(TextBox1.Text.Trim)
                    If TextIsInteger Then RaiseValidated(TextAsInteger)
                    RaiseValidated(CObj(TextBox1.Text.Trim))
                Else
                    ' Skipped when the host reported a failure through Received, which already
                    ' raised its own message.
                    If Not mbooErrorRaised Then ValidationError("is not valid.")
                End If
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub ValidationError(ByVal Message As String, Optional ByVal UseCaption As Boolean = True)
        Try
            CaptionColor = Caption_Color.Red
            ' With caption "Code (#)" and message "must be letters only." this raises "Code must
            ' be letters only.".
            RaiseValidationError(CStr(IIf(UseCaption, CaptionClean & " ", "")) & Message)
            mbooErrorRaised = True
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when the box is neither required nor optional.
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
            ' On success the host's message is passed on as information. On failure it is raised
            ' without the caption prefix.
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
