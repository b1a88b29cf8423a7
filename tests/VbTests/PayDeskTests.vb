Imports System.Windows.Forms
Imports ValreRa.NetzFrame.Desk.Controls4
Imports ValreRa.PayDesk.User.Desk.Controls

''' <summary>
''' The payment host stand-in (stubs/PayDeskServer) started as the README starts it, from its own
''' output folder; it keeps the procedures that the stand-in printed as it received them.
''' </summary>
Public Class PayHostRunner
    Implements IDisposable

    ''' <summary>
    ''' The host process, started with mono, with its standard output redirected.
    ''' </summary>
    Private ReadOnly mobjProcess As Diagnostics.Process
    ''' <summary>
    ''' Lines arrive on a thread-pool thread through OutputDataReceived. Every access therefore
    ''' locks this list.
    ''' </summary>
    Private ReadOnly mcolReceived As New List(Of String)

    Public Sub New()
        ' The path is resolved from the test assembly's base directory by going up five levels. It
        ' depends on how deep the test output folder sits.
        Dim strExe As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/PayDeskServer/bin/Debug/net48/PayDeskServer.exe"))
        ' UseShellExecute must be False for RedirectStandardOutput to be allowed.
        mobjProcess = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", """" & strExe & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler mobjProcess.OutputDataReceived, Sub(s, e)
                                                       SyncLock mcolReceived
                                                           ' e.Data is Nothing when the output stream ends, so
                                                           ' that event adds nothing.
                                                           If e.Data IsNot Nothing Then mcolReceived.Add(e.Data)
                                                       End SyncLock
                                                   End Sub
        ' The handler is attached before asynchronous reading starts, so no line is raised without
        ' a handler.
        mobjProcess.BeginOutputReadLine()
        ' The constructor blocks until the host has printed a line containing "listening". Tests
        ' therefore connect only after it accepts.
        Ui.WaitFor(Function() Lines().Any(Function(r) r.Contains("listening")))
    End Sub

    Private Function Lines() As String()
        SyncLock mcolReceived
            ' Returns a copy taken under the lock, so callers can search it while the reader
            ' thread keeps adding.
            Return mcolReceived.ToArray()
        End SyncLock
    End Function

    ''' <summary>Stops the stand-in and gives all that it printed: its output has been read to the end then.</summary>
    Public Function Received() As String()
        ' Dispose ends with WaitForExit() without a timeout. When output is redirected
        ' asynchronously, that overload also waits for the output to reach its end, so Lines then
        ' holds everything.
        Dispose()
        Return Lines()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill on a process that has already exited throws, which is why HasExited is checked.
        ' This makes a second Dispose, as StopPayHost does after Received, harmless.
        If Not mobjProcess.HasExited Then mobjProcess.Kill()
        mobjProcess.WaitForExit()
    End Sub

End Class

