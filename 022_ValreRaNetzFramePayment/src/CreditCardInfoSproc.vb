Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data
Imports ValreRa.NetzFrame.Data.Base.Objects

''' <summary>
''' Builds, but does not run, the "CreditCardPayment" stored procedure command from one
''' CreditCardInfo value. Any exception in the constructor or in Open is handed to RaiseException.
''' </summary>
<Serializable()> Public Class CreditCardInfoSproc : Inherits ObjectZ

    ''' <summary>
    ''' Turns the fixed-length Char structures (zip code, zip plus-four, country code, verify code)
    ''' into the strings that the Char parameters need.
    ''' </summary>
    Private WithEvents mobjConvert As Convert
    ''' <summary>
    ''' A private copy of the caller's structure, because structures are value types. Later changes
    ''' the caller makes to its own variable do not reach Open.
    ''' </summary>
    Private mstruCCI As CreditCardInfo

    ''' <summary>
    ''' Only stores the payment data and creates the converter; nothing is checked until Open is
    ''' called.
    ''' </summary>
    Sub New(ByVal CreditCardInformation As CreditCardInfo)
        Try
            'assign variables provided as paramters and class variables
            mstruCCI = CreditCardInformation

            'instantiate class variables
            mobjConvert = New Convert

        Catch ex As System.Exception : RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one input parameter per sent field, then a return-value parameter, and hands the
    ''' command back unexecuted. If an exception is caught and RaiseException does not rethrow it,
    ''' the assignment at the end is skipped and Open returns Nothing.
    ''' </summary>
    Public Function Open() As SQLServerStoredProcedure
        Try
            'the pCreditCardInfo has not contained a transaction ID
            If mstruCCI.TransactionID.ToString = Nothing Then Throw New System.Exception("CreditCardInformation is invalid.")

            'instantiate class variables against the stored procedure
            Dim SprocObj As SQLServerStoredProcedure = New StoredProcedure("CreditCardPayment")

            'add parameters that have to be passed to the stored procedure
            SprocObj.Parameters.Add("@pTransactionID", mstruCCI.TransactionID, SqlDbType.UniqueIdentifier, 0, ParameterDirection.Input)
            SprocObj.Parameters.Add("@pComputerIPaddress", mstruCCI.ComputerIPaddress, SqlDbType.Char, 15, ParameterDirection.Input)
            SprocObj.Parameters.Add("@pComputerMachineDomainName", mstruCCI.ComputerMachineDomainName, SqlDbType.VarChar, 100, ParameterDirection.Input)
            SprocObj.Parameters.Add("@pEmailAddress", mstruCCI.EmailAddress, SqlDbType.VarChar, 50, ParameterDirection.Input)
            ' The enum goes over as its integer value, so ProductType.Support is sent as 1.
            SprocObj.Parameters.Add("@pProductType", mstruCCI.ProductType, SqlDbType.Int, 4, ParameterDirection.Input)
            ' ProductQuantity is an Int16 but is sent as a 4-byte Int, so every Int16 value fits.
            SprocObj.Parameters.Add("@pProductQuantity", mstruCCI.ProductQuantity, SqlDbType.Int, 4, ParameterDirection.Input)
            SprocObj.Parameters.Add("@pPromoCode", mstruCCI.PromoCode, SqlDbType.VarChar, 10, ParameterDirection.Input)
            SprocObj.Parameters.Add("@pFirstName", mstruCCI.FirstName, SqlDbType.VarChar, 50, ParameterDirection.Input)
            SprocObj.Parameters.Add("@pLastName", mstruCCI.LastName, SqlDbType.VarChar, 50, ParameterDirection.Input)
            SprocObj.Parameters.Add("@pCompanyName", mstruCCI.CompanyName, SqlDbType.VarChar, 50, ParameterDirection.Input)
            ' BillToCompany maps True/False onto the SQL Bit type.
            SprocObj.Parameters.Add("@pBillToCompany", mstruCCI.BillToCompany, SqlDbType.Bit, 0, ParameterDirection.Input)
            SprocObj.Parameters.Add("@pBillingAddress", mstruCCI.BillingAddress, SqlDbType.VarChar, 50, ParameterDirection.Input)
            SprocObj.Parameters.Add("@pBillingAddressCity", mstruCCI.BillingAddressCity, SqlDbType.VarChar, 50, ParameterDirection.Input)
            SprocObj.Parameters.Add("@pBillingAddressState", mstruCCI.BillingAddressState, SqlDbType.VarChar, 50, ParameterDirection.Input)
            ' Each zip structure is flattened to text whose fixed width matches the Char size: 5
            ' here, 4 for the plus-four.
            SprocObj.Parameters.Add("@pBillingAddressZipCode5", mobjConvert.ZipCode5_ToString(mstruCCI.BillingAddressZipCode5), SqlDbType.Char, 5, ParameterDirection.Input)
            SprocObj.Parameters.Add("@pBillingAddressZipCodePlus4", mobjConvert.ZipCodePlus4_ToString(mstruCCI.BillingAddressZipCodePlus4), SqlDbType.Char, 4, ParameterDirection.Input)
            SprocObj.Parameters.Add("@pBillingAddressCountryCode", mobjConvert.CountryCode_ToString(mstruCCI.BillingAddressCountryCode), SqlDbType.Char, 2, ParameterDirection.Input)
            SprocObj.Parameters.Add("@pCreditCardType", mstruCCI.CreditCardType, SqlDbType.Int, 4, ParameterDirection.Input)
            SprocObj.Parameters.Add("@pCreditCardNumber", mstruCCI.CreditCardNumber, SqlDbType.VarChar, 20, ParameterDirection.Input)
            ' The MonthYear value is formatted as text through ConvertZ into a fixed 7-character
            ' Char parameter.
            SprocObj.Parameters.Add("@pCreditCardExpirationDate", ConvertZ.MonthYearToString(mstruCCI.CreditCardExpirationDate), SqlDbType.Char, 7, ParameterDirection.Input)
            ' Char(4) leaves room for the fourth character that four-digit Amex codes use.
            SprocObj.Parameters.Add("@pCreditCardVerifyCode", mobjConvert.CreditCardVerifyCode_ToString(mstruCCI.CreditCardVerifyCode), SqlDbType.Char, 4, ParameterDirection.Input)
            ' @pRTN receives the procedure's integer return status once the command is executed;
            ' the 0 is only its starting value.
            SprocObj.Parameters.Add("@pRTN", 0, SqlDbType.Int, 4, ParameterDirection.ReturnValue)

            Open = SprocObj

        Catch ex As System.Exception : RaiseException(ex)
        End Try
    End Function

End Class
