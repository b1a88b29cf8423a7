' A base form that adds OK/Apply/Cancel, F1 help and a panel-based status bar to MDIChild.
' OK_Event and Cancel_Event raise their events and then close the form, while Apply_Event only
' raises Apply, leaving saving to subclasses that handle these events. Status messages with one,
' two or three texts rebuild StatusBar1's panels. For two or three texts, GetMessageInfo first
' reads the panels already shown, so a Nothing text keeps what that slot showed before. Every
' panel is added through AddStatusPanel, which first makes the status bar visible.
Namespace ValreRa.NetzFrame.Desk
<Serializable()> Public Class OCAMDIChild
    Inherits MDIChild

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#Region " Message HAndlers And RaiseMessageEvent "

    ''' <summary>
    ''' Passes straight through to StatusBar1, so the grip follows the bar's own setting.
    ''' </summary>
    Public Property SizingGrip() As Boolean
        Get
            Return Me.StatusBar1.SizingGrip
        End Get
        Set(ByVal Value As Boolean)
            Me.StatusBar1.SizingGrip = Value
        End Set
    End Property

#End Region

#Region " OK, Apply, Cancel HAndlers "

    ''' <summary>
    ''' Handlers of OK run before Close, so a subclass can save while the form is still open.
    ''' </summary>
    Protected Sub OK_Event()
        Try
            RaiseEvent OK()
            Me.Close()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Protected Sub Cancel_Event()
        Try
            RaiseEvent Cancel()
            Me.Close()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike OK and Cancel, Apply leaves the form open.
    ''' </summary>
    Protected Sub Apply_Event()
        Try
            RaiseEvent Apply()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

#End Region

#Region " Help Handlers "

    ''' <summary>
    ''' The form's KeyDown sees keys pressed in child controls only when KeyPreview is True;
    ''' otherwise F1 raises Help only while the form itself has focus.
    ''' </summary>
    Private Sub OCAMDIChild_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.F1
                    RaiseEvent Help()
                Case Else
                    'Do nothing
            End Select
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Friend Event Help()

#End Region

#Region " State "
#End Region

#Region " Event Handler Wrappers "
    Friend Event OK()
    Friend Event Apply()
    Friend Event Cancel()

    ''' <summary>
    ''' A single message always replaces every panel, so earlier texts are lost.
    ''' </summary>
    Private Sub HandleMessage(ByVal What As String, ByVal TextAlignment As HorizontalAlignment) Handles Me.Message
        Try
            Me.StatusBar1.Panels.Clear()
            AddStatusPanel(What, TextAlignment)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' A Nothing text keeps the old text and alignment of that slot, and supplied texts use the
    ''' shared TextAlignment. E.g. panels "Ready" (Left) and "Page 2" (Right) with Message2(Nothing,
    ''' "Page 3", Center) give "Ready" Left and "Page 3" Center.
    ''' </summary>
    Private Sub HandleMessage2(ByVal What As String, ByVal What2 As String, ByVal TextAlignment As HorizontalAlignment) Handles Me.Message2
        Try
            Dim mobjMessageInfo As MessageInfo = GetMessageInfo()
            Me.StatusBar1.Panels.Clear()
            ' If this slot is Nothing and was empty before, no panel is added, so the second text
            ' moves into the first position.
            If What Is Nothing Then
                If mobjMessageInfo.Texts(0) IsNot Nothing Then
                    AddStatusPanel(mobjMessageInfo.Texts(0), mobjMessageInfo.Alingnments(0))
                End If
            Else
                AddStatusPanel(What, TextAlignment)
            End If
            If What2 Is Nothing Then
                If mobjMessageInfo.Texts(1) IsNot Nothing Then
                    AddStatusPanel(mobjMessageInfo.Texts(1), mobjMessageInfo.Alingnments(1))
                End If
            Else
                AddStatusPanel(What2, TextAlignment)
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as HandleMessage2 for three slots; the snapshot is taken before Clear, because
    ''' afterwards the old texts are gone.
    ''' </summary>
    Private Sub HandleMessage3(ByVal What As String, ByVal What2 As String, ByVal What3 As String, ByVal TextAlignment As HorizontalAlignment) Handles Me.Message3
        Try
            Dim mobjMessageInfo As MessageInfo = GetMessageInfo()
            Me.StatusBar1.Panels.Clear()
            If What Is Nothing Then
                If mobjMessageInfo.Texts(0) IsNot Nothing Then
                    AddStatusPanel(mobjMessageInfo.Texts(0), mobjMessageInfo.Alingnments(0))
                End If
            Else
                AddStatusPanel(What, TextAlignment)
            End If
            If What2 Is Nothing Then
                If mobjMessageInfo.Texts(1) IsNot Nothing Then
                    AddStatusPanel(mobjMessageInfo.Texts(1), mobjMessageInfo.Alingnments(1))
                End If
            Else
                AddStatusPanel(What2, TextAlignment)
            End If
            If What3 Is Nothing Then
                If mobjMessageInfo.Texts(2) IsNot Nothing Then
                    AddStatusPanel(mobjMessageInfo.Texts(2), mobjMessageInfo.Alingnments(2))
                End If
            Else
                AddStatusPanel(What3, TextAlignment)
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the current panels' text and alignment by position into three-slot arrays; slots with
    ''' no panel stay Nothing. More than three panels overruns index 2 and goes to the Catch.
    ''' </summary>
    Private Function GetMessageInfo() As MessageInfo
        Try
            Dim strArMessageAllreadyDisplayed(2) As String
            Dim alignArMessageAllreadyDisplayed(2) As HorizontalAlignment
            ' Starts at 0 as a default Short and counts the panels read so far.
            Dim sh As Short
            For Each sb As StatusBarPanel In Me.StatusBar1.Panels
                strArMessageAllreadyDisplayed(sh) = sb.Text
                alignArMessageAllreadyDisplayed(sh) = sb.Alignment
                sh = sh + 1
            Next
            GetMessageInfo.Texts = strArMessageAllreadyDisplayed
            GetMessageInfo.Alingnments = alignArMessageAllreadyDisplayed
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function
#End Region

#Region " Utility Functions "


    ''' <summary>
    ''' Nothing adds no panel, but an empty string still adds an empty panel; Spring sizing makes
    ''' all panels share the bar's width.
    ''' </summary>
    Private Sub AddStatusPanel(ByVal What As String, ByVal TextAlignment As HorizontalAlignment)
        Try
            SetStatusBar()
            If What Is Nothing = False Then
                Dim statpan As New StatusBarPanel
                statpan.Alignment = TextAlignment
                statpan.BorderStyle = StatusBarPanelBorderStyle.Sunken
                statpan.AutoSize = StatusBarPanelAutoSize.Spring
                ' The trimmed text also goes into the tooltip, so text cut off in a narrow panel
                ' can still be read.
                statpan.ToolTipText = What.Trim
                statpan.Text = What.Trim
                Me.StatusBar1.Panels.Add(statpan)
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub SetStatusBar()
        ' A Static local lives as long as this form instance, so the bar is only forced visible
        ' and enabled on the first message; if it is hidden later, it stays hidden.
        Static SetStatusBarEnabledAndVisibleVariable As Boolean
        Try
            If SetStatusBarEnabledAndVisibleVariable = False Then
                If Me.StatusBar1.ShowPanels = False Then
                    Me.StatusBar1.ShowPanels = True
                End If
                If Me.StatusBar1.Visible = False Then
                    Me.StatusBar1.Visible = True
                End If
                If Me.StatusBar1.Enabled = False Then
                    Me.StatusBar1.Enabled = True
                End If
                SetStatusBarEnabledAndVisibleVariable = True
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub Me_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Try
            ' A click on the form's own surface sends an empty centered message, which gives a
            ' blank panel rather than none.
            RaiseMessage("", HorizontalAlignment.Center)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

#End Region

End Class
End Namespace