''' <summary>
''' PayDesk against the payment host stand-in, reached at https://localhost:443 through the
''' registry setting that 039's Proxy reads (AlbeMex/TestURL/WWD_URL).
''' </summary>
Public Class PayDeskTests

    ''' <summary>
    ''' Callers must pair this with StopPayHost in a Finally. The registry setting and the
    ''' certificate callback it sets are process-wide or machine-wide and outlive the test.
    ''' </summary>
    Friend Shared Function StartPayHost() As PayHostRunner
        ' A channel that another test left registered in this process would carry the calls in
        ' place of the one that PayDesk's proxy registers.
        For Each objChannel In Runtime.Remoting.Channels.ChannelServices.RegisteredChannels
            Runtime.Remoting.Channels.ChannelServices.UnregisterChannel(objChannel)
        Next
        Dim objHost As New PayHostRunner
        ' SaveSetting writes under the current user's VB and VBA Program Settings key. The value
        ' makes the proxy use localhost.
        SaveSetting("AlbeMex", "TestURL", "WWD_URL", "localhost")
        ' The thumbprint of the certificate in localhost.pfx, next to the test assembly.
        Dim strThumbprint As String = New Security.Cryptography.X509Certificates.X509Certificate2(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "localhost.pfx"), "").Thumbprint
        ' Only a server certificate whose SHA-1 hash string equals that thumbprint passes. Both
        ' values are upper-case hex of the same hash, so the comparison is exact.
        Net.ServicePointManager.ServerCertificateValidationCallback = Function(s, Cert, Chain, Errors) Cert.GetCertHashString() = strThumbprint
        Return objHost
    End Function

    Friend Shared Sub StopPayHost(ByVal Host As PayHostRunner)
        ' The callback is cleared first, so later tests in the process validate certificates as
        ' usual again.
        Net.ServicePointManager.ServerCertificateValidationCallback = Nothing
        ' Removes the whole TestURL section, not only the WWD_URL value.
        DeleteSetting("AlbeMex", "TestURL")
        Host.Dispose()
    End Sub

    ''' <summary>Closes each error dialog that opens, keeping its text.</summary>
    Friend Shared Function ErrorDialogCloser(ByVal Shown As List(Of String)) As Timer
        ' A Windows Forms timer ticks on the thread that pumps its messages. Dialogs are closed
        ' only while that thread processes messages, for example in DoEvents.
        Dim objTimer As New Timer With {.Interval = 100}
        AddHandler objTimer.Tick, Sub()
                                      ' ToArray takes a copy first, because Close removes forms
                                      ' from OpenForms during the loop.
                                      For Each Dialog As Form In Application.OpenForms.OfType(Of ValreRa.NetzFrame.Desk.ErrorForm).ToArray()
                                          ' The null-conditional keeps an error form without a
                                          ' text box from throwing.
                                          Shown.Add(String.Join(" ", Ui.Find(Of TextBoxBase)(Dialog)?.Text))
                                          Dialog.Close()
                                      Next
                                  End Sub
        objTimer.Start()
        Return objTimer
    End Function

    ''' <summary>Types into a box as its user does: focus in, text, and on to the next box.</summary>
    Private Shared Sub Enter(ByVal Box As Control, ByVal Text As String)
        ' Uses the TextBox inside the box, or else its ComboBox. The CType gives both If operands
        ' the common type Control.
        Dim objEdit As Control = If(CType(Ui.Find(Of TextBox)(Box), Control), Ui.Find(Of ComboBox)(Box))
        ' DoEvents after focusing and after setting the text lets the focus and text handlers run
        ' before the next field is entered.
        objEdit.Focus() : Application.DoEvents()
        objEdit.Text = Text : Application.DoEvents()
    End Sub

    Private Shared Function Box(ByVal Pay As Control, ByVal Caption As String) As Control
        ' Picks the first BoxedTextBox whose caption begins with the given text, so the match is
        ' on a prefix.
        Return Ui.Find(Of BoxedTextBox)(Pay, Function(b) b.Caption.StartsWith(Caption))
    End Function

    ''' <summary>
    ''' Fills the purchase form of PayDesk as a buyer does (the card passes 022's checks and expires
    ''' this month).
    ''' </summary>
    Friend Shared Sub FillPurchase(ByVal Pay As CreditCardPaymentControl, ByVal PromoCode As String, Optional ByVal CardNumber As String = "4111-1111-1111-1111")
        ' The check box is focused before and after the fields. This way the first field gains
        ' focus from elsewhere and the last one loses it.
        Ui.Find(Of CheckBox)(Pay).Focus() : Application.DoEvents()
        Enter(Ui.Find(Of ProductTypeComboBox)(Pay), "AlbeMex")
        Enter(Box(Pay, "Quantity"), "2")
        Enter(Box(Pay, "Promo Code"), PromoCode)
        Enter(Box(Pay, "Email Address"), "buyer@example.com")
        Enter(Box(Pay, "First Name"), "Ada")
        Enter(Box(Pay, "Last Name"), "Lovelace")
        Enter(Box(Pay, "Billing Address"), "1 Main Street")
        Enter(Box(Pay, "City"), "Springfield")
        Enter(Ui.Find(Of ValreRa.NetzFrame.Desk.Controls5.StatesComboBox)(Pay), "IL")
        Enter(Ui.Find(Of ValreRa.NetzFrame.Desk.Controls5.CountriesComboBox)(Pay), "US")
        Enter(Box(Pay, "Zip Code"), "62701")
        Enter(Ui.Find(Of CreditCardTypeCombobox)(Pay), "Visa")
        Enter(Box(Pay, "Card Number"), CardNumber)
        Enter(Box(Pay, "Verify Code"), "123")
        ' The current month and year make the expiry fall on the boundary month.
        Enter(Ui.Find(Of MonthComboBox)(Pay), Date.Today.ToString("MM"))
        Enter(Ui.Find(Of YearNowFutureComboBox)(Pay), Date.Today.Year.ToString())
        Ui.Find(Of CheckBox)(Pay).Focus() : Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Prices 2 units, checks the empty-quantity message and focus, idles, then pays. The host's
    ''' refusal must leave the card uncharged and reset the button.
    ''' </summary>
    <Fact>
    Public Sub PayDesk_PricesWithThePromoDiscountAndSendsTheCheckedPaymentWhichTheHostRefuses()
        Dim objHost As PayHostRunner = StartPayHost()
        Dim colErrors As New List(Of String)
        Dim strPriceList As String = Nothing, strPrice As String = Nothing, booBuyable As Boolean, booCharged As Boolean = True, strButton As String = Nothing
        Dim intOverhang As Integer = -1, booMovedOn As Boolean, colMessages As New List(Of String), strChosen As String = Nothing, strChosenPrice As String = Nothing
        Try
            Ui.Run(Sub()
                       Dim Closer As Timer = ErrorDialogCloser(colErrors)
                       Dim Form As New ValreRa.PayDesk.User.Desk.SDIForm()
                       Ui.ShowAndActivate(Form)
                       Dim Pay As CreditCardPaymentControl = Ui.Find(Of CreditCardPaymentControl)(Form)
                       AddHandler Pay.Message, Sub(m) colMessages.Add(m)
                       ' The price list is the first label whose text contains "$".
                       strPriceList = Ui.Find(Of Label)(Pay, Function(l) l.Text.Contains("$")).Text
                       Dim TypeBox As ComboBox = Ui.Find(Of ComboBox)(Ui.Find(Of ProductTypeComboBox)(Pay))
                       AdminDeskTests.Choose(TypeBox, "Support")
                       strChosen = TypeBox.Text
                       strChosenPrice = Ui.Find(Of PriceLabel)(Pay).Amount
                       FillPurchase(Pay, "WELCOME10")
                       Dim Quantity As Control = Box(Pay, "Quantity"), QuantityText As TextBox = Ui.Find(Of TextBox)(Quantity)
                       ' The group box's right edge minus the box's width. 0 means the group box
                       ' ends exactly at the box's right edge.
                       intOverhang = Ui.Find(Of GroupBox)(Quantity).Right - Quantity.Width
                       ' Emptying Quantity and tabbing away must raise "Quantity is required.";
                       ' refilling it with "2" must then let focus move on to Promo Code.
                       QuantityText.Focus() : QuantityText.Text = "" : Application.DoEvents()
                       Form.SelectNextControl(QuantityText, True, True, True, True) : Application.DoEvents()
                       QuantityText.Text = "2"
                       Form.SelectNextControl(QuantityText, True, True, True, True) : Application.DoEvents()
                       booMovedOn = Box(Pay, "Promo Code").ContainsFocus
                       ' 2 units at 375 give 750.00, as the next test shows without a discount.
                       ' WELCOME10 takes 75.00 off, which gives 675.00.
                       strPrice = Ui.Find(Of PriceLabel)(Pay).Amount
                       Dim BuyNow As Button = Ui.Find(Of Button)(Pay)
                       booBuyable = BuyNow.Enabled
                       ' Idle past the 15 s after which the host closes a keep-alive connection.
                       Dim Idle As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
                       ' The 17 s limit leaves 1 s beyond the 16 s wait.
                       Ui.WaitFor(Function() Idle.ElapsedMilliseconds > 16000, 17000)
                       BuyNow.PerformClick()
                       ' Waits until the closer has captured the host's refusal dialog.
                       Ui.WaitFor(Function() colErrors.Count > 0)
                       booCharged = Pay.CreditCardWasCharged
                       strButton = BuyNow.Text
                       Form.Close()
                       Closer.Stop()
                   End Sub)
            ' Received stops the host and returns all of its output. It is called after the UI has
            ' closed.
            Dim astrReceived As String() = objHost.Received()
            Assert.Equal("AlbeMex $375   WebzDesk $395   Support $75", strPriceList)
            Assert.Equal("Support", strChosen)
            Assert.Equal("75.00", strChosenPrice)
            Assert.Equal(0, intOverhang)
            Assert.Contains("Quantity is required.", String.Join("|", colMessages))
            Assert.True(booMovedOn)
            Assert.Equal("675.00", strPrice)
            Assert.True(booBuyable)
            ' The trailing space keeps a longer code that only starts with WELCOME10 from
            ' matching.
            Assert.Contains(astrReceived, Function(r) r.StartsWith("PromoCodeDiscount @pProductType=2 @pPromoCode=WELCOME10 "))
            Dim strPayment As String = astrReceived.Single(Function(r) r.StartsWith("CreditCardPayment "))
            Assert.Contains("@pProductQuantity=2", strPayment)
            ' The card number reaches the host with its dashes removed.
            Assert.Contains("@pCreditCardNumber=4111111111111111", strPayment)
            Assert.Contains("@pCreditCardExpirationDate=" & Date.Today.ToString("MM") & "/" & Date.Today.Year.ToString(), strPayment)
            Assert.Contains("Credit card charge failure. Please call customer service.", String.Join("|", colErrors))
            Assert.False(booCharged)
            Assert.Equal("Buy &Now", strButton)
        Finally
            ' Runs even when an assertion fails, so the registry setting and certificate callback
            ' never leak into other tests.
            StopPayHost(objHost)
        End Try
    End Sub

    ''' <summary>
    ''' The last digit is changed from the card in FillPurchase, so the card fails its check. The
    ''' unknown promo code must leave the price undiscounted.
    ''' </summary>
    <Fact>
    Public Sub PayDesk_KeepsBuyNowClosedForACardThatFailsItsCheckAndGivesNoDiscountForAnUnknownCode()
        Dim objHost As PayHostRunner = StartPayHost()
        Dim colErrors As New List(Of String), colMessages As New List(Of String)
        Dim strPrice As String = Nothing, booBuyable As Boolean = True
        Try
            Ui.Run(Sub()
                       Dim Closer As Timer = ErrorDialogCloser(colErrors)
                       Dim Form As New ValreRa.PayDesk.User.Desk.SDIForm()
                       Ui.ShowAndActivate(Form)
                       Dim Pay As CreditCardPaymentControl = Ui.Find(Of CreditCardPaymentControl)(Form)
                       AddHandler Pay.Message, Sub(m) colMessages.Add(m)
                       FillPurchase(Pay, "NOSUCH1", "4111-1111-1111-1112")
                       strPrice = Ui.Find(Of PriceLabel)(Pay).Amount
                       booBuyable = Ui.Find(Of Button)(Pay).Enabled
                       Form.Close()
                       Closer.Stop()
                   End Sub)
            ' 2 units at 375 with no discount give 750.00.
            Assert.Equal("750.00", strPrice)
            Assert.Contains("Setting the promo discount failed. Please call customer service.", String.Join("|", colErrors))
            Assert.Contains("Visa card number not valid.", colMessages)
            Assert.False(booBuyable)
            ' No payment procedure must reach the host when Buy Now stays disabled.
            Assert.DoesNotContain(objHost.Received(), Function(r) r.StartsWith("CreditCardPayment "))
        Finally
            StopPayHost(objHost)
        End Try
    End Sub

End Class
