' Wraps a client connection to a remote host and runs named stored procedures through it to look
' up promo discounts, charge credit cards and register software. Open must run first, because it
' builds the connection and the output collection. The same connection object is also held as a
' stored-procedure proxy, whose Print, Outputs and Return events fill the shared fields below.
' Each call resets those fields, executes with a decrypted key, then reads the return code and
' outputs that the events left behind. Results and failures reach the caller through the base
' class message and exception events.
#Region " libs "
Imports ValreRa.NetzFrame.Data.Memory
Imports ValreRa.NetzFrame.Data.Base.Objects
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Memory
Imports ValreRa.AlbeMex.User.Client
#End Region

Public Class Proxy
  Inherits ObjectZ

#Region " object data member defnitions "
  ''' <summary>
  ''' Raises Exception, Message and Warning events, which are passed straight on through this
  ''' object's own events.
  ''' </summary>
  Private WithEvents mobjProxy As ValreRa.AlbeMex.User.Client.Proxy
  Private WithEvents mobjSprocProxy As StoredProcedureProxy
  ''' <summary>
  ''' Filled only by the StoredProcedureReturn handler. A value of 1 is the only one the methods
  ''' treat as success.
  ''' </summary>
  Private mintSprocRtn As Integer
  Private mobjSprocOuts As SprocOutputs
  Private mstrMachineDomainName As String
  Private mobjAlgo As ValreRa.NetzFrame.Security.Encryption.Symmetric.AlgorithmForText
  ''' <summary>
  ''' Once True, blank resets and server print messages are no longer raised. No shown code sets it
  ''' back to False.
  ''' </summary>
  Private mbooStopPrint As Boolean
#End Region

#Region " construction "
  Public Sub New()
  End Sub
#End Region

#Region " opening "
  Public Sub Open()
    Try
      mobjSprocOuts = New SprocOutputs
      mobjProxy = New ValreRa.AlbeMex.User.Client.Proxy
      mobjProxy.Configure(WWD_DomainHost, 443, ValreRa.AlbeMex.User.Client.ProtocolType.TCP, True)
      mobjProxy.Open()
      ' The same instance is assigned to this second variable so its stored-procedure events reach
      ' the handlers below. Without this assignment, the return code and outputs would never be
      ' filled.
      mobjSprocProxy = mobjProxy
    Catch ex As Exception
      RaiseException(ex)
    End Try
  End Sub
#End Region

#Region " properties "
  Public Property MachineDomainName() As String
    Get
      ' Falls back to the base class value until a value is assigned, so Pay stamps the inherited
      ' name by default.
      If mstrMachineDomainName Is Nothing Then Return MyBase.MachineDomainName
      Return mstrMachineDomainName
    End Get
    Set(ByVal value As String)
      mstrMachineDomainName = value
    End Set
  End Property

#End Region

#Region " methods "

#Region " get promo code percentage discount value "
    Public Function GetDiscount(ByRef PromoCode As String, ByRef ProductType As Integer) As Integer
        Try
            Dim objSproc As SQLServerStoredProcedure = New StoredProcedure("PromoCodeDiscount")
            ' The promo code is sent as VarChar of size 10.
            objSproc.Parameters.Add("@pPromoCode", PromoCode, SqlDbType.VarChar, 10, ParameterDirection.Input)
            objSproc.Parameters.Add("@pProductType", ProductType, SqlDbType.Int, 4, ParameterDirection.Input)
            objSproc.Parameters.Add("@pUnitDiscount", Nothing, SqlDbType.Int, 4, ParameterDirection.Output)

            objSproc.Parameters.Add("@pRTN", Nothing, SqlDbType.Int, 4, ParameterDirection.ReturnValue)
            ' Clears the previous call's outputs and return code, so a stale return of 1 cannot
            ' pass as success here.
            SprocReset()
            mobjSprocProxy.Execute(objSproc, PayWWDKey)
            ' The check right after Execute relies on the return and output events having fired
            ' during Execute. A return of 1 yields the unit discount, and anything else yields -1
            ' after the failure is raised.
            If mintSprocRtn = 1 Then
                Return CInt(mobjSprocOuts.Item("@pUnitDiscount").Ob)
            Else
                Output(Out.DiscountFailed)
                Return -1
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function
#End Region

