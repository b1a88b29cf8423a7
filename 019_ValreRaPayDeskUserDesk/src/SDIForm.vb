' Runs a single-form payment desk that hosts a credit card payment control and connects it to a
' payment proxy. The form loads the price list when it opens, sends purchases and promo-code
' lookups through the proxy, and switches the control's display to match the result. The proxy is
' created and opened on first use and then reused. Errors and messages from both the control and
' the proxy are passed to the base form's RaiseException and RaiseMessage.
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Payment
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.PayDesk.AlbeMex.Admin.Client
Imports ValreRa.PayDesk.User.Desk.Controls
Public NotInheritable Class SDIForm
  Inherits NetzFrame.Desk.SDIForm

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

#Region " Constants - Variables - Properties "
  ''' <summary>
  ''' Stays Nothing until the Proxy property first runs; being WithEvents lets the mobjProxy_
  ''' handlers below receive its events.
  ''' </summary>
  Private WithEvents mobjProxy As Proxy
#End Region
#Region " Methods "
  ''' <summary>
  ''' Fills the control's price list as soon as the form loads, and reports any failure through
  ''' RaiseException instead of letting it escape.
  ''' </summary>
  Private Sub Me_Loaded() Handles Me.Loaded
    Try

      CreditCardPaymentControl1.LoadPriceList()

    Catch oEx As Exception
      RaiseException(oEx)
    End Try
  End Sub

  ''' <summary>
  ''' The Boolean from Pay picks the screen: True gives PostPayment and False gives PaymentError; if
  ''' Pay throws, neither state is set.
  ''' </summary>
  Private Sub CreditCardPaymentControl1_BuyNow(ByVal aCreditCardInfo As CreditCardInfo) Handles CreditCardPaymentControl1.BuyNow
    Try
      If Proxy.Pay(aCreditCardInfo) Then
        CreditCardPaymentControl1.SetGUI(CreditCardPaymentControl.GUISet.PostPayment)
      Else
        CreditCardPaymentControl1.SetGUI(CreditCardPaymentControl.GUISet.PaymentError)
      End If
    Catch oEx As Exception
      RaiseException(oEx)
    End Try
  End Sub

  Private Sub CreditCardPaymentControl1_ShowPrivacyPolicy() Handles CreditCardPaymentControl1.ShowPrivacyPolicy
    Try
      ' Each request opens a new modeless window, so repeated clicks open separate copies.
      Dim frm As New NetzFrame.Desk.PrivacyPolicyMDIChild()
      frm.Show()
    Catch oEx As Exception
      RaiseException(oEx)
    End Try
  End Sub

  Private Sub ShowSupportHelp() Handles CreditCardPaymentControl1.ShowSupportHelp
    Try
      Dim frm As New NetzFrame.Desk.SupportMDIChild()
      frm.Show()
    Catch oEx As Exception
      RaiseException(oEx)
    End Try
  End Sub

  ''' <summary>
  ''' The discount goes back to the control by sending GetDiscount's result as text through the
  ''' wrapper rather than as a return value.
  ''' </summary>
  Private Sub CreditCardPaymentControl1_GetPromoDiscountFromDB(ByRef PromoCode As String, ByRef ProductType As Integer, ByRef Discount As NetzFrame.Data.Com.MessageWrapper) Handles CreditCardPaymentControl1.GetPromoDiscountFromDB
    Try
      Discount.Send(Proxy.GetDiscount(PromoCode, ProductType).ToString())
    Catch oEx As Exception
      RaiseException(oEx)
    End Try
  End Sub

  ''' <summary>
  ''' Lazy creation: mobjProxy is assigned before Open is called, so every later access returns that
  ''' same instance without calling Open again.
  ''' </summary>
  Private ReadOnly Property Proxy() As Proxy
    Get
      Try
        If mobjProxy Is Nothing Then
          mobjProxy = New Proxy()
          mobjProxy.Open()
        End If

        Return mobjProxy
      Catch oEx As Exception
        RaiseException(oEx)
      End Try
    End Get
  End Property

  ''' <summary>
  ''' The control's errors are passed unchanged to the base form's reporting, the same way the
  ''' proxy's errors are.
  ''' </summary>
  Private Sub CreditCardPaymentControl1_Exception(ByVal Ex As Exception) Handles CreditCardPaymentControl1.Exception
    RaiseException(Ex)
  End Sub

  Private Sub CreditCardPaymentControl1_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ExceptionType) Handles CreditCardPaymentControl1.ExceptionMessage
    RaiseException(Message, ExceptionType)
  End Sub

  Private Sub CreditCardPaymentControl1_ExceptionMessages(ByVal Messages As Collections.Specialized.StringCollection) Handles CreditCardPaymentControl1.ExceptionMessages
    RaiseException(Messages)
  End Sub

  ''' <summary>
  ''' Messages from the control are shown centred, as the proxy's messages are.
  ''' </summary>
  Private Sub CreditCardPaymentControl1_Message(ByVal What As String) Handles CreditCardPaymentControl1.Message
    RaiseMessage(What, HorizontalAlignment.Center)
  End Sub

  Private Sub CreditCardPaymentControl1_Message2(ByVal What As String, ByVal What2 As String) Handles CreditCardPaymentControl1.Message2
    RaiseMessage(What, What2, HorizontalAlignment.Center)
  End Sub

  Private Sub CreditCardPaymentControl1_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles CreditCardPaymentControl1.Message3
    RaiseMessage(What, What2, What3, HorizontalAlignment.Center)
  End Sub

  Private Sub CreditCardPaymentControl1_Warning(ByVal Message As String) Handles CreditCardPaymentControl1.Warning

  End Sub
  ''' <summary>
  ''' Each proxy error first sets CreditCardWasCharged to False on the control and then reports the
  ''' error.
  ''' </summary>
  Private Sub mobjProxy_Exception(ByVal Ex As Exception) Handles mobjProxy.Exception
    CreditCardPaymentControl1.CreditCardWasCharged = False
    RaiseException(Ex)
  End Sub

  Private Sub mobjProxy_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ExceptionType) Handles mobjProxy.ExceptionMessage
    CreditCardPaymentControl1.CreditCardWasCharged = False
    RaiseException(ErrorMessage, ExceptionType)
  End Sub

  Private Sub mobjProxy_ExceptionMessages(ByVal ErrorMessages As Collections.Specialized.StringCollection) Handles mobjProxy.ExceptionMessages
    CreditCardPaymentControl1.CreditCardWasCharged = False
    RaiseException(ErrorMessages)
  End Sub

  ''' <summary>
  ''' Proxy messages use the same centred display as the control's messages, keeping one and two and
  ''' three part messages aligned alike.
  ''' </summary>
  Private Sub mobjProxy_Message(ByVal What As String) Handles mobjProxy.Message
    RaiseMessage(What, HorizontalAlignment.Center)
  End Sub

  Private Sub mobjProxy_Message2(ByVal What As String, ByVal What2 As String) Handles mobjProxy.Message2
    RaiseMessage(What, What2, HorizontalAlignment.Center)
  End Sub

  Private Sub mobjProxy_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjProxy.Message3
    RaiseMessage(What, What2, What3, HorizontalAlignment.Center)
  End Sub

  Private Sub mobjProxy_Warning(ByVal Message As String) Handles mobjProxy.Warning

  End Sub
#End Region
End Class
