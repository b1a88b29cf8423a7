Imports ValreRa.NetzFrame.Data
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Desk.Controls4
Imports ValreRa.NetzFrame.Desk.Controls5
Imports ValreRa.NetzFrame.Payment

Namespace Controls

    ''' <summary>
    ''' The purchase form of PayDesk: a product from the price list, its quantity and promo code
    ''' discount, the buyer's billing address and credit card. Each box checks its entry through
    ''' CreditCard_Transaction; Buy Now checks them all and hands the payment on through BuyNow.
    ''' </summary>
    Public Class CreditCardPaymentControl

        ''' <summary>
        ''' The screens that SetGUI can switch to; Null leaves the screen as it is.
        ''' </summary>
        Public Enum GUISet
            [Null]
            PostPayment
            PaymentError
        End Enum

        ''' <summary>
        ''' Carries the transaction's CreditCardInfo, filled by the per-box checks below, with
        ''' BillToCompany set just before.
        ''' </summary>
        Public Event BuyNow(ByVal aCreditCardInfo As CreditCardInfo)
        Public Event ShowPrivacyPolicy()
        Public Event ShowSupportHelp()
        ''' <summary>
        ''' The host answers through Discount with the percentage off, or "-1" when the code gives none.
        ''' </summary>
        Public Event GetPromoDiscountFromDB(ByRef PromoCode As String, ByRef ProductType As Integer, ByRef Discount As MessageWrapper)

        ''' <summary>
        ''' Gathers every checked entry; each Validating handler passes a box's text to one of its
        ''' methods and sends the returned result back to that box.
        ''' </summary>
        Private WithEvents mobjTransaction As CreditCard_Transaction
        ''' <summary>
        ''' Handed to the host through GetPromoDiscountFromDB; the host answers by sending on it,
        ''' and its Received event is handled in mobjDiscount_Received.
        ''' </summary>
        Private WithEvents mobjDiscount As MessageWrapper
        ''' <summary>
        ''' The selected product's price as an integer, taken from the product box's ListPrice
        ''' event; 0 when nothing is selected.
        ''' </summary>
        Private mintListPrice As Integer
        ''' <summary>
        ''' Percent off from the promo code, never below 0; reset to 0 whenever the product changes.
        ''' </summary>
        Private mintDiscount As Integer

#Region " Constructor "
        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            Try
                ' Both objects are created here, before any box event can reach the handlers that
                ' use them.
                mobjTransaction = New CreditCard_Transaction
                mobjDiscount = New MessageWrapper
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub
#End Region

#Region " Properties "
        Public Property Caption() As String
            Get
                Return Label1.Text
            End Get
            Set(ByVal Value As String)
                Label1.Text = Value
            End Set
        End Property

        Public Property CreditCardWasCharged() As Boolean
            Get
                ' Read from the transaction's card info, written through the transaction's own
                ' method.
                Return mobjTransaction.PaymentCreditCardInfo.CreditCardWasCharged
            End Get
            Set(ByVal Value As Boolean)
                mobjTransaction.CreditCardWasCharged(Value)
            End Set
        End Property
#End Region