#Region " pay for product "
  Public Function Pay(ByRef aCreditCardInfo As NetzFrame.Payment.CreditCardInfo) As Boolean
    Try
      ' The machine name is written into the caller's card object, so PayAndRegister later
      ' registers under this same name.
      aCreditCardInfo.ComputerMachineDomainName = MachineDomainName
      Dim objSproc As SQLServerStoredProcedure = New NetzFrame.Payment.CreditCardInfoSproc(aCreditCardInfo).Open
      objSproc.Parameters.Add("@pConfirmationKey", Nothing, SqlDbType.VarChar, 40, ParameterDirection.Output)
      SprocReset()
      mobjSprocProxy.Execute(objSproc, PayWWDKey)
      If mintSprocRtn = 1 Then
        Dim TranKey As String = mobjSprocOuts.Item("@pConfirmationKey").Ob.ToString.Trim
        ' The charge succeeds only if the server returned 1 and its trimmed confirmation key
        ' equals the decrypted ConfirmKey. A matching return code with a different key still
        ' counts as failure.
        If TranKey = ConfirmKey Then
          Output(Out.PaymentSuccess, aCreditCardInfo.ProductType)
          Return True
        Else
          Output(Out.PaymentFailed)
          Return False
        End If
      Else
        Output(Out.PaymentFailed)
        Return False
      End If
    Catch ex As Exception
      RaiseException(ex)
    End Try
  End Function
#End Region

#Region " register software "
  ''' <summary>
  ''' Inside this method, MachineDomainName refers to the parameter, not the property, so the
  ''' caller's value goes both to the server and into the key.
  ''' </summary>
  Public Function Register(ByVal SoftwareProductType As NetzFrame.Payment.ProductType, ByVal RegistrationEmailAddress As String, ByVal MachineDomainName As String) As RegistrationResult
    Try
      Dim objSproc As SQLServerStoredProcedure = New StoredProcedure("RegisterSoftware")
      objSproc.Parameters.Add("@pSoftware", SoftwareProductType.ToString, SqlDbType.VarChar, 50, ParameterDirection.Input)
      objSproc.Parameters.Add("@pComputerMachineDomainName", MachineDomainName, SqlDbType.VarChar, 100, ParameterDirection.Input)
      objSproc.Parameters.Add("@pRegistrationEmailAddress", RegistrationEmailAddress, SqlDbType.VarChar, 50, ParameterDirection.Input)
      objSproc.Parameters.Add("@pPKey", Nothing, SqlDbType.VarChar, 40, ParameterDirection.Output)

      objSproc.Parameters.Add("RTN", Nothing, SqlDbType.Int, 4, ParameterDirection.ReturnValue)
      SprocReset()
      mobjSprocProxy.Execute(objSproc, RegWWDKey)
      Dim objRegistrationResult As New RegistrationResult
      If mintSprocRtn = 1 Then
        Dim PKey As String = GetPKey()
        ' GetPKey gives "-1" for an empty server key. A RegKey of "-1" in the result marks
        ' failure, and PKey is left empty in that case.
        If PKey <> "-1" Then
          Dim objRegistration As New NetzFrame.Registration.Register
          ' The local key is built from the email address, the machine name and the server-issued
          ' key.
          Dim RegKey As String = objRegistration.MakeRegistrationKey(RegistrationEmailAddress, MachineDomainName, PKey)
          objRegistrationResult.PKey = PKey
          objRegistrationResult.RegKey = RegKey
        Else
          Output(Out.RegistrationFailed)
          objRegistrationResult.RegKey = "-1"
        End If
      Else
        Output(Out.RegistrationFailed)
        objRegistrationResult.RegKey = "-1"
      End If
      Return objRegistrationResult
    Catch ex As Exception
      RaiseException(ex)
    End Try
  End Function
