Imports System.Windows.Forms
Imports ValreRa.AlbeMex.Admin.Interface

''' <summary>
''' The AlbeMex Administrator desk, opened as WebzDesk opens an MDIParent, against the
''' AlbeMex service under mono-service (see AlbeMexService), in windows under the X display.
''' </summary>
<Trait("Run", "NetworkNamespace")> Public Class AdminDeskTests

    ''' <summary>
    ''' Depth first: each item is tested before its own submenu, and the first match in menu order
    ''' wins. Every '&amp;' is removed from the caption first, so '&amp;Settings' matches
    ''' 'Settings'. A MenuItem is itself a Menu, so it can be passed as the next parent; no match
    ''' gives Nothing.
    ''' </summary>
    Private Shared Function MenuItemNamed(ByVal Menu As Menu, ByVal Text As String) As MenuItem
        For Each Item As MenuItem In Menu.MenuItems
            If Item.Text.Replace("&", "") = Text Then Return Item
            Dim Found As MenuItem = MenuItemNamed(Item, Text)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Ten rounds of DoEvents with 20 ms sleeps, about 200 ms in all, so messages queued by a
    ''' click, a focus change or a new window are handled before the caller reads the forms.
    ''' </summary>
    Private Shared Sub Pump()
        For i As Integer = 1 To 10 : Application.DoEvents() : Threading.Thread.Sleep(20) : Next
    End Sub

    ''' <summary>
    ''' Matches the control's Name, not its Text, so boxes such as TextBox1 that show no caption can
    ''' be found.
    ''' </summary>
    Private Shared Function Named(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return Ui.Find(Of T)(Parent, Function(c) c.Name = Name)
    End Function

    ''' <summary>
    ''' Returns the desk's active MDI child after the click; callers of items that open nothing,
    ''' such as Clear List, drop it. A caption with no match makes PerformClick fail on Nothing.
    ''' </summary>
    Private Shared Function Click(ByVal Desk As Form, ByVal Item As String) As Form
        MenuItemNamed(Desk.Menu, Item).PerformClick() : Pump()
        Return Desk.ActiveMdiChild
    End Function

    ''' <summary>The text of the error windows that the desk shows.</summary>
    Private Shared Function Errors(ByVal Desk As Form) As String
        ' Joins with '|' the text box contents of every open ErrorForm; with no error window the
        ' result is '', which the first test expects after Settings OK.
        Return String.Join("|", Desk.MdiChildren.OfType(Of ValreRa.NetzFrame.Desk.ErrorForm).Select(Function(f) Ui.Find(Of TextBoxBase)(f)?.Text))
    End Function

    ''' <summary>The error report that Xception.Handler last wrote (see ErrorReport), taken away.</summary>
    Private Shared Function Reported() As String
        If Not IO.File.Exists(ErrorReport.PathFileName) Then Return ""
        Reported = ErrorReport.Read()
        ' Deleting the file after reading means each call sees only reports written since the one
        ' before; the first test calls it right after connecting to discard anything from startup.
        IO.File.Delete(ErrorReport.PathFileName)
    End Function

    ''' <summary>Picks an item from the combo box's list with the mouse, as its user does.</summary>
    Friend Shared Sub Choose(ByVal Box As ComboBox, ByVal Item As String)
        Box.DroppedDown = True : Pump()
        ' Rows are counted from just below the box, aiming at the middle of the row: with Height
        ' 21, ItemHeight 13 and index 2 the point is 21 + 26 + 6 = 53 px down and 10 px in. This
        ' holds only while the list opens downward unscrolled; an item not in the list gives index
        ' -1, a point on the box itself.
        Dim Point As Drawing.Point = Box.PointToScreen(New Drawing.Point(10, Box.Height + Box.ItemHeight * Box.Items.IndexOf(Item) + Box.ItemHeight \ 2))
        ' xdotool moves the real pointer to that screen point and clicks, under the X display;
        ' WaitForExit holds until it has done so, then Pump lets the box handle the click.
        Diagnostics.Process.Start("xdotool", "mousemove " & Point.X & " " & Point.Y & " click 1").WaitForExit() : Pump()
    End Sub

    Private Shared Sub MouseUp(ByVal List As Control)
        ' Setting SelectedIndex raises no mouse event, so this invokes the protected OnMouseUp by
        ' reflection with a left-button, one-click event at (5, 5), running whatever handles
        ' MouseUp on the list.
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(List, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
    End Sub

    Private Shared Sub Press(ByVal Parent As Control, ByVal Text As String)
        ' '&' is removed from both the button's text and the wanted text, so either form matches;
        ' a text with no button makes PerformClick fail on Nothing.
        Ui.Find(Of Button)(Parent, Function(b) b.Text.Replace("&", "") = Text.Replace("&", "")).PerformClick() : Pump()
    End Sub

    ''' <summary>
    ''' Opens the desk with no connection settings of its own, and connects it to the service on
    ''' loopback through the Options window it opens, as its administrator does.
    ''' </summary>
    Private Shared Function OpenAndConnect() As Form
        ' The three proxy sections are deleted and written to disk before the desk is built, so it
        ' finds no connection settings and opens Options by itself, as the next assert requires.
        Dim objState As New ValreRa.NetzFrame.Data.HardDrive.State(ValreRa.NetzFrame.Assembly.Local.Location)
        For Each strSection As String In {"TwoProxy", "Proxy1", "Proxy2"}
            objState.Delete(strSection)
        Next
        objState.WriteToDisk()
        Dim Desk As New ValreRa.AlbeMex.Server.Admin.Desk.Frame()
        Ui.ShowAndActivate(Desk) : Pump()
        Dim Options As Form = Desk.ActiveMdiChild
        Assert.Equal("Options - Settings", Options.Text)
        Dim Host As TextBox = Named(Of TextBox)(Options, "TextBox1")
        Host.Focus() : Host.Text = "127.0.0.1"
        ' Focus goes to TextBox2 and back before the pump, so whatever the window does when Host
        ' loses focus runs with the new text.
        Named(Of TextBox)(Options, "TextBox2").Focus() : Host.Focus() : Pump()
        Press(Options, "&Test Connection")
        Return Desk
    End Function

    ''' <summary>The server's machine name, as the service manager (048) writes it.</summary>
    Private Shared Sub ServerMachine(ByVal Admin As WWD_Administration)
        Dim objServerState As ValreRa.NetzFrame.Data.HardDrive.State = Admin.StateFromServer
        objServerState.Str("Server", "MachineDomainName", "-1", True) = "server.example"
        ' The edited State goes back through the property with WriteToDisk at its default True;
        ' the registration and payment of the second test then carry
        ' @pComputerMachineDomainName=server.example.
        Admin.StateFromServer = objServerState
    End Sub

    <Fact>
    Public Sub AdminDesk_ConnectsAndAdministersTheServiceChannelsKeysMessagesAndSettings()
        Dim strErrors As String = Nothing
        Using Service As New AlbeMexService, Channels As New ChannelsOfTheTest
            Dim objAdmin As WWD_Administration = Service.Admin()
            objAdmin.ReceivedWrongKey("NoSuchKey")
            Dim strTitle As String = Nothing, strKeys As String = Nothing, booOpen, booClosed, booReopened As Boolean, strTest As String = Nothing, strReport As String = Nothing
            Dim strNewKeyType As String = Nothing, strWrongKeys As String = Nothing, strCleared As String = Nothing, strMessages As String = Nothing, strNoKey As String = Nothing, strClosed As String = Nothing
            ' The UI steps only fill the locals above; every assert runs after Ui.Run returns, so
            ' a step that never ran leaves its local Nothing and fails its assert.
            Ui.Run(Sub()
                       Dim Desk As Form = OpenAndConnect()
                       strTitle = Desk.Text
                       ' Throws away any error report from opening and connecting, so the later
                       ' check covers only the Connections steps.
                       Reported()

                       Dim Connections As Form = Click(Desk, "Connections")
                       Dim Keys As CheckedListBox = Ui.Find(Of CheckedListBox)(Connections)
                       strKeys = String.Join(",", Keys.CheckedItems.Cast(Of Object))
                       Dim Channel As Control = Ui.Find(Of ValreRa.AlbeMex.Admin.Desk.Controls.WWDChannelControl)(Connections)
                       Named(Of TextBox)(Channel, "TextBox1").Text = AlbeMexService.HTTPPort.ToString()
                       Press(Channel, "O&pen")
                       booOpen = AlbeMexService.Listening(AlbeMexService.HTTPPort)
                       Dim Logon As Control = Ui.Find(Of ValreRa.NetzFrame.Desk.Controls1.DBLogon)(Connections)
                       ' All four logon boxes are filled before any key is chosen, so Test
                       ' Connection fails with 'AlbeMex Key required.' and the logon's button
                       ' reads Failed.
                       For Each strBox As String In {"TextBox1", "TextBox2", "TextBox3", "TextBox4"}
                           Named(Of TextBox)(Logon, strBox).Text = "valrera"
                       Next
                       Press(Connections, "&Test Connection")
                       strNoKey = Ui.Find(Of Button)(Logon).Text & ": " & Errors(Desk).TrimEnd()
                       Desk.MdiChildren.OfType(Of ValreRa.NetzFrame.Desk.ErrorForm).ToList().ForEach(Sub(f) f.Close()) : Pump()
                       ' Choosing key 0 and raising MouseUp picks the key as a click would;
                       ' TextBox4 is then set to 'valrera' again, the value the final assert
                       ' expects as the stored Password.
                       Keys.SelectedIndex = 0
                       MouseUp(Keys)
                       Named(Of TextBox)(Logon, "TextBox4").Text = "valrera"
                       Press(Connections, "&Test Connection")
                       strTest = Ui.Find(Of Button)(Connections, Function(b) b.Text = "Succeeded" OrElse b.Text = "Failed")?.Text
                       Keys.SetItemChecked(0, False) : Pump()
                       Press(Connections, "&Apply")
                       Press(Channel, "C&lose")
                       booClosed = Not AlbeMexService.Listening(AlbeMexService.HTTPPort)
                       Press(Channel, "O&pen")
                       booReopened = objAdmin.HTTPChannelIsOpen
                       Press(Connections, "&New")
                       MouseUp(Keys)
                       Dim ServerType As ComboBox = Ui.Find(Of ComboBox)(Ui.Find(Of ValreRa.NetzFrame.Desk.Controls1.DBLogonWithDBType)(Connections))
                       Choose(ServerType, "MySQL Server")
                       strNewKeyType = ServerType.Text
                       ' Must be '': no error report was written from the first Reported call to
                       ' here.
                       strReport = Reported()

                       Dim WrongKeys As Form = Click(Desk, "List")
                       Press(WrongKeys, "&Refresh")
                       strWrongKeys = Ui.Find(Of TextBoxBase)(WrongKeys).Text
                       Click(Desk, "Clear List")
                       Press(WrongKeys, "&Refresh")
                       strCleared = Ui.Find(Of TextBoxBase)(WrongKeys).Text
                       Dim Messages As Form = Click(Desk, "Messages")
                       Press(Messages, "&Refresh")
                       strMessages = Ui.Find(Of TextBoxBase)(Messages).Text

                       Dim Options As Form = Click(Desk, "Settings")
                       Ui.Find(Of TabControl)(Options).SelectedIndex = 1 : Pump()
                       Dim Computer As TextBox = Named(Of TextBox)(Options, "TextBox3")
                       ' Focus moves to TextBox4 before OK, so the edit has left its box as a
                       ' user's would; the value is later asserted in the server's State under
                       ' AdminOptionsForm, not the local one.
                       Computer.Focus() : Computer.Text = "alerts-pc" : Named(Of TextBox)(Options, "TextBox4").Focus() : Pump()
                       Press(Options, "&OK")
                       strErrors = Errors(Desk)
                       strClosed = "OK:" & Options.IsDisposed
                       Options = Click(Desk, "Settings")
                       Dim Host As TextBox = Named(Of TextBox)(Options, "TextBox1")
                       Host.Focus() : Host.Text = "h.example" : Named(Of TextBox)(Options, "TextBox2").Focus() : Pump()
                       Press(Options, "&Cancel")
                       strClosed &= " Cancel:" & Options.IsDisposed
                       Options = Click(Desk, "Settings")
                       Host = Named(Of TextBox)(Options, "TextBox1")
                       ' Here the edit stays in the focused box and the window is closed with its
                       ' X; Yes in the save prompt writes it, and a State read anew from disk
                       ' shows localhost.
                       Host.Focus() : Host.Text = "localhost" : Pump()
                       Options.Close() : Pump()
                       Press(Ui.WaitFor(Function() Desk.MdiChildren.OfType(Of ValreRa.NetzFrame.Desk.SaveChangesForm).FirstOrDefault(Function(f) f.Visible)), "&Yes")
                       strClosed &= " X,Yes:" & Options.IsDisposed & "," & New ValreRa.NetzFrame.Data.HardDrive.State(ValreRa.NetzFrame.Assembly.Local.Location).Str("TwoProxy", "Proxy1_DomainHost")
                       ' An edit left in the focused box of a fresh Options window is asked for when the desk closes. The
                       ' window that the desk opened at its start asks, and Yes writes the edit and closes it; the desk stays.
                       ' The fresh window, with an empty HTTPS Port, then closes with the desk.
                       Options = Click(Desk, "Settings")
                       Host = Named(Of TextBox)(Options, "TextBox1")
                       Host.Focus() : Host.Text = "10.1.2.3" : Pump()
                       Desk.Close() : Pump()
                       Press(Ui.WaitFor(Function() Desk.MdiChildren.OfType(Of ValreRa.NetzFrame.Desk.SaveChangesForm).FirstOrDefault(Function(f) f.Visible)), "&Yes")
                       strClosed &= " Desk,Yes:" & Desk.IsDisposed
                       ' Close All asks each window once: the fresh window, whose focused TCP Port is not a number, stays.
                       Dim Port As TextBox = Named(Of TextBox)(Options, "TextBox2")
                       Dim strPort As String = Port.Text
                       Port.Focus() : Port.Text = "x" : Pump()
                       Click(Desk, "Close All")
                       strClosed &= " Close All:" & String.Join(",", Desk.MdiChildren.Select(Function(f) f.Text))
                       ' Restoring the port lets the last Desk.Close dispose the desk, which the
                       ' string records as Desk:True.
                       Port.Text = strPort
                       Desk.Close() : Pump()
                       strClosed &= " Desk:" & Desk.IsDisposed
                       Desk.Dispose()
                   End Sub)
            ' '1[12][0-9]' accepts 110 to 129 days left, so the title matches a fresh trial
            ' without an exact count.
            Assert.Matches("^AlbeMex : Administrator \[ 120 Day Trial Server - 1[12][0-9] Days Left \]$", strTitle)
            Assert.Equal(AlbeMexService.Key, strKeys)
            Assert.True(booOpen)
            Assert.Equal("Failed: AlbeMex Key required.", strNoKey)
            Assert.Equal("Succeeded", strTest)
            Assert.False(objAdmin.WWDConnection(AlbeMexService.Key).DBConnectConfig.Enabled)
            Assert.Equal("valrera", objAdmin.WWDConnection(AlbeMexService.Key).DBConnectConfig.Password)
            Assert.True(booClosed)
            Assert.True(booReopened)
            Assert.Equal("MySQL Server", strNewKeyType)
            Assert.True(strReport = "", strReport)
            Assert.Contains("Wrong Key Sent : NoSuchKey", strWrongKeys)
            Assert.Contains("No wrong AlbeMex Keys have been received.", strCleared)
            Assert.Contains("OK", strMessages)
            Assert.Equal("alerts-pc", objAdmin.StateFromServer.Str("AdminOptionsForm", "TextBox3_Text", ""))
            Assert.Equal("", strErrors)
            Assert.Equal("OK:True Cancel:True X,Yes:True,localhost Desk,Yes:False Close All:Options - Settings Desk:True", strClosed)
            Assert.Equal("10.1.2.3", New ValreRa.NetzFrame.Data.HardDrive.State(ValreRa.NetzFrame.Assembly.Local.Location).Str("TwoProxy", "Proxy1_DomainHost"))
        End Using
    End Sub

    ''' <summary>
    ''' Registering the server and buying through the desk go to the vendor's host (its stand-in),
    ''' which refuses both: the server stays on its trial. PayDesk's privacy link opens the desk's
    ''' privacy page.
    ''' </summary>
    <Fact>
    Public Sub AdminDesk_RegisterAndBuyAreRefusedByTheVendorAndTheTrialStays()
        Using Service As New AlbeMexService, Channels As New ChannelsOfTheTest
            ' Gives the server a machine name, which both procedures asserted below must carry.
            ServerMachine(Service.Admin())
            Dim objHost As PayHostRunner = PayDeskTests.StartPayHost()
            Dim strRegistration As String = Nothing, strPayDesk As String = Nothing, strTitle As String = Nothing, strPrivacy As String = Nothing
            ' The asserts sit inside the Try, so the pay host is stopped in Finally whether they
            ' pass or not.
            Try
                Ui.Run(Sub()
                           Dim Desk As Form = OpenAndConnect()
                           Dim Options As Form = Click(Desk, "Settings")
                           ' Tab 2 is the registration page; Label5 is read for the registration
                           ' status after Register.
                           Ui.Find(Of TabControl)(Options).SelectedIndex = 2 : Pump()
                           Named(Of TextBox)(Options, "TextBox8").Text = "admin@example.com"
                           Press(Options, "&Register")
                           strRegistration = Named(Of Label)(Options, "Label5").Text
                           Click(Desk, "Buy Products and Services")
                           Dim PayDesk As Form = Desk.MdiChildren.OfType(Of ValreRa.PayDesk.User.Desk.MDIChild).Single()
                           strPayDesk = PayDesk.Text
                           Dim Pay As ValreRa.PayDesk.User.Desk.Controls.CreditCardPaymentControl = Ui.Find(Of ValreRa.PayDesk.User.Desk.Controls.CreditCardPaymentControl)(PayDesk)
                           Using Page As New PageServer("<html><head><title>Privacy policy</title></head><body><p>Nothing is kept.</p></body></html>")
                               Dim Link As LinkLabel = Ui.Find(Of LinkLabel)(Pay, Function(l) l.Text = "Privacy Policy")
                               ' OnLinkClicked is protected, so it is invoked by reflection with
                               ' the label's first link, as a click on the link would raise it.
                               GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Link, {New LinkLabelLinkClickedEventArgs(Link.Links(0))})
                               Dim Privacy As Form = Ui.WaitFor(Function() Desk.MdiChildren.OfType(Of ValreRa.AlbeMex.Server.Admin.Desk.PrivacyPolicyForm).FirstOrDefault())
                               Ui.WaitFor(Function() Ui.Shown(Privacy).Contains("Nothing is kept."))
                               ' Single: the privacy window must have made exactly one request to
                               ' the page server, whose path is asserted after Ui.Run.
                               strPrivacy = Page.Requests.Single()
                           End Using
                           PayDesk.Activate() : Pump()
                           PayDeskTests.FillPurchase(Pay, "")
                           Ui.Find(Of Button)(Pay).PerformClick()
                           ' The pay host's Execute returns 0 for CreditCardPayment, as for every
                           ' procedure but PromoCodeDiscount; the test waits for the desk's
                           ' charge-failure error.
                           Ui.WaitFor(Function() Errors(Desk).Contains("Credit card charge failure."))
                           strTitle = Desk.Text
                           Desk.Dispose()
                       End Sub)
                ' One line per procedure the host received: its name, then ' name=value' for each
                ' parameter in order.
                Dim astrReceived As String() = objHost.Received()
                Assert.Equal("Registration Status : Failed", strRegistration)
                ' An empty PKey prints as '@pPKey=' with nothing after '='; the space after
                ' ServerWWD requires at least one more parameter after @pSoftware.
                Assert.Contains(astrReceived, Function(r) r.StartsWith("RegisterSoftware @pComputerMachineDomainName=server.example @pPKey= @pRegistrationEmailAddress=admin@example.com @pSoftware=ServerWWD "))
                Assert.Equal("PayDesk", strPayDesk)
                Assert.Equal("http://docs.example/privacy/Privacy.Policy.htm", strPrivacy)
                Assert.Contains("@pComputerMachineDomainName=server.example", astrReceived.Single(Function(r) r.StartsWith("CreditCardPayment ")))
                Assert.Matches("^AlbeMex : Administrator \[ 120 Day Trial Server - 1[12][0-9] Days Left \]$", strTitle)
            Finally
                PayDeskTests.StopPayHost(objHost)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A server whose trial has run out: the WW&amp;D menu closes and the desk opens its options on
    ''' the registration page, and PayDesk.
    ''' </summary>
    <Fact>
    Public Sub AdminDesk_OnAnExpiredTrialClosesTheWWDMenuAndOffersRegistrationAndPurchase()
        Using Service As New AlbeMexService(120 * 24), Channels As New ChannelsOfTheTest
            ServerMachine(Service.Admin())
            Dim strTitle As String = Nothing, booMenu As Boolean = True, strChildren As String = Nothing
            Ui.Run(Sub()
                       Dim Desk As Form = OpenAndConnect()
                       strTitle = Desk.Text
                       ' The match drops every '&', so a mnemonic in the menu caption does not
                       ' change the name 'WWD'.
                       booMenu = MenuItemNamed(Desk.Menu, "WWD").Enabled
                       ' Each child as 'Text/Tag', with '' for a child with no Tag; the asserts
                       ' look for the OPT and PAY tags.
                       strChildren = String.Join(",", Desk.MdiChildren.Select(Function(f) f.Text & "/" & If(f.Tag, "").ToString()))
                       Desk.Dispose()
                   End Sub)
            Assert.Equal("AlbeMex : Administrator [ 120 Day Trial Server - Trial Has Expired ]", strTitle)
            Assert.False(booMenu)
            Assert.Contains("Options - Settings/OPT", strChildren)
            Assert.Contains("PayDesk/PAY", strChildren)
        End Using
    End Sub

End Class