#Region " Methods "
        ''' <summary>
        ''' Lists every product of the product box with its list price.
        ''' </summary>
        Public Sub LoadPriceList()
            Try
                Dim strList As String = ""
                ' Selecting each item in turn should make the product box report that item's
                ' price; mintListPrice is read right after each change, and besides the reset
                ' below only the ListPrice handler sets it.
                For Each objItem As Object In ProductTypeComboBox1.Items
                    ProductTypeComboBox1.Text = objItem.ToString
                    strList &= objItem.ToString & " $" & mintListPrice.ToString & "   "
                Next
                Label2.Text = strList.Trim
                ' The selection is cleared afterwards and the price zeroed, so the form starts
                ' with nothing chosen and a price of 0.00.
                ProductTypeComboBox1.CB.SelectedIndex = -1
                ProductTypeComboBox1.Text = "Select an item"
                mintListPrice = 0
                SetPrice()
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        Public Sub SetGUI(ByVal GUISet As GUISet)
            Try
                ' PostPayment marks the card as charged and locks the button as Paid; PaymentError
                ' clears the charge and reopens the button for another try.
                Select Case GUISet
                    Case GUISet.PostPayment
                        CreditCardWasCharged = True
                        Button1.Enabled = False
                        Button1.Text = "Paid"
                    Case GUISet.PaymentError
                        CreditCardWasCharged = False
                        Button1.Enabled = True
                        Button1.Text = "Buy &Now"
                End Select
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' The price shown: list price times quantity, less the promo discount in percent.
        ''' </summary>
        Private Sub SetPrice()
            Try
                Dim intQuantity As Integer
                ' A blank or non-numeric quantity counts as 1, so the price follows what is typed
                ' even before the quantity box has passed its check.
                If Not Integer.TryParse(QuantityBox.Text.Trim, intQuantity) Then intQuantity = 1
                ' The division is floating point before formatting: list 50, quantity 3 and 20
                ' percent off give 50 * 3 * 80 / 100 = "120.00", and list 49 with 15 percent off
                ' gives "41.65".
                PriceLabel1.Amount = (mintListPrice * intQuantity * (100 - mintDiscount) / 100).ToString("0.00")
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub
#End Region