#End Region

  Public Function PayAndRegister(ByVal aCreditCardInfo As NetzFrame.Payment.CreditCardInfo) As RegistrationResult
    Try
      If Pay(aCreditCardInfo) = True Then
        ' Set after a successful charge, so the payment success message stays the last one shown
        ' and Register adds no blank or print messages.
        mbooStopPrint = True
        Return Register(aCreditCardInfo.ProductType, aCreditCardInfo.EmailAddress, aCreditCardInfo.ComputerMachineDomainName)
      End If
    Catch ex As Exception
      RaiseException(ex)
    End Try
  End Function

  Private Function GetPKey() As String
    Try
      Dim objKey As Object = mobjSprocOuts.Item("@pPKey").Ob
      If Not objKey Is Nothing Then
        Dim PKey As String = objKey.ToString
        If PKey <> "" Then
          Return PKey
        Else
          Return "-1"
        End If
      End If
    Catch ex As Exception
      RaiseException(ex)
    End Try
  End Function

#End Region

#Region " keys "
  Private ReadOnly Property RegWWDKey() As String
    Get
      Try
        Dim Algo As New NetzFrame.Security.Encryption.Symmetric.AlgorithmForText
        Return Algo.Decrypt("<ENCRYPTED_REGISTRATION_KEY_PLACEHOLDER>")
      Catch ex As Exception
        RaiseException(ex)
      End Try
    End Get
  End Property
#End Region

#Region " output "
  ''' <summary>
  ''' Null comes first, so it is the enum's default value. No shown call passes Null,
  ''' DiscountSuccess or RegistrationSuccess.
  ''' </summary>
  Private Enum Out
    Null
    DiscountSuccess
    PaymentSuccess
    RegistrationSuccess
    DiscountFailed
    PaymentFailed
    RegistrationFailed
  End Enum
  ''' <summary>
  ''' ProductType is read only for PaymentSuccess. Any other product type, or an unmatched Out
  ''' value, throws, and that exception is caught and passed to RaiseException.
  ''' </summary>
  Private Overloads Sub Output(ByVal Out As Out, Optional ByVal ProductType As NetzFrame.Payment.ProductType = Nothing)
    Try
      Select Case Out
        Case Proxy.Out.PaymentSuccess
          Select Case ProductType
            Case NetzFrame.Payment.ProductType.AlbeMex : RaiseMessage("Congradulations, you have purchased AlbeMex, Thanks.")
            Case NetzFrame.Payment.ProductType.WebzDeveloper : RaiseMessage("Congradulations, you have purchased WebzDesk Developer, Thanks.")
            Case NetzFrame.Payment.ProductType.Support : RaiseMessage("Congradulations, you have purchased Support, Thanks.")
            Case NetzFrame.Payment.ProductType.WebzDesk : RaiseMessage("Congradulations on your purchase, Thanks.")
            Case Else : Throw New Exception("Out and ProductType case error.")
          End Select
        Case Proxy.Out.DiscountSuccess : RaiseMessage("Promo discount set.")
        Case Proxy.Out.RegistrationSuccess : RaiseMessage("Registration succeeded.")
        ' Failures go out as Info-type exceptions, while successes go out as plain messages.
        Case Proxy.Out.DiscountFailed : RaiseException("Setting the promo discount failed. Please call customer service.", ExceptionType.Info)
        Case Proxy.Out.PaymentFailed : RaiseException("Credit card charge failure. Please call customer service.", ExceptionType.Info)
        Case Proxy.Out.RegistrationFailed : RaiseException(MachineDomainName & " failed to register. Please call customer service.", ExceptionType.Info)
        Case Else
          Throw New Exception("Out case error.")
      End Select
    Catch ex As Exception
      RaiseException(ex)
    End Try
  End Sub
