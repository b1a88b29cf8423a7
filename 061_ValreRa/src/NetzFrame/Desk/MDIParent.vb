' Hosts MDI child forms and acts as the error and status console for them. ShowChildForm gives
' each child a numbered name and routes its exception events to the RaiseException overloads. It
' also routes the child's own ShowChildForm event back to itself, so forms opened by children land
' in this same frame. Each distinct error opens a topmost ErrorForm as another child, and
' mstrLastErrorMessage holds the last text shown so that an identical repeat opens nothing.
' LookForErrorForms keeps error windows above the other children, the Message handlers rebuild the
' status bar panels, and AddWindowsMenu adds Cascade and Tile commands.
Imports ValreRa.NetzFrame.Data.Remoting.Channels.MultiProxy
Imports ValreRa.NetzFrame.HelpMedia
Imports ValreRa.NetzFrame.Security
Imports ValreRa.NetzFrame.Syztem
Imports System.Reflection
Imports System.Windows.Forms

Namespace ValreRa.NetzFrame.Desk
'=====================================================================
'Class: MDIParent
'=====================================================================
<Serializable()> _
Public Class MDIParent
    Inherits FormZ

    ''' <summary>
    ''' Starts at 1 and only grows; its value is appended to each shown child's name, so the first
    ''' "Order" becomes "Order.1" and the next "Order.2", which keeps names unique.
    ''' </summary>
    Private mintFormCount As Int16 = 1
    ''' <summary>
    ''' Becomes True once SetStatusBar has made the status bar visible, so later panel updates skip
    ''' those checks.
    ''' </summary>
    Private mblnStatusFlag As Boolean

    '=====================================================================
    'Method: Constructor
    '=====================================================================
    Public Sub New()
        MyBase.New()
        Try
            InitializeComponent()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: Constructor
    '=====================================================================
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        Try
            InitializeComponent()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: ImLoaded
    '=====================================================================
    Protected Friend Overrides Sub ImLoaded()
        Try
            ' Both values must be non-empty; the caption is set only when the form has none, so a
            ' caption already set on the form is kept.
            If Me.ProductName <> "" And DeviceName <> "" Then
                If Me.Text = "" Then
                    Me.Text = Me.ProductName & " : " & DeviceName
                End If
                ' The configured HelpMediaSetup is later handed to each child whose HelpID is
                ' above zero in ShowChildForm.
                HelpMediaSetup.Configure(Me.ProductName, DeviceName, HelpMediaRemoteDomainHost, HelpMediaShowBackgroundImage)
            Else
                RaiseWarning("Me.ProductName And Me.DeviceName required for HelpMedia.")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: RaiseException
    '=====================================================================
    Protected Overloads Sub RaiseException(ByVal Mode As ErrorMessage)
        Try
            ' Clearing the remembered text means the next error opens a new ErrorForm even when it
            ' matches the last one; children reach this overload through their ExceptionReset
            ' event.
            If Mode = ErrorMessage.Reset Then mstrLastErrorMessage = ""
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: RaiseException
    '=====================================================================
    Protected Overloads Sub RaiseException(ByVal ErrorMessage As String, _
                                           ByVal ErrorType As ExceptionType) Handles MyBase.ExceptionMessage
        Try
            ' An identical repeat opens no second window: "Timeout" shown once, then "Timeout"
            ' again, only brings the open error forms to the front.
            If ErrorMessage <> mstrLastErrorMessage Then
                Dim l_f_ErrorForm As New ErrorForm(CallerAssemblyLocation)
                l_f_ErrorForm.Display(ErrorMessage, ErrorType)
                l_f_ErrorForm.TopMost = True
                ' OpenOnce is False so each distinct error gets its own window. The name then gets
                ' a ".n" suffix, and LookForErrorForms finds the form by its name "ErrorForm"
                ' before that suffix.
                ShowChildForm(l_f_ErrorForm, False)
                mstrLastErrorMessage = ErrorMessage
            Else
                LookForErrorForms()
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: RaiseException
    'Note: ErrorMessages
    '=====================================================================
    Protected Overloads Sub RaiseException(ByVal ErrorMessages As Specialized.StringCollection) Handles MyBase.ExceptionMessages
        Try
            ' An empty collection does nothing. Only the trimmed first item is compared and
            ' remembered, so a later collection that starts with the same line is skipped even if
            ' its other lines differ.
            If ErrorMessages.Count > 0 Then
                If ErrorMessages.Item(0).Trim <> mstrLastErrorMessage Then
                    Dim l_f_ErrorForm As New ErrorForm(CallerAssemblyLocation)
                    l_f_ErrorForm.Display(ErrorMessages)
                    l_f_ErrorForm.TopMost = True
                    ShowChildForm(l_f_ErrorForm, False)
                    mstrLastErrorMessage = ErrorMessages.Item(0).Trim
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: RaiseException
    'Note: ErrorPageURL
    '=====================================================================
    Protected Overloads Sub RaiseException(ByVal ErrorPageURL As String) Handles MyBase.ExceptionURL
        Try
            If ErrorPageURL <> mstrLastErrorMessage Then
                Dim blnDisplayDialog As Boolean = IIf(InStr(1, ErrorPageURL, "http://", CompareMethod.Text) > 0 OrElse InStr(1, ErrorPageURL, "https://", CompareMethod.Text) > 0, False, True)
                Dim l_f_ErrorForm As New ErrorForm(CallerAssemblyLocation)
                l_f_ErrorForm.Display(ErrorPageURL, blnDisplayDialog)
                l_f_ErrorForm.TopMost = True
                ShowChildForm(l_f_ErrorForm, False)
                ' URLs share the same last-message memory as plain texts, so a URL equal to the
                ' last message is also suppressed.
                mstrLastErrorMessage = ErrorPageURL
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: RaiseException
    'Note: Exception & Reflection
    '=====================================================================
    Protected Overloads Sub RaiseException(ByVal Ex As Exception, ByVal BustedObjectToReflect As Object) Handles MyBase.ExceptionReflection
        Try
            ' Deduplication uses only the exception's message text, so two different exceptions
            ' with the same message show one window.
            If Ex.Message <> mstrLastErrorMessage Then
                Dim l_f_ErrorForm As New ErrorForm(CallerAssemblyLocation)
                l_f_ErrorForm.Display(Ex, BustedObjectToReflect)
                l_f_ErrorForm.TopMost = True
                ShowChildForm(l_f_ErrorForm, False)
                mstrLastErrorMessage = Ex.Message
            End If
        Catch ex1 As Exception
            RaiseException(ex1)
        End Try
    End Sub

    '=====================================================================
    'Method: RaiseException (Overrides)
    'Note: Forms use this to relay to the Console 
    '=====================================================================
    Private mblnHandlerFailing As Boolean

    ''' <summary>
    ''' Every exception goes first to Xception.Handler together with DeveloperInfo; only if that
    ''' call throws is its own failure shown in an ErrorForm.
    ''' </summary>
    Protected Overloads Overrides Sub RaiseException(ByVal Ex As Exception) Handles MyBase.Exception
        Try
            Xception.Handler(Ex, DeveloperInfo)
        Catch ex1 As Exception
            ' If showing the handler's failure throws again, the reflection overload's catch calls
            ' back into this method. The flag makes that nested call skip reporting, and the
            ' Finally block clears the flag so later failures are reported again.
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

    '=====================================================================
    'Method: Contains
    '=====================================================================
    Public Function Contains(ByVal FormName As String) As Form
        ' Returns Nothing when no child matches. If enumeration throws, the catch falls through
        ' and the function also returns Nothing, the default value of a reference-typed function.
        Try
            Dim builtInForm As Form
            For Each builtInForm In MdiChildren
                ' Shown children carry a ".n" suffix, so "Order" matches "Order" and "Order.2" but
                ' not "OrderDetail.5". The first match in MdiChildren order wins.
                If InStr(builtInForm.Name & ".", FormName & ".") = 1 Then
                    Return builtInForm
                End If
            Next
            Return Nothing
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    '=====================================================================
    'Method: Contains
    'Note: Array Of forms
    '=====================================================================
    Public Function Contains(ByVal FormName As String, ByVal All As Boolean) As Form()
        ' With All set, the array grows by one slot per match (lengths 1, 2, 3 for three matches)
        ' and stays Nothing when nothing matches. Without All, the result is a one-slot array that
        ' may hold Nothing, so callers must check both the array and its items.
        Try
            Dim builtInForm As Form
            Dim mintCounter As Int16 = 0
            Dim mfrmExists As Form()
            If All Then
                For Each builtInForm In MdiChildren
                    If InStr(builtInForm.Name & ".", FormName & ".") = 1 Then
                        'Increment the array
                        ReDim Preserve mfrmExists(mintCounter)
                        mfrmExists(mintCounter) = builtInForm
                        mintCounter = mintCounter + 1
                    End If
                Next
                Return mfrmExists
            Else
                ReDim mfrmExists(0)
                mfrmExists.SetValue(Contains(FormName), 0)
                Return mfrmExists
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    '=====================================================================
    'Method: ShowChildForm (One Form)
    'Note: Forms save themselves to disk on close so we do not need a module wide _all variable. 
    '=====================================================================
    Protected Overloads Sub ShowChildForm(ByVal ChildForm As MDIChild, _
                                          Optional ByVal OpenOnce As Boolean = False)
        Try
            If Not ChildForm Is Nothing Then
                ' The flag keeps a child that is shown again from routing each exception to the
                ' handlers twice.
                If Not ChildForm.HasErrorHandlers Then
                    AddExceptionHandlers(ChildForm)
                End If
                ' Routing the child's request back here means forms opened by children get the
                ' same naming, error wiring and placement as forms opened by the parent.
                AddHandler ChildForm.ShowChildForm, AddressOf ShowChildForm
                If OpenOnce Then
                    ' Lookup uses the unsuffixed name, so "Order" finds "Order.4". In that case
                    ' the existing form comes forward and the new instance is never attached to
                    ' this frame or shown.
                    Dim l_f_form As Form = Contains(ChildForm.Name)
                    If Not l_f_form Is Nothing Then
                        l_f_form.BringToFront()
                        LookForErrorForms()
                        Exit Sub
                    End If
                End If
                ' These values must be set before Show so that the child loads as an MDI child
                ' with the device name and any help setup already in place.
                ChildForm.MdiParent = Me
                ChildForm.DeviceName = DeviceName
                If ChildForm.HelpID > 0 Then
                    ChildForm.HelpMediaSetup = HelpMediaSetup
                End If
                ' With mintFormCount at 3, "Order" becomes "Order.3". The counter is Int16, so an
                ' increment past 32767 throws OverflowException, which the catch passes to
                ' RaiseException before the child is shown.
                ChildForm.Name = ChildForm.Name & "." & mintFormCount.ToString
                mintFormCount += 1
                ' The parent only grows to fit a child and never shrinks: a 500-pixel-high child
                ' in a 400-pixel-high parent makes the parent 599 high.
                If Me.Height < ChildForm.Height Then
                    Me.Height = ChildForm.Height + 99
                End If
                If Me.Width < ChildForm.Width Then
                    Me.Width = ChildForm.Width + 42
                End If
                ChildForm.Show()
                ' Runs after Show so that the newly shown child does not cover error windows that
                ' are already open.
                LookForErrorForms()
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: AddExceptionHandlers
    '=====================================================================
    Protected Friend Sub AddExceptionHandlers(ByRef ChildForm As MDIChild)

        Try
            ' Each AddHandler binds to the RaiseException overload whose parameters match that
            ' event, so ExceptionReset reaches the ErrorMessage overload and ExceptionURL the
            ' single-string one.
            AddHandler ChildForm.Exception, AddressOf RaiseException
            AddHandler ChildForm.ExceptionReflection, AddressOf RaiseException
            AddHandler ChildForm.ExceptionReset, AddressOf RaiseException
            AddHandler ChildForm.ExceptionMessage, AddressOf RaiseException
            AddHandler ChildForm.ExceptionURL, AddressOf RaiseException
            AddHandler ChildForm.ExceptionMessages, AddressOf RaiseException
            ChildForm.HasErrorHandlers = True

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

    '=====================================================================
    'Method: LookForErrorForms
    '=====================================================================
    Private Sub LookForErrorForms()
        Dim i As Int16
        Try
            ' Error forms come forward in MdiChildren order, so the last one in that order ends up
            ' on top.
            Dim l_a_f_forms As Form() = Contains("ErrorForm", True)
            If Not l_a_f_forms Is Nothing Then
                Dim mintCount As Int16 = l_a_f_forms.Length
                If mintCount > 0 Then
                    For i = 0 To mintCount - 1
                        Dim l_f_form As Form = l_a_f_forms(i)
                        If Not l_f_form Is Nothing Then
                            l_f_form.BringToFront()
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: AddWindowsMenu
    'Note: Can put the Help menu last.
    '=====================================================================
    Protected Friend Sub AddWindowsMenu(ByVal Show_Help_Menu_Last As Boolean)

        Try
            ' Without a main menu nothing is added and no Help shift takes place.
            If Not Me.Menu Is Nothing Then
                'Windows menu
                Dim WindowMenu As New MenuItem("&Window")
                Dim mi As MenuItem
                mi = WindowMenu.MenuItems.Add("&Cascade")
                AddHandler mi.Click, AddressOf WindowCascade_Clicked
                mi = WindowMenu.MenuItems.Add("Tile &Horizontal")
                AddHandler mi.Click, AddressOf WindowTileH_Clicked
                mi = WindowMenu.MenuItems.Add("Tile &Vertical")
                AddHandler mi.Click, AddressOf WindowTileV_Clicked

                ' MdiList makes the menu list the open children below its commands, so a window
                ' can be activated from there.
                WindowMenu.MdiList = True
                ' Add appends at the end, after any existing Help menu, which is why ShiftHelpLast
                ' may be needed.
                Me.Menu.MenuItems.Add(WindowMenu)
                If Show_Help_Menu_Last Then
                    ShiftHelpLast()
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: ShiftHelpLast
    '=====================================================================
    Private Sub ShiftHelpLast()
        Dim l_blnMenuIsPresent As Boolean
        Dim l_mnu As MenuItem
        Try
            'Allows the window menu to appear left of the help menu...:)
            For Each l_mnu In Me.Menu.MenuItems
                ' Only the exact texts "&Help" and "Help" match. Exit For is needed because the
                ' collection changes on Remove, and l_mnu still holds the removed item when the
                ' loop exits. If nothing matches, the flag stays False, so the last item that
                ' l_mnu held is not added again.
                If l_mnu.Text = "&Help" Or l_mnu.Text = "Help" Then
                    Me.Menu.MenuItems.Remove(l_mnu)
                    l_blnMenuIsPresent = True
                    Exit For
                End If
            Next
            If l_blnMenuIsPresent Then
                ' Adding the removed item again puts Help at the end, after the Window menu just
                ' added.
                Me.Menu.MenuItems.Add(l_mnu)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: Close
    '=====================================================================
    Protected Overloads Sub Close()
        Try
            ' Only the active child is closed per call; the parent itself closes only when no
            ' children remain.
            If Not Me.ActiveMdiChild Is Nothing Then
                Me.ActiveMdiChild.Close()
            End If
            'Nested: Child forms could be saving themselves to disk on its close event.
            If Me.MdiChildren.Length < 1 Then
                MyBase.Close()
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: CloseAll
    '=====================================================================
    Protected Sub CloseAll()
        Try
            ' Asks each child once to close. A child that cancels its closing stays open.
            For Each objChild As Form In Me.MdiChildren
                objChild.Close()
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Methods: MDI Window Events
    '=====================================================================
    Private Sub WindowCascade_Clicked(ByVal sender As Object, _
                                      ByVal e As System.EventArgs)
        Try
            LayoutMdi(MdiLayout.Cascade)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub WindowTileH_Clicked(ByVal sender As Object, _
                                    ByVal e As System.EventArgs)
        Try
            LayoutMdi(MdiLayout.TileHorizontal)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub WindowTileV_Clicked(ByVal sender As Object, _
                                    ByVal e As System.EventArgs)
        Try
            LayoutMdi(MdiLayout.TileVertical)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: MdiChildActivate
    '=====================================================================
    Private Sub MDIParent_MdiChildActivate(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.MdiChildActivate
        Try
            If Not Me.ActiveMdiChild Is Nothing Then
                ' The active child's caption replaces the status bar text, centred.
                RaiseMessage(Me.ActiveMdiChild.Text, HorizontalAlignment.Center)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: Message
    'Note: One message.
    '=====================================================================
    Private Sub HandleMessage(ByVal What As String, _
                              ByVal TextAlignment As HorizontalAlignment) Handles MyBase.Message
        Try
            ' A single message replaces all panels with one.
            StatusBar1.Panels.Clear()
            AddStatusPanel(What, TextAlignment)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: Message2
    '=====================================================================
    Private Sub HandleMessage2(ByVal What As String, _
                               ByVal What2 As String, _
                               ByVal TextAlignment As HorizontalAlignment) Handles MyBase.Message2
        Try
            ' Current panel texts must be read before Clear removes them.
            Dim mobjMessageInfo As MessageInfo = GetMessageInfo()
            StatusBar1.Panels.Clear()
            ' A Nothing argument keeps the previous text in that slot with its old alignment,
            ' while given texts all use TextAlignment. For example, panels "Ready" and "Idle" with
            ' the call (Nothing, "Saving") give "Ready" and "Saving". If the old slot was empty it
            ' is dropped, and later panels move left.
            If What Is Nothing Then
                If mobjMessageInfo.Texts(0) Is Nothing = False Then
                    AddStatusPanel(mobjMessageInfo.Texts(0), mobjMessageInfo.Alingnments(0))
                End If
            Else
                AddStatusPanel(What, TextAlignment)
            End If
            If What2 Is Nothing Then
                If mobjMessageInfo.Texts(1) Is Nothing = False Then
                    AddStatusPanel(mobjMessageInfo.Texts(1), mobjMessageInfo.Alingnments(1))
                End If
            Else
                AddStatusPanel(What2, TextAlignment)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: Message3
    '=====================================================================
    Private Sub HandleMessage3(ByVal What As String, _
                               ByVal What2 As String, _
                               ByVal What3 As String, _
                               ByVal TextAlignment As HorizontalAlignment) Handles MyBase.Message3
        Try
            Dim mobjMessageInfo As MessageInfo = GetMessageInfo()
            StatusBar1.Panels.Clear()
            ' Same slot rule as HandleMessage2, applied to three slots.
            If What Is Nothing Then
                If mobjMessageInfo.Texts(0) Is Nothing = False Then
                    AddStatusPanel(mobjMessageInfo.Texts(0), mobjMessageInfo.Alingnments(0))
                End If
            Else
                AddStatusPanel(What, TextAlignment)
            End If
            If What2 Is Nothing Then
                If mobjMessageInfo.Texts(1) Is Nothing = False Then
                    AddStatusPanel(mobjMessageInfo.Texts(1), mobjMessageInfo.Alingnments(1))
                End If
            Else
                AddStatusPanel(What2, TextAlignment)
            End If
            If What3 Is Nothing Then
                If mobjMessageInfo.Texts(2) Is Nothing = False Then
                    AddStatusPanel(mobjMessageInfo.Texts(2), mobjMessageInfo.Alingnments(2))
                End If
            Else
                AddStatusPanel(What3, TextAlignment)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: GetMessageInfo
    'Purpose: Saves what the sb holds
    '=====================================================================
    Private Function GetMessageInfo() As MessageInfo
        Try
            Dim pobjMessageInfo As MessageInfo
            ' The arrays have three slots (0 to 2), one per message slot. Slots beyond the current
            ' panel count stay Nothing, which the Message handlers read as nothing to keep. A
            ' fourth panel would index past the end, and that exception goes to RaiseException.
            Dim mstrMessageArray(2) As String
            Dim mhorzAlignmentArray(2) As HorizontalAlignment
            Dim mintCounter As Int16
            Dim pobjStatusBarPanel As StatusBarPanel
            For Each pobjStatusBarPanel In Me.StatusBar1.Panels
                mstrMessageArray(mintCounter) = pobjStatusBarPanel.Text
                mhorzAlignmentArray(mintCounter) = pobjStatusBarPanel.Alignment
                mintCounter = mintCounter + 1
            Next
            pobjMessageInfo.Texts = mstrMessageArray
            pobjMessageInfo.Alingnments = mhorzAlignmentArray
            Return pobjMessageInfo
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    '=====================================================================
    'Method: AddStatusPanel
    '=====================================================================
    Private Sub AddStatusPanel(ByVal What As String, _
                               ByVal TextAlignment As HorizontalAlignment)
        Try
            ' The status bar is enabled even when What is Nothing and no panel is added.
            SetStatusBar()
            ' A Nothing text adds no panel. Spring sizing makes the panels share the bar's width,
            ' and the text is trimmed for both the label and the tooltip.
            If Not (What Is Nothing) Then
                Dim pobjStatusBarPanel As New StatusBarPanel
                pobjStatusBarPanel.Alignment = TextAlignment
                pobjStatusBarPanel.BorderStyle = StatusBarPanelBorderStyle.Sunken
                pobjStatusBarPanel.AutoSize = StatusBarPanelAutoSize.Spring
                pobjStatusBarPanel.ToolTipText = What.Trim
                pobjStatusBarPanel.Text = What.Trim
                StatusBar1.Panels.Add(pobjStatusBarPanel)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: SetStatusBar
    '=====================================================================
    Private Sub SetStatusBar()
        Try
            If mblnStatusFlag = False Then
                If Not StatusBar1.ShowPanels Then
                    StatusBar1.ShowPanels = True
                End If
                If StatusBar1.Visible = False Then
                    StatusBar1.Visible = True
                End If
                If StatusBar1.Enabled = False Then
                    StatusBar1.Enabled = True
                End If
                mblnStatusFlag = True
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: ShowHelp
    '=====================================================================
    Protected Sub ShowHelp()
        Try
            ' Converting ActiveMdiChild to MDIChild throws when the active form is some other
            ' type, and the catch passes that to RaiseException. With no active child nothing is
            ' shown.
            Dim l_i_MDIChild As MDIChild = ActiveMdiChild
            If Not l_i_MDIChild Is Nothing Then
                ' Help is looked up by the child's HelpID, titled with its caption plus " Help",
                ' and uses this form's HelpMediaFileSuffix.
                l_i_MDIChild.HelpMediaShow.Media(l_i_MDIChild.HelpID, l_i_MDIChild.Text & " Help", HelpMediaFileSuffix)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
End Class
End Namespace
