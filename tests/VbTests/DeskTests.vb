Imports System.Reflection
Imports System.Windows.Forms
Imports ValreRa.NetzFrame.Desk

' The desk framework (061) and the programs on it, run as windows under the X display with a
' window manager (Mono raises Activated, where FormZ starts, only on a managed display).

Public Class DeskTests

#Region " The programs' own start code "

    <Fact>
    Public Sub Welcome_LinkOpensTheHomeBrowserFormShowingThePage()
        Using Server As New PageServer("<html><head><title>ValreRa home</title></head><body><p>Welcome home.</p></body></html>")
            Dim strShown As String = Nothing
            ' Main runs on Ui's STA thread. The steps run once its message loop is going, and
            ' every form is closed afterwards so that Main returns.
            Ui.RunProgram(AddressOf ValreRa.NetzFrame.Welcome.Form.Main,
                Sub()
                    Dim Welcome As Form = Ui.WaitForForm(GetType(ValreRa.NetzFrame.Welcome.Form))
                    Dim Link As LinkLabel = Ui.Find(Of LinkLabel)(Welcome)
                    ' OnLinkClicked is protected, so it is called through reflection with the
                    ' first link, raising LinkClicked as a user's click would.
                    GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Link, {New LinkLabelLinkClickedEventArgs(Link.Links(0))})
                    ' Following the link must open a ValreRaHomeBrowserForm in the same process.
                    Dim Home As Form = Ui.WaitForForm(GetType(ValreRaHomeBrowserForm))
                    Ui.WaitFor(Function() Ui.Shown(Home).Contains("Welcome home."))
                    strShown = Ui.Shown(Home)
                End Sub)
            Assert.Contains("ValreRa home", strShown)
            ' The address is lowercased before comparing, so only its letters have to match.
            ' Single requires exactly one request.
            Assert.Equal("http://www.valrera.example/", Server.Requests.Single().ToLower())
        End Using
    End Sub

    <Fact>
    Public Sub DatabaseSupport_BrowserGoesToThePage()
        Using Server As New PageServer("<html><head><title>Database support</title></head><body><ul><li>MariaDB</li><li>PostgreSQL</li></ul></body></html>")
            Dim strShown As String = Nothing
            Ui.RunProgram(AddressOf ValreRa.NetzFrame.Docs.DatabaseSupportForm.Main,
                Sub()
                    Dim Docs As Form = Ui.WaitForForm(GetType(ValreRa.NetzFrame.Docs.DatabaseSupportForm))
                    Ui.WaitFor(Function() Ui.Shown(Docs).Contains("PostgreSQL"))
                    strShown = Ui.Shown(Docs)
                End Sub)
            ' The browser shows the title, a blank line, then one list item per line.
            Assert.Contains("Database support" & vbLf & vbLf & "MariaDB" & vbLf & "PostgreSQL", strShown)
            ' The space in the page name is sent as %20.
            Assert.Equal("http://www.help-docs.example/netzframe/docs/Data.base%20support.htm", Server.Requests.Single())
        End Using
    End Sub

#End Region

