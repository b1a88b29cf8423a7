Imports ValreRa.NetzFrame.Payment
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.PayDesk.AlbeMex.Admin.Client
Imports ValreRa.PayDesk.User.Desk.Controls

''' <summary>
''' PayDesk as a window of an MDI desk (the admin desk's Buy): it pays through the same control as
''' the SDIForm, registers what was bought for the desk's machine and hands the keys to the desk
''' through Registered.
''' </summary>
Public NotInheritable Class MDIChild
    Inherits NetzFrame.Desk.MDIChild

    Public Event Registered(ByVal RegKey As String, ByVal PKey As String, ByVal RegisteredEmailAddress As String)
    Public Event ShowPrivacyPolicy()
    Public Event ShowSupportHelp()

    Friend WithEvents CreditCardPaymentControl1 As CreditCardPaymentControl
    Private WithEvents mobjProxy As Proxy
    Private mstrMachineDomainName As String

    Public Sub New()
        MyBase.New()
        Try
            CreditCardPaymentControl1 = New CreditCardPaymentControl
            CreditCardPaymentControl1.Location = New System.Drawing.Point(6, 2)
            ClientSize = New System.Drawing.Size(432, 734)
            Controls.Add(CreditCardPaymentControl1)
            Name = "MDIChild"
            Tag = "PAY"
            Text = "PayDesk"
        Catch oEx As Exception
            RaiseException(oEx)
        End Try
    End Sub

    ''' <summary>
    ''' The machine that a purchase is registered for; the proxy's own machine when not set.
    ''' </summary>
    Public Property MachineDomainName() As String
        Get
            Return mstrMachineDomainName
        End Get
        Set(ByVal Value As String)
            mstrMachineDomainName = Value
        End Set
    End Property

    Private Sub Me_Loaded() Handles Me.Loaded
        Try
            CreditCardPaymentControl1.LoadPriceList()
        Catch oEx As Exception
            RaiseException(oEx)
        End Try
    End Sub

    ''' <summary>
    ''' A purchase counts when it is paid and registered: the keys go to the desk and the control
    ''' moves to its post-payment screen; otherwise it shows the payment error screen.
    ''' </summary>
    Private Sub CreditCardPaymentControl1_BuyNow(ByVal aCreditCardInfo As CreditCardInfo) Handles CreditCardPaymentControl1.BuyNow
        Try
            Dim objResult As RegistrationResult = Proxy.PayAndRegister(aCreditCardInfo)
            If objResult.RegKey <> "" AndAlso objResult.RegKey <> "-1" Then
                CreditCardPaymentControl1.SetGUI(CreditCardPaymentControl.GUISet.PostPayment)
                RaiseEvent Registered(objResult.RegKey, objResult.PKey, aCreditCardInfo.EmailAddress)
            Else
                CreditCardPaymentControl1.SetGUI(CreditCardPaymentControl.GUISet.PaymentError)
            End If
        Catch oEx As Exception
            RaiseException(oEx)
        End Try
    End Sub

    Private Sub CreditCardPaymentControl1_GetPromoDiscountFromDB(ByRef PromoCode As String, ByRef ProductType As Integer, ByRef Discount As NetzFrame.Data.Com.MessageWrapper) Handles CreditCardPaymentControl1.GetPromoDiscountFromDB
        Try
            Discount.Send(Proxy.GetDiscount(PromoCode, ProductType).ToString())
        Catch oEx As Exception
            RaiseException(oEx)
        End Try
    End Sub

    Private Sub CreditCardPaymentControl1_ShowPrivacyPolicy() Handles CreditCardPaymentControl1.ShowPrivacyPolicy
        RaiseEvent ShowPrivacyPolicy()
    End Sub

    Private Sub CreditCardPaymentControl1_ShowSupportHelp() Handles CreditCardPaymentControl1.ShowSupportHelp
        RaiseEvent ShowSupportHelp()
    End Sub

    Private ReadOnly Property Proxy() As Proxy
        Get
            Try
                If mobjProxy Is Nothing Then
                    mobjProxy = New Proxy()
                    If mstrMachineDomainName <> "" Then mobjProxy.MachineDomainName = mstrMachineDomainName
                    mobjProxy.Open()
                End If
                Return mobjProxy
            Catch oEx As Exception
                RaiseException(oEx)
            End Try
        End Get
    End Property

    Private Sub CreditCardPaymentControl1_Exception(ByVal Ex As Exception) Handles CreditCardPaymentControl1.Exception
        RaiseException(Ex)
    End Sub

    Private Sub CreditCardPaymentControl1_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ExceptionType) Handles CreditCardPaymentControl1.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub

    Private Sub CreditCardPaymentControl1_Message(ByVal What As String) Handles CreditCardPaymentControl1.Message, mobjProxy.Message
        RaiseMessage(What, HorizontalAlignment.Center)
    End Sub

    ''' <summary>
    ''' An error from the service means the card must not count as charged.
    ''' </summary>
    Private Sub mobjProxy_Exception(ByVal Ex As Exception) Handles mobjProxy.Exception
        CreditCardPaymentControl1.CreditCardWasCharged = False
        RaiseException(Ex)
    End Sub

    Private Sub mobjProxy_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ExceptionType) Handles mobjProxy.ExceptionMessage
        CreditCardPaymentControl1.CreditCardWasCharged = False
        RaiseException(ErrorMessage, ExceptionType)
    End Sub
End Class
