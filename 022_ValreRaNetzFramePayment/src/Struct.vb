Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data

''' <summary>
''' Holds one Char per digit so the value always has exactly five positions, matching the Char(5)
''' procedure parameter.
''' </summary>
<Serializable()> Public Structure ZipCode5
    Public One As Char
    Public Two As Char
    Public Three As Char
    Public Four As Char
    Public Five As Char
End Structure
<Serializable()> Public Structure ZipCodePlus4
    Public One As Char
    Public Two As Char
    Public Three As Char
    Public Four As Char
End Structure
<Serializable()> Public Structure CountryCode
    Public One As Char
    Public Two As Char
End Structure
''' <summary>
''' AmexHasFour holds the fourth digit that Amex cards need, which is why the parameter is Char(4).
''' </summary>
<Serializable()> Public Structure CreditCardVerifyCode
    Public One As Char
    Public Two As Char
    Public Three As Char
    Public AmexHasFour As Char
End Structure
''' <summary>
''' Carries every field of one payment into CreditCardInfoSproc. As a value type it is copied
''' whenever it is passed or assigned.
''' </summary>
<Serializable()> Public Structure CreditCardInfo
    ''' <summary>
    ''' Sent as a SQL UniqueIdentifier.
    ''' </summary>
    Public TransactionID As System.Guid
    Public ComputerIPaddress As String
    Public ComputerMachineDomainName As String
    Public EmailAddress As String
    Public ProductType As ProductType
    Public ProductQuantity As Int16
    Public PromoCode As String
    Public FirstName As String
    Public LastName As String
    Public CompanyName As String
    Public BillToCompany As Boolean
    Public BillingAddress As String
    Public BillingAddressCity As String
    Public BillingAddressState As String
    Public BillingAddressZipCode5 As ZipCode5
    Public BillingAddressZipCodePlus4 As ZipCodePlus4
    Public BillingAddressCountryCode As CountryCode
    Public CreditCardType As CreditCardType
    Public CreditCardNumber As String
    Public CreditCardExpirationDate As MonthYear
    Public CreditCardVerifyCode As CreditCardVerifyCode
    ''' <summary>
    ''' This is the only field that Open does not send as a procedure parameter.
    ''' </summary>
    Public CreditCardWasCharged As Boolean
End Structure