#Region " SDIForm: state loaded on the first activation, saved on close "

    ''' <summary>
    ''' StateForm records what the SDIForm state events see, so the test can check when state is
    ''' loaded.
    ''' </summary>
    Private Class StateForm : Inherits SDIForm
        ''' <summary>
        ''' ChangedAfterLoad starts True, so the False asserted later also proves that SetWinGUI
        ''' ran.
        ''' </summary>
        Public Loaded As String, ChangedAfterLoad As Boolean = True
        Public Sub New(ByVal Location As String)
            MyBase.New(Location)
        End Sub
        ''' <summary>
        ''' SetState records the saved Value and counts loads. Val("") is 0, so the first load
        ''' writes "1" and the second writes "2".
        ''' </summary>
        Private Sub Me_SetState() Handles Me.SetState
            Loaded = State.Str("Test", "Value")
            State.Str("Test", "Loads") = CStr(Val(State.Str("Test", "Loads")) + 1)
        End Sub
        ''' <summary>
        ''' SetWinGUI records State.Changed at that point, after SetState has already written Loads.
        ''' </summary>
        Private Sub Me_SetWinGUI() Handles Me.SetWinGUI
            ChangedAfterLoad = State.Changed
        End Sub
    End Class

    <Fact>
    Public Sub SDIForm_LoadsStateOnFirstActivationAndWritesItOnClose()
        Dim strDir As String = NewFolder()
        Dim First As StateForm = Nothing, Second As StateForm = Nothing
        Ui.Run(Sub()
                   First = New StateForm(strDir)
                   Ui.ShowAndActivate(First)
                   ' The value is set after the first activation, so only saving on close can
                   ' carry it to the second form.
                   First.State.Str("Test", "Value") = "kept"
                   First.Close()
                   Second = New StateForm(strDir)
                   Ui.ShowAndActivate(Second)
                   Second.Close()
               End Sub)
        ' An empty folder gives the first form an empty Value.
        Assert.Equal("", First.Loaded)
        ' State.Changed reads False in SetWinGUI even though SetState had just written Loads.
        Assert.False(First.ChangedAfterLoad)
        Assert.Equal("kept", Second.Loaded)
        ' The second form loaded the 1 that the first form saved on close and wrote 2.
        Assert.Equal("2", Second.State.Str("Test", "Loads"))
    End Sub

#End Region

#Region " StateMDIParent and OCAStateMDIChild: the Yes/No/Cancel save prompt "

    Private Class StateParent : Inherits StateMDIParent
        Public Sub New(ByVal Location As String)
            MyBase.New(Location)
        End Sub
        ''' <summary>
        ''' The second argument is OpenOnce, here False, so every child opens.
        ''' </summary>
        Public Sub Open(ByVal Child As OCAStateMDIChild)
            ShowChildForm(Child, False)
        End Sub
    End Class

    Private Class StateChild : Inherits OCAStateMDIChild
        Public Sub New(ByVal Location As String)
            MyBase.New(Location)
        End Sub
        ''' <summary>
        ''' Edits go to the state named "Client", which the save prompt and the final MultiState
        ''' read concern.
        ''' </summary>
        Public Sub Edit(ByVal Value As String)
            State("Client").Str("Test", "Value") = Value
        End Sub
    End Class

    ''' <summary>Edits the child's Client state, closes it and answers the save prompt with Button.</summary>
    Private Shared Function CloseAnswering(ByVal Parent As StateParent, ByVal Location As String, ByVal Value As String, ByVal Button As String) As StateChild
        ' Every call opens a new child on the same folder, so all three children share one saved
        ' state.
        Dim Child As New StateChild(Location)
        Parent.Open(Child)
        Ui.WaitFor(Function() Child.Visible)
        Child.Edit(Value)
        ' Closing a child with changes shows a SaveChangesForm as an MDI child of the parent
        ' instead of closing at once.
        Child.Close()
        ' FirstOrDefault gives Nothing until the prompt is visible, which keeps WaitFor polling.
        Dim Prompt As Form = Ui.WaitFor(Function() Parent.MdiChildren.FirstOrDefault(Function(f) TypeOf f Is SaveChangesForm AndAlso f.Visible))
        Ui.Find(Of Button)(Prompt, Function(b) b.Text = Button).PerformClick()
        ' Waiting for the prompt to be disposed makes sure the answer has been handled before the
        ' next child opens.
        Ui.WaitFor(Function() Prompt.IsDisposed)
        Return Child
    End Function

    <Fact>
    Public Sub StateMDIParent_SavePrompt_YesWritesNoDropsCancelKeepsTheChildOpen()
        Dim strDir As String = NewFolder()
        Dim Yes, No, Cancel As StateChild
        Ui.Run(Sub()
                   Dim Parent As New StateParent(strDir)
                   Ui.ShowAndActivate(Parent)
                   Yes = CloseAnswering(Parent, strDir, "saved", "&Yes")
                   No = CloseAnswering(Parent, strDir, "dropped", "&No")
                   ' Cancel answers the prompt but keeps this child open with its edit still
                   ' pending.
                   Cancel = CloseAnswering(Parent, strDir, "pending", "&Cancel")
                   ' Yes and No both let their children close, and Cancel must not.
                   Ui.WaitFor(Function() Yes.IsDisposed AndAlso No.IsDisposed)
                   Assert.False(Cancel.IsDisposed)
                   Assert.Contains(Cancel, Parent.MdiChildren)
                   ' The Cancel child is set back to "saved" before the parent is disposed. The
                   ' folder must then hold "saved", which would be lost if No's "dropped" had been
                   ' written after it.
                   Cancel.Edit("saved")
                   Parent.Dispose()
               End Sub)
        ' A new MultiState reads the folder as written after the parent was disposed.
        Assert.Equal("saved", New ValreRa.NetzFrame.Data.HardDrive.MultiState(strDir).State("Client").Str("Test", "Value"))
    End Sub

#End Region

#Region " MDIParent: child forms in the Window menu "

    Private Class Frame : Inherits MDIParent
        Public Sub New()
            MyBase.New()
            ' The menus are added as Help then File. The assertion below expects File, Window,
            ' Help after AddWindowsMenu.
            Me.Menu = New MainMenu(New MenuItem() {New MenuItem("&Help"), New MenuItem("&File")})
            AddWindowsMenu(True)
        End Sub
        Public Sub Open(ByVal Child As MDIChild, ByVal OpenOnce As Boolean)
            ShowChildForm(Child, OpenOnce)
        End Sub
    End Class

    Private Class Child : Inherits MDIChild
        Public Sub New(ByVal Title As String)
            MyBase.New()
            ' Both the name and the title are the given text. The assertions below show that
            ' ShowChildForm appends ".n" to the name.
            Me.Name = Title
            Me.Text = Title
        End Sub
    End Class

    <Fact>
    Public Sub MDIParent_ListsItsChildFormsInTheWindowMenu()
        Dim astrMenus As String() = Nothing, astrWindows As String() = Nothing, astrNames As String() = Nothing
        Ui.Run(Sub()
                   Dim Parent As New Frame()
                   Ui.ShowAndActivate(Parent)
                   ' Opened without OpenOnce, this child becomes "Orders.1".
                   Parent.Open(New Child("Orders"), False)
                   Parent.Open(New Child("Customers"), True)
                   ' With OpenOnce this finds the open "Orders.1", so no third child is added.
                   Parent.Open(New Child("Orders"), True)
                   ' Open once finds a child by its whole name: "Orders" is not "Order".
                   Parent.Open(New Child("Order"), True)
                   ' DoEvents lets the opened children and the menu changes settle before they are
                   ' read.
                   Application.DoEvents()
                   astrMenus = Parent.Menu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray()
                   Dim WindowMenu As MenuItem = Parent.Menu.MenuItems.Cast(Of MenuItem).First(Function(m) m.MdiList)
                   ' OnInitMenuPopup is called through reflection to fill the MdiList menu as
                   ' opening it would.
                   GetType(MenuItem).GetMethod("OnInitMenuPopup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(WindowMenu, {EventArgs.Empty})
                   astrWindows = WindowMenu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray()
                   astrNames = Parent.MdiChildren.Select(Function(f) f.Name).ToArray()
                   Parent.Dispose()
               End Sub)
        Assert.Equal({"&File", "&Window", "&Help"}, astrMenus)
        ' Only three children remain: the second "Orders" was not added, and "Order" got the next
        ' number.
        Assert.Equal({"Orders.1", "Customers.2", "Order.3"}, astrNames)
        ' Only the end of each Window menu text is checked; whatever comes before the title is
        ' not.
        Assert.Contains(astrWindows, Function(t) t.EndsWith("Orders"))
        Assert.Contains(astrWindows, Function(t) t.EndsWith("Customers"))
    End Sub

#End Region

#Region " Controls0: validation of the required controls "

    <Fact>
    Public Sub ValidatingControlsManager_CompletesWhenEveryRequiredControlIsValidated()
        Dim intCompleted As Integer, strError As String = Nothing
        Ui.Run(Sub()
                   Dim Host As New Form()
                   Dim Manager As New ValreRa.NetzFrame.Desk.Controls0.ValidatingControlsManager()
                   AddHandler Manager.RequiredValidationsComplete, Sub() intCompleted += 1
                   Dim Boxes As New List(Of ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox)
                   ' The pattern is required, optional, required; only the two required boxes
                   ' should count toward completion.
                   For Each blnRequired As Boolean In {True, False, True}
                       Dim Box As New ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox()
                       Box.Caption = "Name" : Box.IsRequired = blnRequired : Box.IsOptional = Not blnRequired
                       ' The boxes are stacked 50 pixels apart so they do not overlap inside the
                       ' 320x160 manager.
                       Box.Top = Boxes.Count * 50
                       ' Only the last error message is kept.
                       AddHandler Box.ExceptionMessage, Sub(m, t) strError = m & " " & t.ToString
                       Manager.Controls.Add(Box) : Boxes.Add(Box)
                   Next
                   Manager.Size = New Drawing.Size(320, 160)
                   Dim Other As New Button With {.Top = 170}
                   Host.Controls.Add(Manager) : Host.Controls.Add(Other)
                   Ui.ShowAndActivate(Host)
                   Ui.Find(Of TextBox)(Boxes(0)).Focus() : Application.DoEvents()
                   ' An empty required box does not let the focus go, and says why.
                   Ui.Find(Of TextBox)(Boxes(1)).Focus() : Application.DoEvents()
                   ' Focus stayed on the first box because it is required and empty.
                   Assert.True(Ui.Find(Of TextBox)(Boxes(0)).Focused)
                   Assert.Equal(0, intCompleted)
                   ' Every box gets text and then the focus, so moving on from each one validates
                   ' the box before it.
                   For Each Box In Boxes
                       Box.Text = "Jo"
                       Ui.Find(Of TextBox)(Box).Focus() : Application.DoEvents()
                   Next
                   ' Moving the focus to the button outside validates the last box, which
                   ' completes the required set.
                   Other.Focus() : Application.DoEvents()
                   Host.Dispose()
               End Sub)
        Assert.Equal("Name is required. ValidationError", strError)
        ' The event must be raised exactly once, after every required box has been validated.
        Assert.Equal(1, intCompleted)
    End Sub

#End Region

End Class

''' <summary>
''' Runs windows on an STA thread of their own, with the message loop pumped while waiting.
''' </summary>
Friend Module Ui

    ''' <summary>
    ''' Run executes Body on a new STA thread, which Windows Forms needs, waits up to 120 s for it,
    ''' then rethrows any failure on the test thread.
    ''' </summary>
    Public Sub Run(ByVal Body As Action)
        Dim Failure As Exception = Nothing
        Dim Thread As New Threading.Thread(Sub()
                                               Try
                                                   Body()
                                               Catch ex As Exception
                                                   Failure = ex
                                               End Try
                                           End Sub)
        Thread.SetApartmentState(Threading.ApartmentState.STA)
        Thread.Start()
        ' If the thread is still running after 120 s, this assertion fails the test instead of
        ' letting it hang.
        Assert.True(Thread.Join(120000), "The windows did not close.")
        ' The message is kept and the original exception is kept as the inner exception.
        If Failure IsNot Nothing Then Throw New Exception(Failure.Message, Failure)
    End Sub

    ''' <summary>Runs a program's Main; Steps runs inside its message loop, then every window is closed, so Main must return.</summary>
    Public Sub RunProgram(ByVal Main As Action, ByVal Steps As Action)
        ' Failures in Steps are caught inside Tick, so the forms are still closed and Main
        ' returns. They are rethrown here.
        Dim Failure As Exception = Nothing
        Run(Sub()
                ' Mono drops a timer started on a thread that has no message queue yet; a window
                ' handle gives the thread its queue.
                Dim hndQueue As IntPtr = New Control().Handle
                ' The timer starts before Main and first ticks 50 ms later, by which time Main's
                ' message loop is running.
                Dim Timer As New Timer With {.Interval = 50}
                AddHandler Timer.Tick, Sub()
                                           ' Stopping the timer first means Tick does not fire
                                           ' again while Steps pumps messages through WaitFor or
                                           ' DoEvents.
                                           Timer.Stop()
                                           Try
                                               Steps()
                                           Catch ex As Exception
                                               Failure = ex
                                           End Try
                                           ' The open forms are copied to an array, newest first,
                                           ' before closing, since closing a form changes
                                           ' Application.OpenForms.
                                           For Each Open As Form In Application.OpenForms.Cast(Of Form).Reverse().ToArray()
                                               Open.Close()
                                           Next
                                       End Sub
                Timer.Start()
                ' Main blocks in its message loop until the Tick handler closes its forms.
                Main()
            End Sub)
        If Failure IsNot Nothing Then Throw New Exception(Failure.Message, Failure)
    End Sub

    ''' <summary>
    ''' WaitFor polls every 20 ms while pumping messages. Nothing or False counts as not yet, and
    ''' the first other value is returned. A timeout, 20 s by default, fails the test.
    ''' </summary>
    Public Function WaitFor(Of T)(ByVal Condition As Func(Of T), Optional ByVal Milliseconds As Integer = 20000) As T
        Dim Watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Dim Result As T = Condition()
        ' For Boolean results Equals(False) detects False. For reference types Nothing detects a
        ' miss. Any other value, such as an Integer 0, counts as found.
        Do While (Result Is Nothing OrElse Result.Equals(False)) AndAlso Watch.ElapsedMilliseconds < Milliseconds
            Application.DoEvents()
            Threading.Thread.Sleep(20)
            Result = Condition()
        Loop
        Assert.False(Result Is Nothing OrElse Result.Equals(False), "Waited in vain.")
        Return Result
    End Function

    ''' <summary>
    ''' Only a visible form of exactly this type counts, not a subclass of it.
    ''' </summary>
    Public Function WaitForForm(ByVal FormType As Type) As Form
        Return WaitFor(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType() Is FormType AndAlso f.Visible))
    End Function

    ''' <summary>Shows the form and waits for the window manager to activate it (FormZ starts then).</summary>
    Public Sub ShowAndActivate(ByVal Form As Form)
        ' The handler is added before Show, so an activation raised during Show is not missed.
        Dim blnActivated As Boolean
        AddHandler Form.Activated, Sub() blnActivated = True
        Form.Show()
        WaitFor(Function() blnActivated)
        ' DoEvents lets the handlers of the activation finish before the caller goes on.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The search goes depth first: each child is checked, then its descendants, before the next
    ''' child. It returns the first match, or Nothing when there is none.
    ''' </summary>
    Public Function Find(Of T As Control)(ByVal Parent As Control, Optional ByVal Match As Func(Of T, Boolean) = Nothing) As T
        For Each Child As Control In Parent.Controls
            If TypeOf Child Is T AndAlso (Match Is Nothing OrElse Match(CType(Child, T))) Then Return CType(Child, T)
            Dim Found As T = Find(Of T)(Child, Match)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    ''' <summary>The text that the browser in the form shows.</summary>
    Public Function Shown(ByVal Form As Form) As String
        ' The page text is read from the RichTextBox inside the form's AxWebBrowser.
        Return Find(Of RichTextBox)(Find(Of AxSHDocVw.AxWebBrowser)(Form)).Text
    End Function

