' A single-document window base that keeps a disk-backed State, configures help on load and writes
' the state back when the window closes. Exception, warning and message events raised by the base
' form are routed here. Errors open a modal ErrorForm. Status messages rebuild the status bar's
' panels. Each error overload remembers the last text it showed in mstrLastErrorMessage, so an
' identical report that arrives next is shown only once. On load the order is: window title and
' help, then SetState if State exists, then SetWinGUI.
Imports ValreRa.NetzFrame.Data.HardDrive
Imports System.ComponentModel

Namespace ValreRa.NetzFrame.Desk

    <Serializable()> Partial Public Class SDIForm
        Inherits FormZ

        ''' <summary>
        ''' Raised once from ImLoaded, after the title, help and status bar are set up and after
        ''' SetState, so handlers can rely on those.
        ''' </summary>
        Protected Event SetWinGUI()
        ''' <summary>
        ''' Raised from ImLoaded only when State is not Nothing, giving handlers a chance to apply
        ''' stored values before Changed is reset.
        ''' </summary>
        Protected Event SetState()

        ''' <summary>
        ''' Created only by the constructor that takes a caller location; the parameterless
        ''' constructor leaves it Nothing.
        ''' </summary>
        Private mobjState As Data.HardDrive.State

#Region " constructors "

        ''' <summary>
        ''' Builds the designer layout only, so State stays Nothing and ImLoaded will raise a
        ''' warning instead of SetState.
        ''' </summary>
        Sub New()
            MyBase.New()
            Try
                InitializeComponent()
            Catch ex As Exception
                'Sometimes we have issues with the license compiler (Designer Bug)
                RaiseException(ex)
            End Try

        End Sub

        ''' <summary>
        ''' State is created after InitializeComponent, so if the layout fails the exception is
        ''' reported and State remains Nothing.
        ''' </summary>
        Sub New(ByVal CallerAssemblyLocation As String)
            MyBase.New(CallerAssemblyLocation)
            Try
                InitializeComponent()
                'Placed here so that the designer temp file will be cleaner.
                mobjState = New Data.HardDrive.State(Me.CallerAssemblyLocation)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub
#End Region

#Region " Properties "

        Public ReadOnly Property State() As Data.HardDrive.State
            Get
                Return mobjState
            End Get
        End Property

#End Region

#Region " Event Handlers "

        Private Sub SDIForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
            Try
                ' State must really be an Extended at run time for the save to happen; a failed
                ' cast or write is reported rather than stopping the close.
                If Not mobjState Is Nothing Then CType(mobjState, Data.HardDrive.Extended).WriteToDisk()
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

#End Region

#Region "Overriden Methods"
        Protected Friend Overrides Sub ImLoaded()
            Try
                ' Both names must be non-empty; for example "Ledger" and "Desk1" give the title
                ' "Ledger : Desk1" before help is configured with them.
                If Me.ProductName <> "" And DeviceName <> "" Then
                    Me.Text = Me.ProductName & " : " & DeviceName
                    'Setup Help Media Configuration.

                    Dim strHelpMediaRDH As String
                    Dim bolHelpMediaSBI As Boolean


                    strHelpMediaRDH = HelpMediaRemoteDomainHost
                    bolHelpMediaSBI = HelpMediaShowBackgroundImage


                    HelpMediaSetup.Configure(Me.ProductName, DeviceName, strHelpMediaRDH, bolHelpMediaSBI)
                Else
                    RaiseWarning("Me.ProductName And Me.DeviceName required for HelpMedia.")
                End If

                ' Stretches the first panel to the whole form width; SDIForm_Resize repeats this
                ' so the panel follows the window.
                StatusBar1.Panels(0).Width = Me.Width
                StatusBar1.ShowPanels = True

                If Not State Is Nothing Then
                    RaiseEvent SetState()
                    ' Cleared after the SetState handlers run, so whatever they applied starts out
                    ' as unchanged.
                    State.Changed = False

                Else
                    RaiseWarning("State is nothing, you may want the other constructor.")
                    'Do not make it a regular exception.
                End If

                RaiseEvent SetWinGUI()

            Catch ex As Exception
                RaiseException(ex)
            End Try

        End Sub

#End Region

#Region " Form Events "
        Property SizingGrip() As Boolean
            Get
                SizingGrip = Me.StatusBar1.SizingGrip
            End Get
            Set(ByVal Value As Boolean)
                Me.StatusBar1.SizingGrip = Value
            End Set
        End Property

#End Region

