#Region " Namespaces "
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data
Imports ValreRa.NetzFrame.Data.Validation

#End Region

#Region " Namespace "
#End Region

#Region " CreditCard_Transaction "
''' -----------------------------------------------------------------------------
''' Project	 : ValreRa.NetzFrame.Payment
''' Namespace/Class  : ValreRa.NetzFrame.Payment.CreditCard_Transaction
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' 	This class holds the data that comprises one purchase transaction.
''' </summary>
''' <remarks>
''' 	This class holds the data that comprises one purchase transaction.
''' </remarks>
''' -----------------------------------------------------------------------------
<Serializable()> _
Public Class CreditCard_Transaction
    Inherits ObjectZ

#Region " Variable Declaration "
    ''' <summary>
    ''' These are declared WithEvents so that exceptions and messages raised by the helpers come
    ''' back through this object's own events.
    ''' </summary>
    Private WithEvents mobjStringZ As StringZ
    Private WithEvents mobjValCheck As Check
    ''' <summary>
    ''' This holds only values that passed their checks. Each public function writes its own field
    ''' and leaves it unchanged on failure, except CreditCardType, which resets the type to Null.
    ''' </summary>
    Private mstruPayInfo As CreditCardInfo
#End Region

#Region " Constructor "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	Initializes a new instance of the 
    ''' <see cref="CreditCard_Transaction">CreditCard_Transaction</see> object.
    ''' </summary>
    ''' <remarks>
    ''' 	Initializes a new instance of the 
    ''' <see cref="CreditCard_Transaction">CreditCard_Transaction</see> object.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub New()
        Try

            With Me.mstruPayInfo
                ' Each instance gets a new Guid, so every transaction object carries its own
                ' identifier from construction on.
                .TransactionID = Guid.NewGuid()
                ' The machine address and domain name are captured once, when the object is
                ' created, not when the payment is made.
                .ComputerIPaddress = Global.ValreRa.NetzFrame.Syztem.Environment.MachineIPaddress.ToString()
                .ComputerMachineDomainName = Global.ValreRa.NetzFrame.Syztem.Environment.MachineDomainName
                ' The card and product types start as Null. CreditCardNumber relies on this to
                ' refuse a number before a type has been chosen.
                .CreditCardType = Global.ValreRa.NetzFrame.Payment.CreditCardType.Null
                .ProductType = Global.ValreRa.NetzFrame.Payment.ProductType.Null
            End With

            ' These helpers are created after the payment fields are filled. Their events are
            ' wired through WithEvents and forwarded by the handlers at the end of the class.
            Me.mobjStringZ = New StringZ()
            Me.mobjValCheck = New Check()
        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub
#End Region

#Region " Validation Function "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the email address entry.
    ''' </summary>
    ''' <param name="Input">Email address input string.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the email address entry.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function EmailAddress(ByVal Input As String) As Result
        Try
            ' The address is stored only when Check accepts it. A rejected address leaves the
            ' earlier value in place.
            Dim objresult As Result = Me.mobjValCheck.EmailAddress(Input)
            If objresult.Succeeded Then
                Me.mstruPayInfo.EmailAddress = Input
            End If
            Return objresult
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the product type property.
    ''' </summary>
    ''' <param name="Input">Input string.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the product type property.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function ProductType(ByVal Input As String) As Result
        Dim Result As New Result()
        Try
            Dim objProductType As Global.ValreRa.NetzFrame.Payment.ProductType
            Select Case Input
                ' "Select an item" is taken to be the placeholder entry of the selection list, and
                ' it counts as no choice.
                Case "Select an item"
                    Result.Succeeded = False
                    Result.Message = "Please select a product type."
                    Return Result
                ' Matching compares the input text with the enum member names, so it is
                ' case-sensitive.
                Case Global.ValreRa.NetzFrame.Payment.ProductType.Support.ToString()
                    objProductType = Global.ValreRa.NetzFrame.Payment.ProductType.Support
                ' The list is expected to show this product with hyphens, so the underscores in
                ' the enum name are replaced before comparing. Example: "AlbeMex".
                Case Global.ValreRa.NetzFrame.Payment.ProductType.AlbeMex.ToString().Replace("_", "-")
                    objProductType = Global.ValreRa.NetzFrame.Payment.ProductType.AlbeMex
                Case Global.ValreRa.NetzFrame.Payment.ProductType.WebzDesk.ToString()
                    objProductType = Global.ValreRa.NetzFrame.Payment.ProductType.WebzDesk
                Case Else
                    ' Any other text, including an empty string, is accepted as NewProduct rather
                    ' than rejected. Only "Select an item" fails.
                    objProductType = Global.ValreRa.NetzFrame.Payment.ProductType.NewProduct
            End Select
            If objProductType = Global.ValreRa.NetzFrame.Payment.ProductType.Null Then Exit Function

            Me.mstruPayInfo.ProductType = objProductType
            Result.Succeeded = True
            Result.Message = "OK"
        Catch ex As Exception
            Result = RaiseException(ex)
        End Try
        Return Result
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the product quantity property.
    ''' </summary>
    ''' <param name="Input">Input string.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the product quantity property.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function ProductQuantity(ByVal Input As String) As Result
        Dim Result As New Result()
        Try
            ' A Nothing input throws on Trim. It comes back as an error Result through
            ' RaiseException, as in every string check in this class.
            Input = Input.Trim()
            If Input = "" Then
                Result.Succeeded = False
                Result.Message = "Product quantity must not be blank."
                Return Result
            End If
            Dim intValue As Int16
            Try
                ' CType follows Visual Basic conversion rules. Text outside the Int16 range of
                ' -32768 to 32767, such as "40000", fails here just like non-numeric text does.
                intValue = CType(Input, Int16)
            Catch
                Result.Succeeded = False
                Result.Message = "Non number value input."
            End Try
            ' After a failed conversion intValue is still 0. This branch then runs and replaces
            ' the "Non number value input." message with the greater-than-zero one.
            If intValue > 0 Then
                Me.mstruPayInfo.ProductQuantity = intValue
                Result.Succeeded = True
                Result.Message = "OK"
            Else
                Result.Succeeded = False
                Result.Message = "Product quantity must be greater than zero."
            End If
        Catch ex As Exception
            Result = RaiseException(ex)
        End Try
        Return Result
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the promotion code property.
    ''' </summary>
    ''' <param name="Input">Input string</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the promotion code property.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function PromoCode(ByVal Input As String) As Result
        Dim Result As New Result()
        Try
            Input = Input.Trim()

            'this could be empty
            If Input = "" Then
                Result.Succeeded = True
                Result.Message = "OK"
                Return Result
            End If
            'if not empty, check it if it's alphanumeric or not
            If Me.mobjStringZ.IsAllNumbersAndLetters(Input) Then
                Me.mstruPayInfo.PromoCode = Input
                Result.Succeeded = True
                Result.Message = "OK"
            Else
                Result.Succeeded = False
                Result.Message = "Promo code is invalid."
            End If
        Catch ex As Exception
            Result = RaiseException(ex)
        End Try
        Return Result
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the person's first name property.
    ''' </summary>
    ''' <param name="Input">Input string.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the person's first name property.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function FirstName(ByVal Input As String) As Result
        Dim Result As New Result()
        Try
            Input = Input.Trim()
            If Input = "" Then
                Result.Succeeded = False
                Result.Message = "First name must not be blank."
            Else
                If Me.mobjStringZ.IsAllLetters(Input) Then
                    Me.mstruPayInfo.FirstName = Input
                    Result.Succeeded = True
                    Result.Message = "OK"
                Else
                    Result.Succeeded = False
                    Result.Message = "Needs to be all alphabetic letters."
                End If
            End If
        Catch ex As Exception
            Result = RaiseException(ex)
        End Try
        Return Result
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the person's last name property.
    ''' </summary>
    ''' <param name="Input">Input string.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the person's last name property.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function LastName(ByVal Input As String) As Result
        Dim Result As New Result()
        Try
            Input = Input.Trim()
            If Input = "" Then
                Result.Succeeded = False
                Result.Message = "Last name must not be blank."
            Else
                If Me.mobjStringZ.IsAllLetters(Input) Then
                    Me.mstruPayInfo.LastName = Input
                    Result.Succeeded = True
                    Result.Message = "OK"
                Else
                    Result.Succeeded = False
                    Result.Message = "Needs to be all alphabetic letters."
                End If
            End If
        Catch ex As Exception
            Result = RaiseException(ex)
        End Try
        Return Result
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the company's name property.
    ''' </summary>
    ''' <param name="Input">Input string.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the company's name property.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function CompanyName(ByVal Input As String) As Result
        Dim Result As New Result()
        Try
            Input = Input.Trim()
            'this is not a required input field
            If Input = "" Then
                Result.Succeeded = True
                Result.Message = "OK"
            Else
                ' The company name is stored as typed, with no character check, unlike the first
                ' and last names.
                Me.mstruPayInfo.CompanyName = Input
                Result.Succeeded = True
                Result.Message = "OK"
            End If
        Catch ex As Exception
            Result = RaiseException(ex)
        End Try
        Return Result
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function simply is a boolean property, nothing to validate.
    ''' </summary>
    ''' <param name="Input">Boolean value.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function simply is a boolean property, nothing to validate.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function BillToCompany(ByVal Input As Boolean) As Result
        Try
            ' This has no check, so it always succeeds and overwrites the stored flag.
            Me.mstruPayInfo.BillToCompany = Input
            Return New Result() With {.Succeeded = True, .Message = "OK"}
        Catch ex As Exception
            Return RaiseException(ex)
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the billing address property.
    ''' </summary>
    ''' <param name="Input">Input string.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the billing address property.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function BillingAddress(ByVal Input As String) As Result
        Try
            Input = Input.Trim()
            If Input = "" Then
                Return New Result() With {.Succeeded = False, .Message = _
                    "Billing address must not be blank."}
            End If
            Me.mstruPayInfo.BillingAddress = Input
            Return New Result() With {.Succeeded = True, .Message = "OK"}
        Catch ex As Exception
            Return RaiseException(ex)
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the billing address' city property.
    ''' </summary>
    ''' <param name="Input">Input string.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the billing address' city property.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function BillingAddressCity(ByVal Input As String) As Result
        Try
            Input = Input.Trim()
            If Input = "" Then
                Return New Result() With {.Succeeded = False, .Message = _
                    "Billing address city must not be blank."}
            End If
            Me.mstruPayInfo.BillingAddressCity = Input
            Return New Result() With {.Succeeded = True, .Message = "OK"}
        Catch ex As Exception
            Return RaiseException(ex)
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the billing address' state property.
    ''' </summary>
    ''' <param name="Input">Input string.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the billing address' state property.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function BillingAddressState(ByVal Input As String) As Result
        Try
            Input = Input.Trim()
            If Input = "" Then
                Return New Result() With {.Succeeded = False, .Message = _
                    "Billing address state must not be blank."}
            End If
            Me.mstruPayInfo.BillingAddressState = Input
            Return New Result() With {.Succeeded = True, .Message = "OK"}
        Catch ex As Exception
            Return RaiseException(ex)
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the billing address' 5-digit zipcode property.
    ''' </summary>
    ''' <param name="Input">Input string.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the billing address' 5-digit zipcode property.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function BillingAddressZipCode5(ByVal Input As String) As Result
        Try
            Input = Input.Trim()
            If Input = "" Then
                Return New Result() With {.Succeeded = False, .Message = _
                    "Zipcode must not be blank."}
            End If
            ' The length checks come before the digit check, so "123" reports too few digits even
            ' if it also contains letters.
            If Input.Length < 5 Then
                Return New Result() With {.Succeeded = False, .Message = _
                    "Not enough digits in zipcode."}
            End If
            If Input.Length > 5 Then
                Return New Result() With {.Succeeded = False, .Message = _
                    "Too many digits in zipcode."}
            End If
            If Me.mobjStringZ.IsAllNumbers(Input) Then
                ' The length is exactly 5 at this point, so indexes 0 to 4 in GetChar are always
                ' in range.
                Dim z As New Global.ValreRa.NetzFrame.Payment.ZipCode5()
                z.One = GetChar(Input, 0)
                z.Two = GetChar(Input, 1)
                z.Three = GetChar(Input, 2)
                z.Four = GetChar(Input, 3)
                z.Five = GetChar(Input, 4)
                Me.mstruPayInfo.BillingAddressZipCode5 = z
                Return New Result() With {.Succeeded = True, .Message = "OK"}
            Else
                Return New Result() With {.Succeeded = False, .Message = "Needs to be all numbers."}
            End If
        Catch ex As Exception
            Return RaiseException(ex)
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the billing address' 4-digit zipcode extension
    ''' 	property.
    ''' </summary>
    ''' <param name="Input">Input string.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the billing address' 4-digit zipcode extension
    ''' 	property.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function BillingAddressZipCodePlus4(ByVal Input As String) As Result
        Try
            Input = Input.Trim()
            ' The 4-digit extension is optional, and blank input succeeds without storing
            ' anything.
            If Input = "" Then
                Return New Result() With {.Succeeded = True, .Message = "OK"}
            End If
            If Input.Length < 4 Then
                Return New Result() With {.Succeeded = False, .Message = _
                    "Not enough digits in zipcode."}
            End If
            If Input.Length > 4 Then
                Return New Result() With {.Succeeded = False, .Message = _
                    "Too many digits in zipcode."}
            End If
            If Me.mobjStringZ.IsAllNumbers(Input) Then
                Dim z As New Global.ValreRa.NetzFrame.Payment.ZipCodePlus4()
                z.One = GetChar(Input, 0)
                ' The length is exactly 4 here, so indexes 0 to 3 are in range.
                z.Two = GetChar(Input, 1)
                z.Three = GetChar(Input, 2)
                z.Four = GetChar(Input, 3)
                Me.mstruPayInfo.BillingAddressZipCodePlus4 = z
                Return New Result() With {.Succeeded = True, .Message = "OK"}
            Else
                Return New Result() With {.Succeeded = False, .Message = "Needs to be all numbers."}
            End If
        Catch ex As Exception
            Return RaiseException(ex)
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the billing address country's ISO code property.
    ''' </summary>
    ''' <param name="Input">Input string.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the billing address country's ISO code property.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function BillingAddressCountry(ByVal Input As String) As Result
        Try
            Input = Input.Trim()
            If Not Input = "" Then
                ' Only the first two characters are kept as the code. Longer input is not
                ' rejected, so "USA" is stored as "US".
                Dim c As New CountryCode()
                c.One = GetChar(Input, 0)
                c.Two = GetChar(Input, 1)
                Me.mstruPayInfo.BillingAddressCountryCode = c
                Return New Result() With {.Succeeded = True, .Message = "OK"}
            Else
                Return New Result() With {.Succeeded = False, .Message = _
                    "Billing address country must not be blank."}
            End If
        Catch ex As Exception
            Return RaiseException(ex)
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the credit card type property.
    ''' </summary>
    ''' <param name="Input">Input string.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the credit card type property.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function CreditCardType(ByVal Input As String) As Result
        Dim Result As New Result()
        Try
            Input = Input.Trim()
            If Input = "" Then
                Result.Succeeded = False
                Result.Message = "Credit card type must not be blank."
                Return Result
            End If

            If Input = "Select an item" Then
                Result.Succeeded = False
                Result.Message = "Please select a credit card type."
                Return Result
            End If

            If Me.mobjStringZ.IsAllLetters(Input.Replace(" ", "")) Then
                ' ToLower makes the match case-insensitive, so "VISA" and "Visa" both map to Visa.
                Select Case Input.ToLower()
                    Case "visa"
                        Me.mstruPayInfo.CreditCardType = Global.ValreRa.NetzFrame.Payment.CreditCardType.Visa
                        Result.Succeeded = True
                        Result.Message = "OK"
                    Case "mastercard"
                        Me.mstruPayInfo.CreditCardType = Global.ValreRa.NetzFrame.Payment.CreditCardType.Mastercard
                        Result.Succeeded = True
                        Result.Message = "OK"
                    Case "amex", "american express"
                        Me.mstruPayInfo.CreditCardType = Global.ValreRa.NetzFrame.Payment.CreditCardType.Amex
                        Result.Succeeded = True
                        Result.Message = "OK"
                    Case "discover"
                        Me.mstruPayInfo.CreditCardType = Global.ValreRa.NetzFrame.Payment.CreditCardType.Discover
                        Result.Succeeded = True
                        Result.Message = "OK"
                    Case Else
                        ' An unrecognised name resets the type to Null. A following
                        ' CreditCardNumber call is then refused until a known type is set again.
                        Me.mstruPayInfo.CreditCardType = Global.ValreRa.NetzFrame.Payment.CreditCardType.Null
                        Result.Succeeded = False
                        Result.Message = "Type cannot be determined from input."
                End Select
            Else
                Result.Succeeded = False
                Result.Message = "Needs to be all alphabetic letters."
            End If
        Catch ex As Exception
            Result = RaiseException(ex)
        End Try
        Return Result
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the credit card number input.
    ''' </summary>
    ''' <param name="Input">Input string.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the credit card number input.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function CreditCardNumber(ByVal Input As String) As Result
        Dim Result As New Result()
        Try
            Input = Input.Trim
            ' Only hyphens are removed, so "4111-1111-1111-1111" is checked as 16 digits. Any
            ' other separator reaches IsAllNumbers unchanged.
            Input = Input.Replace("-", "")
            If Not Input = "" Then
                If Me.mobjStringZ.IsAllNumbers(Input) Then
                    ' The card type must be set by CreditCardType before this call, because the
                    ' prefix and length rules depend on it. The type in effect at the time of this
                    ' call is the one used.
                    If Me.mstruPayInfo.CreditCardType = Global.ValreRa.NetzFrame.Payment.CreditCardType.Null Then
                        Result.Succeeded = False
                        Result.Message = "Pick a credit card type before you enter a number."
                        Return Result
                    End If
                    Result = CheckCCNumber(Input, Me.mstruPayInfo.CreditCardType)
                Else
                    Result.Succeeded = False
                    Result.Message = "Needs to be all numbers."
                End If
            Else
                Result.Succeeded = False
                Result.Message = "Credit card number must not be blank."
            End If
        Catch ex As Exception
            Result = RaiseException(ex)
        End Try
        Return Result
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the credit card expiration date property.
    ''' </summary>
    ''' <param name="Input">The month/year object.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the credit card expiration date property.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function CreditCardExpirationDate(ByVal Input As MonthYear) As Result
        Try
            ' Comparing with Nothing tests for the default value of the field's type. An unset
            ' month or year is therefore refused.
            If Input.Month = Nothing Then
                Return New Result() With {.Succeeded = False, .Message = "Month is blank."}
            End If
            If Input.Year = Nothing Then
                Return New Result() With {.Succeeded = False, .Message = "Year is blank."}
            End If
            ' The month and year are stored as given. The date is not compared with the current
            ' date here.
            Me.mstruPayInfo.CreditCardExpirationDate = Input
            Return New Result() With {.Succeeded = True, .Message = "OK"}
        Catch ex As Exception
            Return RaiseException(ex)
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function validates the credit card verification code property.
    ''' </summary>
    ''' <param name="Input">Input string.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function validates the credit card verification code property.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function CreditCardVerifyCode(ByVal Input As String) As Result
        Dim Result As New Result
        Try
            Input = Input.Trim
            If Input = "" Then
                Result.Succeeded = False
                Result.Message = "Credit card verification code must not be blank."
            Else

                If Me.mobjStringZ.IsAllNumbers(Input) Then
                    ' The required length follows the stored card type at the time of this call: 4
                    ' digits for Amex, and 3 for every other type, including Null.
                    If Me.mstruPayInfo.CreditCardType = Global.ValreRa.NetzFrame.Payment.CreditCardType.Amex Then
                        If Input.Length < 4 Then
                            Result.Succeeded = False
                            Result.Message = "Too few digits in verification code."
                        ElseIf Input.Length > 4 Then
                            Result.Succeeded = False
                            Result.Message = "Too many digits in verification code."
                        Else
                            Dim v As New Global.ValreRa.NetzFrame.Payment.CreditCardVerifyCode
                            v.One = GetChar(Input, 0)
                            v.Two = GetChar(Input, 1)
                            v.Three = GetChar(Input, 2)
                            ' The fourth digit is kept in a separate field that only the Amex
                            ' branch fills.
                            v.AmexHasFour = GetChar(Input, 3)
                            Me.mstruPayInfo.CreditCardVerifyCode = v
                            Result.Succeeded = True
                            Result.Message = "OK"
                        End If
                    Else
                        If Input.Length < 3 Then
                            Result.Succeeded = False
                            Result.Message = "Too few digits in verification code."
                        ElseIf Input.Length > 3 Then
                            Result.Succeeded = False
                            Result.Message = "Too many digits in verification code."
                        Else
                            Dim v As New Global.ValreRa.NetzFrame.Payment.CreditCardVerifyCode
                            v.One = GetChar(Input, 0)
                            v.Two = GetChar(Input, 1)
                            v.Three = GetChar(Input, 2)
                            Me.mstruPayInfo.CreditCardVerifyCode = v
                            Result.Succeeded = True
                            Result.Message = "OK"
                        End If
                    End If
                Else
                    Result.Succeeded = False
                    Result.Message = "Needs to be all numbers."
                End If
            End If
        Catch ex As Exception
            Result = RaiseException(ex)
        End Try
        Return Result
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function is a boolean property for 'true' if the credit card was
    ''' 	charged,'false' if it wasn't.
    ''' </summary>
    ''' <param name="Input">Boolean input parameter.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function is a boolean property for 'true' if the credit card was
    ''' 	charged,'false' if it wasn't.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function CreditCardWasCharged(ByVal Input As Boolean) As Result
        Dim Result As Result
        Try
            Me.mstruPayInfo.CreditCardWasCharged = Input
            ' Succeeded mirrors the input, so recording "not charged" returns a failed Result even
            ' though the value was stored.
            Result.Succeeded = Input
            If Input Then
                Result.Message = "The credit card was charged."
            Else
                Result.Message = "The credit card was not charged."
            End If
        Catch ex As Exception
            Result = RaiseException(ex)
        End Try
        Return Result
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function is a property that gets the purchase transaction 
    ''' information this class holds.
    ''' </summary>
    ''' <value></value>
    ''' <returns>CreditCardInfo structure.</returns>
    ''' <remarks>
    ''' 	This function is a property that gets the purchase transaction 
    ''' information this class holds.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public ReadOnly Property PaymentCreditCardInfo() As CreditCardInfo
        Get
            Try
                If Not Me.mstruPayInfo.TransactionID.ToString Is Nothing Then
                    ' This returns the values collected so far. Fields whose check never succeeded
                    ' keep their initial values.
                    Return Me.mstruPayInfo
                Else
                    Throw New Exception("mstruPayInfo.TransactionID is nothing.")
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property

