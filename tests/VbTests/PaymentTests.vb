Imports System.Data
Imports ValreRa.NetzFrame.Data
Imports ValreRa.NetzFrame.Data.base.Objects
Imports ValreRa.NetzFrame.Payment

Public Class PaymentTests

    ''' <summary>
    ''' Dim without New followed by setting members works only because MonthYear is a value type, so
    ''' the caller gets a filled copy of the structure.
    ''' </summary>
    Private Shared Function Expires(ByVal Month As String, ByVal Year As String) As MonthYear
        Dim my As MonthYear
        my.Month = Month : my.Year = Year
        Return my
    End Function

    <Fact> Public Sub AValidPurchaseBuildsThePaymentProcedure()
        Dim t As New CreditCard_Transaction
        ' The setters run left to right as the array is built. CreditCardType must run before
        ' CreditCardNumber, because a number entered with no type is refused, as the next test
        ' shows.
        For Each r As Validation.Result In New Validation.Result() {
            t.EmailAddress("buyer@mail.example.com"), t.ProductType("AlbeMex"), t.ProductQuantity("2"),
            t.FirstName("Ann"), t.LastName("Lee"), t.BillingAddress("1 Main St"), t.BillingAddressCity("Austin"),
            t.BillingAddressState("TX"), t.BillingAddressZipCode5("78701"), t.BillingAddressZipCodePlus4("1234"),
            t.BillingAddressCountry("US"), t.CreditCardType("VISA"), t.CreditCardNumber("4111-1111-1111-1111"),
            t.CreditCardExpirationDate(Expires("07", "2030")), t.CreditCardVerifyCode("123")}
            Assert.True(r.Succeeded, r.Message)
        Next

        Dim sp As SQLServerStoredProcedure = New CreditCardInfoSproc(t.PaymentCreditCardInfo).Open()
        Dim lobjParams As New Dictionary(Of String, SQLServer_SprocParam)
        ' The parameter list is a cursor: GoTop rewinds it, and NextParameter advances it until
        ' EOC.
        sp.Parameters.GoTop()
        Do Until sp.Parameters.EOC
            Dim p As SQLServer_SprocParam = sp.NextParameter
            ' Dictionary.Add throws on a repeated name, so the count of 22 below also proves that
            ' every parameter name is distinct.
            lobjParams.Add(p.Name, p)
        Loop
        Assert.Equal(22, lobjParams.Count)
        ' The dashes entered above are gone from the stored number, and the MonthYear of 07 and
        ' 2030 becomes "07/2030".
        Assert.Equal("4111111111111111", lobjParams("@pCreditCardNumber").Value)
        Assert.Equal("78701", lobjParams("@pBillingAddressZipCode5").Value)
        Assert.Equal("07/2030", lobjParams("@pCreditCardExpirationDate").Value)
        Assert.Equal(ProductType.AlbeMex, lobjParams("@pProductType").Value)
        Assert.Equal(ParameterDirection.ReturnValue, lobjParams("@pRTN").Direction)
    End Sub

    <Fact> Public Sub CardNumbersMustFitTheirTypeAndChecksum()
        Dim t As New CreditCard_Transaction
        Assert.Equal("Pick a credit card type before you enter a number.", t.CreditCardNumber("4111111111111111").Message)
        t.CreditCardType("Visa")
        ' This number differs from the accepted one only in its last digit, so it can fail only on
        ' the checksum.
        Assert.False(t.CreditCardNumber("4111111111111112").Succeeded)
        Assert.False(t.CreditCardNumber("5555555555554444").Succeeded)
        ' Spaces between the digit groups are refused, although dashes were accepted in the first
        ' test.
        Assert.False(t.CreditCardNumber("4111 1111 1111 1111").Succeeded)
        t.CreditCardType("Mastercard")
        Assert.True(t.CreditCardNumber("5555555555554444").Succeeded)
        Assert.True(t.CreditCardType("American Express").Succeeded)
        Assert.True(t.CreditCardNumber("378282246310005").Succeeded)
        ' Under American Express, three digits are too few and four pass.
        Assert.Equal("Too few digits in verification code.", t.CreditCardVerifyCode("123").Message)
        Assert.True(t.CreditCardVerifyCode("1234").Succeeded)
        Assert.False(t.CreditCardType("Diners").Succeeded)
        ' After the refused Diners type, the number that passed under American Express no longer
        ' passes, while the stored number still reads the same.
        Assert.False(t.CreditCardNumber("378282246310005").Succeeded)
        Assert.Equal("378282246310005", t.PaymentCreditCardInfo.CreditCardNumber)
        Assert.False(t.CreditCardExpirationDate(Expires("07", Nothing)).Succeeded)
        Assert.Equal("Please select a product type.", t.ProductType("Select an item").Message)
    End Sub

End Class