#End Region

#Region " encryption keys "
  ''' <summary>
  ''' Created lazily once and reused by ConfirmKey and PayWWDKey. RegWWDKey creates its own instance
  ''' instead.
  ''' </summary>
  Private ReadOnly Property Algo() As NetzFrame.Security.Encryption.Symmetric.AlgorithmForText
    Get
      If mobjAlgo Is Nothing Then mobjAlgo = New NetzFrame.Security.Encryption.Symmetric.AlgorithmForText
      Return mobjAlgo
    End Get
  End Property

  Private ReadOnly Property ConfirmKey() As String
    Get
      Try
        Return Algo.Decrypt("<ENCRYPTED_CONFIRMATION_KEY_PLACEHOLDER>")
      Catch ex As Exception
        RaiseException(ex)
      End Try
    End Get
  End Property

  Private ReadOnly Property PayWWDKey() As String
    Get
      Try
        Return Algo.Decrypt("<ENCRYPTED_PAYMENT_KEY_PLACEHOLDER>")
      Catch ex As Exception
        RaiseException(ex)
      End Try
    End Get
  End Property

  Protected ReadOnly Property WWD_DomainHost() As String
    Get
      Try
        ' Reads a per-user setting through GetSetting. When it is missing or empty, the fixed host
        ' below is used.
        Dim Host As String = GetSetting("AlbeMex", "TestURL", "WWD_URL", "")
        If Host <> "" Then Return Host
        Return "x.server.example"
      Catch ex As Exception
        RaiseException(ex)
      End Try
    End Get
  End Property
#End Region

#Region " protected methods "
  Protected Sub SprocReset()
    Try
      mobjSprocOuts.Clear()
      ' Nothing assigned to an Integer gives 0, which is not a success code.
      mintSprocRtn = Nothing
      If Not mbooStopPrint Then RaiseMessage("")
    Catch ex As Exception
      RaiseException(ex)
    End Try
  End Sub
#End Region

#Region " sproc object events "
  Private Sub mobjSprocProxy_Print(ByVal Message As PrintMessage) Handles mobjSprocProxy.Print
    Try
      If Not mbooStopPrint Then RaiseMessage(Message.Text)
    Catch ex As Exception
      RaiseException(ex)
    End Try
  End Sub
  Private Sub mobjSprocProxy_StoredProcedureOutputs(ByVal SprocOutputs As SprocOutputs) Handles mobjSprocProxy.StoredProcedureOutputs
    Try
      ' Replaces the collection object rather than filling it, so the next SprocReset clears the
      ' server-supplied collection.
      mobjSprocOuts = SprocOutputs
    Catch ex As Exception
      RaiseException(ex)
    End Try
  End Sub
  Private Sub mobjSprocProxy_StoredProcedureReturn(ByVal SprocReturn As Object) Handles mobjSprocProxy.StoredProcedureReturn
    Try
      ' Narrowed with CShort and then widened into the Integer field. For example, a return of 1
      ' is stored as 1.
      mintSprocRtn = CShort(SprocReturn)
    Catch ex As Exception
      RaiseException(ex)
    End Try
  End Sub
#End Region

#Region " object events "
  Private Sub Warning_Handler(ByVal Message As String) Handles MyBase.Warning
    Try

    Catch ex As Exception
      RaiseException(ex)
    End Try
  End Sub
  Private Sub mobjProxy_Exception(ByVal ex As System.Exception) Handles mobjProxy.Exception
    RaiseException(ex)
  End Sub
  Private Sub mobjProxy_Message(ByVal What As String) Handles mobjProxy.Message
    RaiseMessage(What)
  End Sub
  Private Sub mobjProxy_Warning(ByVal Message As String) Handles mobjProxy.Warning
    RaiseWarning(Message)
  End Sub
#End Region

End Class
