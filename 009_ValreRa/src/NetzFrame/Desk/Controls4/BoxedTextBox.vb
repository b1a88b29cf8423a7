Imports ValreRa.NetzFrame.Syztem

Namespace NetzFrame.Desk.Controls4
    ''' <summary>
    ''' A text box in a captioned group box, the text-entry sibling of BoxedComboBox: the caption is
    ''' bold while the box has focus, and the first edit after entering clears the message and
    ''' raises ResetCaption.
    ''' </summary>
    <Serializable()> Public Class BoxedTextBox
        Inherits ValreRa.NetzFrame.Desk.Controls0.ValidatingUserControlZ
        Implements IKey

        ''' <summary>
        ''' Raised on every edit with the text box's text trimmed, after the first-edit reset below
        ''' when one is pending.
        ''' </summary>
        Public Event TextChanged(ByVal aText As String)
        ''' <summary>
        ''' Raised at most once per focus visit, on the first edit after the text box is entered.
        ''' </summary>
        Public Event ResetCaption()

        Friend WithEvents GroupBox1 As New GroupBox
        Friend WithEvents TextBox1 As New TextBox
        ''' <summary>
        ''' True from Enter until the next text change, so the message reset runs once per visit and
        ''' text set in code outside a visit does not clear the message.
        ''' </summary>
        Private mbooDoOnce As Boolean

        Public Sub New()
            MyBase.New()
            Me.Size = New System.Drawing.Size(312, 48)
            Me.GroupBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            Me.GroupBox1.Size = New System.Drawing.Size(312, 48)
            Me.GroupBox1.Text = "Caption"
            Me.TextBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            ' The group box fills the control and the text box sits 8 pixels in from each side (8
            ' + 296 + 8 = 312); both anchor left and right, so they widen with the control.
            Me.TextBox1.Location = New System.Drawing.Point(8, 18)
            Me.TextBox1.Size = New System.Drawing.Size(296, 22)
            Me.GroupBox1.Controls.Add(Me.TextBox1)
            Me.Controls.Add(Me.GroupBox1)
        End Sub

        Public Property Caption() As String
            Get
                Return Me.GroupBox1.Text
            End Get
            Set(ByVal Value As String)
                Me.GroupBox1.Text = Value
            End Set
        End Property

        Public Overrides Property Text() As String
            Get
                ' With Crypt on, the trimmed text is encrypted on the way out; without it the text
                ' comes back untrimmed.
                If Crypt Then Return Security.Encryption.AlgorithmForText.Encrypt(Me.TextBox1.Text.Trim)
                Return Me.TextBox1.Text
            End Get
            Set(ByVal Value As String)
                ' The setter mirrors the getter: with Crypt on, the value given is decrypted
                ' before it is shown, so a value read from Text can be written back.
                Me.TextBox1.Text = If(Crypt, Security.Encryption.AlgorithmForText.Decrypt(Value), Value)
            End Set
        End Property

        Public Property PasswordChar() As Char
            Get
                Return Me.TextBox1.PasswordChar
            End Get
            Set(ByVal Value As Char)
                Me.TextBox1.PasswordChar = Value
            End Set
        End Property

        Public Property TextAlign() As HorizontalAlignment
            Get
                Return Me.TextBox1.TextAlign
            End Get
            Set(ByVal Value As HorizontalAlignment)
                Me.TextBox1.TextAlign = Value
            End Set
        End Property

        Public Property [ReadOnly]() As Boolean
            Get
                Return Me.TextBox1.ReadOnly
            End Get
            Set(ByVal Value As Boolean)
                Me.TextBox1.ReadOnly = Value
            End Set
        End Property

        Public Property CaptionColor() As Color
            Get
                Return Me.GroupBox1.ForeColor
            End Get
            Set(ByVal Value As Color)
                Me.GroupBox1.ForeColor = Value
            End Set
        End Property

        ''' <summary>
        ''' True hands Text out encrypted and takes it in encrypted, as the C# RichTextBoxZ does.
        ''' </summary>
        Public Property Crypt() As Boolean

        ''' <summary>
        ''' Drops every TextChanged handler, so a caller can switch what typing does.
        ''' </summary>
        Public Sub ClearTextChangedEvent()
            ' Only handlers of this control's TextChanged are removed; ResetCaption handlers and
            ' the inner TextBox's own handlers stay.
            TextChangedEvent = Nothing
        End Sub

        ''' <summary>
        ''' These implementations are Private, so the interface members stay off the public surface;
        ''' each forwards to the Key, Name or Tag that the class otherwise sees.
        ''' </summary>
        Private ReadOnly Property KeyOfBox() As String Implements IKey.Key
            Get
                Return Key
            End Get
        End Property

        Private Property NameOfBox() As String Implements IName.Name
            Get
                Return Name
            End Get
            Set(ByVal Value As String)
                Name = Value
            End Set
        End Property

        Private Property TagOfBox() As Object Implements ITag.Tag
            Get
                Return Tag
            End Get
            Set(ByVal Value As Object)
                Tag = Value
            End Set
        End Property

        Public ReadOnly Property TextIsInteger() As Boolean
            Get
                Dim intValue As Integer
                ' TryParse works on the trimmed text: " 42 " gives True, while "4.5", "" and "1e3"
                ' give False.
                Return Integer.TryParse(Me.TextBox1.Text.Trim, intValue)
            End Get
        End Property

        Public ReadOnly Property TextAsInteger() As Integer
            Get
                Try
                    ' CInt rounds to the nearest even number on a tie, so "2.5" gives 2 and "3.5"
                    ' gives 4, even though TextIsInteger is False for both.
                    Return CInt(Me.TextBox1.Text.Trim)
                Catch ex As Exception
                    ' Nothing in an Integer property is 0, so text that will not convert reads the
                    ' same as "0"; check TextIsInteger first.
                    Return Nothing
                End Try
            End Get
        End Property

        Private Sub TextBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Enter
            Try
                ' The text box uses the group box's font unless it has its own, so it is set to
                ' Regular explicitly to keep the bold caption style off the typed text.
                SetFontStyle(Me.GroupBox1, FontStyle.Bold)
                SetFontStyle(Me.TextBox1, FontStyle.Regular)
                ' Arms the one-time reset for this visit.
                mbooDoOnce = True
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        Private Sub TextBox1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Leave
            Try
                ' Only the caption returns to Regular; the text box keeps the explicit Regular
                ' font it was given on Enter.
                SetFontStyle(Me.GroupBox1, FontStyle.Regular)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
            Try
                If mbooDoOnce Then
                    ' On the first edit of the visit, this clears the host's message line, raises
                    ' ResetCaption and then disarms.
                    RaiseMessage("") : RaiseEvent ResetCaption() : mbooDoOnce = False
                End If
                RaiseEvent TextChanged(Me.TextBox1.Text.Trim)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        Private Sub GroupBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter
            ' Entering the frame passes focus to the text box, which then runs its own Enter
            ' handler.
            Me.TextBox1.Focus()
        End Sub

        Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
            ' Exceptions raised by this control go to Xception.Handler.
            Xception.Handler(Ex)
        End Sub
    End Class
End Namespace