#End Region

#Region " Private Functions "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	Credit card numbering is broken down according to 1) first digits, 2)
    ''' 	number of digits in the string and 3) the algorithm of adding alternating
    ''' 	numbers that equal at least '10'.
    ''' </summary>
    ''' <param name="CCNumber">The credit card number string input.</param>
    ''' <param name="CCType">The credit card type associated with number.</param>
    ''' <returns>Result object.</returns>
    ''' <remarks>
    ''' 	This function serves as helper function to the main credit card
    ''' validation function set that compares the input credit card number with
    ''' the first didits of the card.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function CheckCCNumber(ByVal CCNumber As String, ByVal CCType As CreditCardType) As Result
        Dim Result As New Result()
        Try
            'Credit card must have some value.
            Dim CCNumberLength As Integer = CCNumber.Length
            If CCNumberLength > 0 Then
                'Credit Card number first digits and number of digits must match initial digits and
                'total number of digits for the card type. Plus, there's the algorithm (see function below).
                Select Case CCType
                    Case Global.ValreRa.NetzFrame.Payment.CreditCardType.Visa
                        ' And evaluates every operand, so CheckCCSum runs even when the prefix or
                        ' length already fails. It has no side effect, so the result depends only
                        ' on all three tests together. Visa accepts any number starting with 4
                        ' whose length is 13 or 16.
                        If System.Text.RegularExpressions.Regex.IsMatch(CCNumber, "^(4)") And (CCNumberLength = 16 Or CCNumberLength = 13) And CheckCCSum(CCNumber).Succeeded Then
                            Result.Succeeded = True
                            Result.Message = "OK"
                        Else
                            Result.Succeeded = False
                            Result.Message = "Visa card number not valid."
                        End If
                    Case Global.ValreRa.NetzFrame.Payment.CreditCardType.Mastercard
                        ' Mastercard requires a first digit of 5 followed by 1 to 5, and exactly
                        ' 16 digits.
                        If System.Text.RegularExpressions.Regex.IsMatch(CCNumber, "^(5[1-5])") And CCNumberLength = 16 And CheckCCSum(CCNumber).Succeeded Then
                            Result.Succeeded = True
                            Result.Message = "OK"
                        Else
                            Result.Succeeded = False
                            Result.Message = "Mastercard number not valid."
                        End If
                    Case Global.ValreRa.NetzFrame.Payment.CreditCardType.Amex
                        ' American Express requires 34 or 37 at the start and exactly 15 digits.
                        If System.Text.RegularExpressions.Regex.IsMatch(CCNumber, "^3(4|7)") And CCNumberLength = 15 And CheckCCSum(CCNumber).Succeeded Then
                            Result.Succeeded = True
                            Result.Message = "OK"
                        Else
                            Result.Succeeded = False
                            Result.Message = "American Express card number not valid."
                        End If
                    Case Global.ValreRa.NetzFrame.Payment.CreditCardType.Discover
                        ' Substring(0, 4) throws on a number shorter than four digits. That
                        ' exception is reported through the Catch as an error Result rather than a
                        ' "not valid" message.
                        If CCNumber.Substring(0, 4) = "6011" And CCNumberLength = 16 And CheckCCSum(CCNumber).Succeeded Then
                            Result.Succeeded = True
                            Result.Message = "OK"
                        Else
                            Result.Succeeded = False
                            Result.Message = "Discover card number not valid."
                        End If
                    Case Else
                        ' Callers reach this function only after CreditCardNumber has refused a
                        ' Null type, so only some other enum value can land here. It ends as an
                        ' error Result through the Catch.
                        Throw New Exception("CCType error.")
                End Select
                'If everything went alright, after all three checks, then the credit card number is both syntactically and algorithmically true.
                If Result.Succeeded Then
                    ' The number is stored only when every check passes. A failed check returns
                    ' early and leaves any earlier stored number unchanged.
                    Me.mstruPayInfo.CreditCardNumber = CCNumber
                Else
                    Return Result
                End If
            Else
                Result.Succeeded = False
                Result.Message = "Credit card number is blank."
            End If
        Catch ex As Exception
            Result = RaiseException(ex)
        End Try
        Return Result
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function employes the popular Luhn algorithm for checking credit
    ''' 	card numbers.
    ''' </summary>
    ''' <param name="CCNumber">Credir card number.</param>
    ''' <returns>Reslut object.</returns>
    ''' <remarks>
    ''' 	This function employes the popular Luhn algorithm for checking credit
    ''' 	card numbers.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function CheckCCSum(ByVal CCNumber As String) As Result
        Dim Result As Result
        Dim int2 As Integer
        Try
            Dim i, int1 As Integer
            Dim CheckString As String
            Const BaseNumber = 10
            Dim CCNumberLength As Integer = CCNumber.Length
            If CCNumberLength > 0 Then
                'Do from rightmost digit to the left (from length to 1).
                For i = CCNumberLength To 1 Step -1
                    'Grab the single digit.
                    CheckString = Mid(CCNumber, i, 1)
                    'multiply by 1 if it's an odd number, 2 (times 1) if it's even
                    int1 = (1 + ((CCNumberLength - i) Mod 2)) * CInt(CheckString)
                    'If the number is greater than 2 digits then sum the digits, otherwise keep the number
                    If int1 >= 10 Then
                        ' Adding int1 + 1 instead of the digit sum gives a total that differs by
                        ' exactly 10. Only int2 Mod 10 is tested, so the outcome is the same.
                        ' Example: 6 doubled is 12, whose digits sum to 3; the code adds 13, and
                        ' both leave remainder 3.
                        int2 = int2 + int1 + 1
                    Else
                        int2 = int2 + int1
                    End If
                Next
                ' The number passes only when the weighted total is a multiple of 10. Example:
                ' "18" gives 8*1 + 1*2 = 10, which passes; "19" gives 11, which fails.
                Result.Succeeded = ((int2 Mod BaseNumber) = 0)
                If Result.Succeeded Then
                    Result.Message = "OK"
                Else
                    Result.Message = "NO"
                End If
            Else
                Result.Succeeded = False
                Result.Message = "Credit card number is blank."
            End If
        Catch ex As Exception
            Result = RaiseException(ex)
        End Try
        Return Result
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This function simply returns a letter from a specified string with an
    ''' 	index you provided.
    ''' </summary>
    ''' <param name="aString">String containinthe letter you need.</param>
    ''' <param name="Index">Letter index.</param>
    ''' <returns>Character.</returns>
    ''' <remarks>
    ''' 	This function simply returns a letter from a specified string with an
    ''' 	index you provided.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function GetChar(ByVal aString As String, ByVal Index As Integer) As Char
        Try
            Dim c(aString.Length - 1) As Char
            c = aString.ToCharArray
            ' An index past the end goes to the Catch, and the function then returns the default
            ' Char. Callers check the length before indexing.
            Return c(Index)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' This passes the exception to Xception.Handler and to the base class, then returns a failed
    ''' Result whose message starts with "Error : ".
    ''' </summary>
    Private Function RaiseException(ByVal ex As Exception) As Result
        Try
            Xception.Handler(ex)
            Dim r As New Result
            r.Succeeded = False
            r.Message = "Error : " & ex.Message
            ' The base class is notified after the Result is built. If either handler call throws,
            ' the Catch writes to the event log and the function returns the default Result value
            ' instead.
            MyBase.RaiseException(ex)
            Return r
        Catch ex1 As Exception
            ' EventLog.WriteEntry needs the source name to be registered, and creating it requires
            ' administrative rights on the machine.
            EventLog.WriteEntry("ValreRa.NetzFrame.Payment.CreditCard_Transaction", ex1.Message, EventLogEntryType.Error)
        End Try
    End Function

#End Region

#Region " Event Handlers "
    ''' <summary>
    ''' Exceptions from StringZ are forwarded, so callers subscribe to this object only.
    ''' </summary>
    Private Sub mobjStringZ_Exception(ByVal Ex As System.Exception) Handles mobjStringZ.Exception
        Try
            Me.RaiseException(Ex)
        Catch ex1 As Exception
            EventLog.WriteEntry("ValreRa.NetzFrame.Payment.CreditCard_Transaction", ex1.Message, EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Messages from the helpers are passed on unchanged through this object's Message event.
    ''' </summary>
    Private Sub mobjStringZ_Message(ByVal What As String) Handles mobjStringZ.Message
        Me.RaiseMessage(What)
    End Sub

    Private Sub mobjValCheck_Exception(ByVal Ex As System.Exception) Handles mobjValCheck.Exception
        Me.RaiseException(Ex)
    End Sub

    Private Sub mobjValCheck_Message(ByVal What As String) Handles mobjValCheck.Message
        Me.RaiseMessage(What)
    End Sub

#End Region


End Class
#End Region

#Region " End Namespace "
#End Region