End Module

''' <summary>
''' A web proxy on loopback that answers each page with what the test gives for its address (every
''' page the same HTML, or the files of a folder) and records the addresses asked for; the
''' process's default proxy points at it while it lives.
''' </summary>
Friend Class PageServer
    Implements IDisposable

    ''' <summary>
    ''' The listener thread adds addresses while test code reads them, so a concurrent queue is
    ''' used.
    ''' </summary>
    Public ReadOnly Requests As New Collections.Concurrent.ConcurrentQueue(Of String)
    Public ReadOnly Address As String
    ''' <summary>
    ''' Port 0 lets the system choose a free port, and Address is then built from that port.
    ''' </summary>
    Private ReadOnly mobjListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
    ''' <summary>
    ''' The proxy is captured at construction so that Dispose can restore it.
    ''' </summary>
    Private ReadOnly mobjOldProxy As Net.IWebProxy = Net.WebRequest.DefaultWebProxy

    Public Sub New(ByVal Html As String)
        ' Every address gets the same page, encoded as UTF-8.
        Me.New(Function(Url) Text.Encoding.UTF8.GetBytes(Html))
    End Sub

    ''' <param name="Page">The body of the page at an address, or Nothing where there is none.</param>
    Public Sub New(ByVal Page As Func(Of String, Byte()))
        mobjListener.Start()
        Address = "http://127.0.0.1:" & CType(mobjListener.LocalEndpoint, Net.IPEndPoint).Port.ToString()
        ' This changes only this process's default proxy. Child processes are pointed at Address
        ' through http_proxy.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy(Address)
        Dim Thread As New Threading.Thread(Sub()
                                               Try
                                                   Do
                                                       ' Each connection is treated as one HTTP/1.0
                                                       ' request, and the connection is closed once the
                                                       ' answer is written.
                                                       Using Client As Net.Sockets.TcpClient = mobjListener.AcceptTcpClient(), Stream As Net.Sockets.NetworkStream = Client.GetStream()
                                                           Dim Reader As New IO.StreamReader(Stream)
                                                           Dim Url As String = Reader.ReadLine().Split(" "c)(1)
                                                           Requests.Enqueue(Url)
                                                           ' The headers are skipped up to the blank line. At
                                                           ' the end of the stream ReadLine gives Nothing,
                                                           ' which Visual Basic treats as equal to "", so the
                                                           ' loop also stops there.
                                                           Do While Reader.ReadLine() <> ""
                                                           Loop
                                                           Dim abytBody As Byte() = Page(Url)
                                                           ' A body of Nothing gives a 404 with Content-Length
                                                           ' 0. If(abytBody, {}) supplies the empty array whose
                                                           ' length is used.
                                                           Dim abytHead As Byte() = Text.Encoding.ASCII.GetBytes(If(abytBody Is Nothing, "HTTP/1.0 404 Not Found", "HTTP/1.0 200 OK") & vbCrLf & "Content-Type: text/html; charset=utf-8" & vbCrLf & "Content-Length: " & If(abytBody, {}).Length & vbCrLf & vbCrLf)
                                                           Stream.Write(abytHead, 0, abytHead.Length)
                                                           If abytBody IsNot Nothing Then Stream.Write(abytBody, 0, abytBody.Length)
                                                       End Using
                                                   Loop
                                               Catch ex As Exception
                                                   ' The listener was stopped.
                                               End Try
                                           End Sub)
        ' A background thread does not keep the process alive after the tests end.
        Thread.IsBackground = True
        Thread.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener makes the blocked AcceptTcpClient throw, which ends the thread.
        ' The proxy is then restored.
        mobjListener.Stop()
        Net.WebRequest.DefaultWebProxy = mobjOldProxy
    End Sub

End Class