#Region " Event Handlers "
        Private Sub ProductTypeComboBox1_ListPrice(ByVal Price As Integer) Handles ProductTypeComboBox1.ListPrice
            mintListPrice = Price
            ' A new product drops any discount, because a promo code is looked up for one product
            ' type.
            mintDiscount = 0
            SetPrice()
        End Sub

        Private Sub mobjDiscount_Received(ByVal Message As String) Handles mobjDiscount.Received
            Try
                ' A reply of "-1" becomes 0 through Math.Max; a reply that is not a number makes
                ' CInt throw, and the earlier discount stays in place.
                mintDiscount = Math.Max(CInt(Message), 0)
                SetPrice()
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Buy Now opens once every required box has passed its check.
        ''' </summary>
        Private Sub Me_RequiredValidationsComplete() Handles Me.RequiredValidationsComplete
            Button1.Enabled = True
        End Sub

        Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
            Try
                ' The bill-to-company choice is read from the check box at click time, not while
                ' it changes.
                mobjTransaction.BillToCompany(CheckBox1.Checked)
                RaiseEvent BuyNow(mobjTransaction.PaymentCreditCardInfo)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
            RaiseEvent ShowPrivacyPolicy()
        End Sub

        Private Sub LinkLabel2_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
            RaiseEvent ShowSupportHelp()
        End Sub

        Private Sub ProductTypeComboBox1_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper) Handles ProductTypeComboBox1.Validating
            ' Every Validating handler follows this pattern: the transaction checks and stores the
            ' entry, and its result goes back to the box. Some handlers pass trimmed text, others
            ' the raw text.
            Result.Send(mobjTransaction.ProductType(Text.Trim))
        End Sub

        Private Sub QuantityBox_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper) Handles QuantityBox.Validating
            Result.Send(mobjTransaction.ProductQuantity(Text))
            ' The price is recomputed as soon as the quantity has been checked.
            SetPrice()
        End Sub

        Private Sub PromoCodeBox_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper) Handles PromoCodeBox.Validating
            Dim objResult As Validation.Result = mobjTransaction.PromoCode(Text)
            Result.Send(objResult)
            ' Only an accepted, non-blank code is looked up, with the product type the transaction
            ' holds at that moment.
            If objResult.Succeeded AndAlso Text.Trim <> "" Then
                ' The trimmed text is an expression, so ByRef passes a copy, and changes the host
                ' makes to PromoCode or ProductType do not reach this control.
                RaiseEvent GetPromoDiscountFromDB(Text.Trim, CInt(mobjTransaction.PaymentCreditCardInfo.ProductType), mobjDiscount)
            End If
        End Sub

        Private Sub EmailBox_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper) Handles EmailBox.Validating
            Result.Send(mobjTransaction.EmailAddress(Text.Trim))
        End Sub

        Private Sub FirstNameBox_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper) Handles FirstNameBox.Validating
            Result.Send(mobjTransaction.FirstName(Text))
        End Sub

        Private Sub LastNameBox_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper) Handles LastNameBox.Validating
            Result.Send(mobjTransaction.LastName(Text))
        End Sub

        Private Sub CompanyBox_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper) Handles CompanyBox.Validating
            Result.Send(mobjTransaction.CompanyName(Text))
        End Sub

        Private Sub AddressBox_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper) Handles AddressBox.Validating
            Result.Send(mobjTransaction.BillingAddress(Text))
        End Sub

        Private Sub CityBox_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper) Handles CityBox.Validating
            Result.Send(mobjTransaction.BillingAddressCity(Text))
        End Sub

        ''' <summary>
        ''' An entry found in the list comes as its data line ("AL,Alabama"); its code is kept.
        ''' </summary>
        Private Sub StatesComboBox1_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper, ByVal IsDataString As Boolean) Handles StatesComboBox1.Validating
            Result.Send(mobjTransaction.BillingAddressState(If(IsDataString, Text.Split(","c)(0), Text)))
        End Sub

        Private Sub CountriesComboBox1_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper, ByVal IsDataString As Boolean) Handles CountriesComboBox1.Validating
            ' Countries follow the same rule as states: a list entry arrives as its data line, and
            ' only the text before the first comma is checked.
            Result.Send(mobjTransaction.BillingAddressCountry(If(IsDataString, Text.Split(","c)(0), Text)))
        End Sub

        Private Sub ZipBox_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper) Handles ZipBox.Validating
            ' The base zip code and its Plus4 part are checked in separate calls, each from its
            ' own box.
            Result.Send(mobjTransaction.BillingAddressZipCode5(Text))
        End Sub

        Private Sub ZipPlus4Box_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper) Handles ZipPlus4Box.Validating
            Result.Send(mobjTransaction.BillingAddressZipCodePlus4(Text))
        End Sub

        Private Sub CreditCardTypeCombobox1_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper) Handles CreditCardTypeCombobox1.Validating
            Result.Send(mobjTransaction.CreditCardType(Text))
        End Sub

        Private Sub CardNumberBox_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper) Handles CardNumberBox.Validating
            Result.Send(mobjTransaction.CreditCardNumber(Text))
        End Sub

        Private Sub VerifyCodeBox_Validating(ByVal Text As String, ByVal Result As ValidationResultMessageWrapper) Handles VerifyCodeBox.Validating
            Result.Send(mobjTransaction.CreditCardVerifyCode(Text))
        End Sub

        Private Sub CreditCardExpirationDateComboBox1_ValidatedObject(ByVal Value As Object) Handles CreditCardExpirationDateComboBox1.ValidatedObject
            ' The expiration box hands over a value it has already checked, so no result goes
            ' back; the value is cast to MonthYear and stored.
            mobjTransaction.CreditCardExpirationDate(CType(Value, MonthYear))
        End Sub

        ''' <summary>
        ''' The messages of the boxes are passed on as this control's own.
        ''' </summary>
        Private Sub Boxes_Message(ByVal What As String) Handles ProductTypeComboBox1.Message, QuantityBox.Message, PromoCodeBox.Message, EmailBox.Message, FirstNameBox.Message, LastNameBox.Message, CompanyBox.Message, AddressBox.Message, CityBox.Message, StatesComboBox1.Message, CountriesComboBox1.Message, ZipBox.Message, ZipPlus4Box.Message, CreditCardTypeCombobox1.Message, CardNumberBox.Message, VerifyCodeBox.Message, CreditCardExpirationDateComboBox1.Message
            ' One handler serves every box, so all their messages reach the host through this
            ' control's Message event.
            RaiseMessage(What)
        End Sub

        Private Sub mobjTransaction_Exception(ByVal Ex As System.Exception) Handles mobjTransaction.Exception
            ' Transaction errors take this control's own exception path.
            RaiseException(Ex)
        End Sub
#End Region

    End Class

End Namespace