#Region " Internal Exception Raisers "
        ''' <summary>
        ''' Passing Reset forgets the last shown text, so the next error is displayed even if it
        ''' repeats the previous one.
        ''' </summary>
        Protected Overloads Sub RaiseException(ByVal Mode As ErrorMessage)
            Try
                If Mode = ErrorMessage.Reset Then
                    mstrLastErrorMessage = ""
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try

        End Sub

        Protected Overloads Sub RaiseException(ByVal ErrorMessage As String, ByVal ErrorType As Syztem.ExceptionType) Handles MyBase.ExceptionMessage
            Try

                ' Suppresses only consecutive repeats. "A", "A" opens one dialog, while "A", "B",
                ' "A" opens three.
                If ErrorMessage <> mstrLastErrorMessage Then
                    Dim objErrorForm As New ErrorForm(CallerAssemblyLocation)
                    objErrorForm.Display(ErrorMessage, ErrorType)
                    objErrorForm.DeviceName = DeviceName
                    objErrorForm.TopMost = True
                    objErrorForm.ShowDialog()
                    objErrorForm.Dispose()
                    ' Recorded only after the dialog has closed, so a failure while showing it
                    ' leaves the previous text in place.
                    mstrLastErrorMessage = ErrorMessage
                End If

            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        Protected Overloads Sub RaiseException(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles MyBase.ExceptionMessages
            Try
                If ErrorMessages.Count > 0 Then
                    ' Only the first message, trimmed, is compared and remembered; later entries
                    ' in the collection don't affect suppression.
                    If ErrorMessages(0).Trim <> mstrLastErrorMessage Then
                        Dim objErrorForm As New ErrorForm(CallerAssemblyLocation)
                        objErrorForm.Display(ErrorMessages)
                        objErrorForm.DeviceName = DeviceName
                        objErrorForm.TopMost = True
                        objErrorForm.ShowDialog()
                        objErrorForm.Dispose()
                        mstrLastErrorMessage = ErrorMessages(0).Trim
                    End If
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub
        Protected Overloads Sub RaiseException(ByVal ErrorPageURL As String) Handles MyBase.ExceptionURL
            Try
                If ErrorPageURL <> mstrLastErrorMessage Then
                    'lazy Development (gonna make my life easier on calls to server)
                    Dim blnPageLocation As Boolean = CType(IIf(InStr(1, ErrorPageURL, "http://", CompareMethod.Text) > 0 OrElse InStr(1, ErrorPageURL, "https://", CompareMethod.Text) > 0, False, True), Boolean)

                    Dim objErrorForm As New ErrorForm(CallerAssemblyLocation)
                    objErrorForm.Display(ErrorPageURL, blnPageLocation)
                    objErrorForm.DeviceName = DeviceName
                    objErrorForm.TopMost = True
                    objErrorForm.ShowDialog()
                    objErrorForm.Dispose()
                    mstrLastErrorMessage = ErrorPageURL
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        Protected Overloads Sub RaiseException(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles MyBase.ExceptionReflection
            Try

                ' Duplicates are judged by the exception message alone, so two different
                ' exceptions with equal messages show one dialog.
                If Ex.Message <> mstrLastErrorMessage Then
                    Dim objErrorForm As New ErrorForm(CallerAssemblyLocation)
                    objErrorForm.Display(Ex, BustedObjectToReflect)
                    objErrorForm.DeviceName = DeviceName
                    objErrorForm.TopMost = True
                    objErrorForm.ShowDialog()
                    objErrorForm.Dispose()
                    mstrLastErrorMessage = Ex.Message
                End If

            Catch ex1 As Exception
                RaiseException(ex1)
            End Try
        End Sub


        ''' <summary>
        ''' Set while a failure of the central handler is being reported, so that report cannot loop
        ''' back here without end.
        ''' </summary>
        Private mblnHandlerFailing As Boolean

        Protected Overrides Sub RaiseException(ByVal Ex As System.Exception) Handles MyBase.Exception
            Try
                ' If the central handler throws, the failure is shown with this form as the
                ' reflected object. Should that fail too, its catch calls back here. The flag then
                ' skips the second report, which ends the recursion.
                Syztem.Xception.Handler(Ex, DeveloperInfo)
            Catch ex1 As Exception
                If Not mblnHandlerFailing Then
                    mblnHandlerFailing = True
                    Try
                        RaiseException(ex1, Me)
                    Finally
                        mblnHandlerFailing = False
                    End Try
                End If
            End Try
        End Sub

#End Region

#Region " Private Message Handling "
        ''' <summary>
        ''' Replaces every panel with a single panel holding the new text.
        ''' </summary>
        Private Sub HandleMessage(ByVal What As String, ByVal TextAlignment As System.Windows.Forms.HorizontalAlignment) Handles MyBase.Message
            Try
                StatusBar1.Panels.Clear()
                AddStatusPanel(What, TextAlignment)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub
        ' <summary>
        ' Two message panels
        ' </summary>
        ' <param name="What"></param>
        ' <param name="What2"></param>
        ' <param name="TextAlignment"></param>
        Private Sub HandleMessage2(ByVal What As String, ByVal What2 As String, ByVal TextAlignment As System.Windows.Forms.HorizontalAlignment) Handles MyBase.Message2
            Try
                Dim objMessageInfo As MessageInfo
                objMessageInfo = GetMessageInfo()
                StatusBar1.Panels.Clear()

                ' A Nothing argument keeps the text and alignment of the panel already in that
                ' position. For example, with panels "Ready" and "Saved", Message2(Nothing,
                ' "Loading") leaves "Ready" first and puts "Loading" second.
                If What Is Nothing Then
                    If Not objMessageInfo.Texts(0) Is Nothing Then
                        AddStatusPanel(objMessageInfo.Texts(0), objMessageInfo.Alingnments(0))
                    End If
                Else
                    ' Panels are appended in order. If slot 0 is skipped because both the argument
                    ' and the old text are Nothing, What2 ends up in the first position.
                    AddStatusPanel(What, TextAlignment)
                End If

                If What2 Is Nothing Then
                    If Not objMessageInfo.Texts(1) Is Nothing Then
                        AddStatusPanel(objMessageInfo.Texts(1), objMessageInfo.Alingnments(1))
                    End If
                Else
                    AddStatusPanel(What2, TextAlignment)
                End If

            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub
        ' <summary>
        ' Three statusbarpanels will appear in the statusbar for this form.
        ' </summary>
        Private Sub HandleMessage3(ByVal What As String, ByVal What2 As String, ByVal What3 As String, ByVal TextAlignment As System.Windows.Forms.HorizontalAlignment) Handles MyBase.Message3
            Try
                Dim objMessageInfo As MessageInfo
                objMessageInfo = GetMessageInfo()
                StatusBar1.Panels.Clear()
                ' Same rule as HandleMessage2, extended to a third slot: each Nothing argument
                ' falls back to the text and alignment captured before the panels were cleared.
                If What Is Nothing Then
                    If Not objMessageInfo.Texts(0) Is Nothing Then
                        AddStatusPanel(objMessageInfo.Texts(0), objMessageInfo.Alingnments(0))
                    End If
                Else
                    AddStatusPanel(What, TextAlignment)
                End If
                If What2 Is Nothing Then
                    If Not objMessageInfo.Texts(1) Is Nothing Then
                        AddStatusPanel(objMessageInfo.Texts(1), objMessageInfo.Alingnments(1))
                    End If
                Else
                    AddStatusPanel(What2, TextAlignment)
                End If
                If What3 Is Nothing Then
                    If Not objMessageInfo.Texts(2) Is Nothing Then
                        AddStatusPanel(objMessageInfo.Texts(2), objMessageInfo.Alingnments(2))
                    End If
                Else
                    AddStatusPanel(What3, TextAlignment)
                End If

            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub
        Private Function GetMessageInfo() As MessageInfo
            Dim objMessageInfo As MessageInfo

            Try
                ' Three slots match the most panels the message handlers create. Slots with no
                ' panel stay Nothing, which the callers test before reusing them.
                Dim strMessages() As String = New String(2) {}

                Dim objAlignments(2) As System.Windows.Forms.HorizontalAlignment
                Dim intIndex As Short
                Dim objStatusBarPanel As System.Windows.Forms.StatusBarPanel

                For Each objStatusBarPanel In StatusBar1.Panels() '3 worst case
                    strMessages(intIndex) = objStatusBarPanel.Text
                    objAlignments(intIndex) = objStatusBarPanel.Alignment
                    intIndex = intIndex + 1
                Next

                objMessageInfo.Texts = strMessages
                objMessageInfo.Alingnments = objAlignments

            Catch ex As Exception
                RaiseException(ex)

            End Try
            Return objMessageInfo
        End Function
        Private Sub AddStatusPanel(ByVal What As String, ByVal TextAlignment As System.Windows.Forms.HorizontalAlignment)
            Try
                ' Runs before the Nothing check, so even an empty call makes the status bar
                ' visible.
                SetStatusBar()
                If What Is Nothing Then Exit Sub

                Dim objPanel As New Windows.Forms.StatusBarPanel
                objPanel.Alignment = TextAlignment
                objPanel.BorderStyle = Windows.Forms.StatusBarPanelBorderStyle.Sunken
                ' Spring sizing makes the added panels share the bar's width equally.
                objPanel.AutoSize = Windows.Forms.StatusBarPanelAutoSize.Spring
                objPanel.ToolTipText = What.Trim
                objPanel.Text = What.Trim

                StatusBar1.Panels.Add(objPanel)

            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub
        'make sure the status bar is visible
        'set board flag showStatusbar = true
        Dim setStatbar As Boolean
        ' <summary>
        '   makes the status bar visible
        ' </summary>

        Private Sub SetStatusBar()
            Try
                ' Runs once per form instance. If other code later hides or disables the bar, it
                ' is not shown again here.
                If Not setStatbar Then
                    If Not Me.StatusBar1.ShowPanels Then Me.StatusBar1.ShowPanels = True
                    If Not Me.StatusBar1.Visible Then Me.StatusBar1.Visible = True
                    If Not Me.StatusBar1.Enabled Then Me.StatusBar1.Enabled = True
                    setStatbar = True
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Keeps the first panel as wide as the form after every resize.
        ''' </summary>
        Private Sub SDIForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
            Try
                StatusBar1.Panels(0).Width = Me.Width
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub
#End Region

#Region " Helper Methods "
        Protected Sub ShowHelp()
            Try
                ' The help title is the window text plus " Help", for example "Ledger : Desk1
                ' Help".
                HelpMediaShow.Media(Me.HelpID, Me.Text + " Help", Me.HelpMediaFileSuffix)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

#End Region

    End Class
End Namespace
