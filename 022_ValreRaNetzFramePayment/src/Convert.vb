Imports System.Text
Imports ValreRa.NetzFrame.Syztem

<Serializable()> Public Class Convert : Inherits ObjectZ
    Public WarningMessage As String

    Public Function ZipCode5_ToString(ByVal aZipCode5 As ZipCode5) As String
        Try
            'instantiate class variables
            Dim returnValue As New StringBuilder

            'like a numeric string each of the chars should have a value
            If aZipCode5.One <> "" Then returnValue.Append(aZipCode5.One) Else Throw New System.Exception("aZipCode5.One is nothing.")
            If aZipCode5.Two <> "" Then returnValue.Append(aZipCode5.Two) Else Throw New System.Exception("aZipCode5.Two is nothing.")
            If aZipCode5.Three <> "" Then returnValue.Append(aZipCode5.Three) Else Throw New System.Exception("aZipCode5.Three is nothing.")
            If aZipCode5.Four <> "" Then returnValue.Append(aZipCode5.Four) Else Throw New System.Exception("aZipCode5.Four is nothing.")
            If aZipCode5.Five <> "" Then returnValue.Append(aZipCode5.Five) Else Throw New System.Exception("aZipCode5.Five is nothing.")

            'return the return value
            ZipCode5_ToString = returnValue.ToString

        Catch ex As System.Exception : RaiseException(ex)
        End Try
    End Function
    Public Function ZipCodePlus4_ToString(ByVal aZipCodePlus4 As ZipCodePlus4) As String
        Try
            'instantiate class variables
            Dim returnValue As New StringBuilder

            'like a numeric string each of the chars should have a value
            If aZipCodePlus4.One <> "" Then returnValue.Append(aZipCodePlus4.One) Else Throw New System.Exception("aZipCodePlus4.One is nothing.")
            If aZipCodePlus4.Two <> "" Then returnValue.Append(aZipCodePlus4.Two) Else Throw New System.Exception("aZipCodePlus4.Two is nothing.")
            If aZipCodePlus4.Three <> "" Then returnValue.Append(aZipCodePlus4.Three) Else Throw New System.Exception("aZipCodePlus4.Three is nothing.")
            If aZipCodePlus4.Four <> "" Then returnValue.Append(aZipCodePlus4.Four) Else Throw New System.Exception("aZipCodePlus4.Four is nothing.")

            'return the return value
            ZipCodePlus4_ToString = returnValue.ToString

        Catch ex As System.Exception : RaiseException(ex)
        End Try
    End Function

    Public Function CreditCardVerifyCode_ToString(ByVal aCreditCardVerifyCode As CreditCardVerifyCode) As String
        Try
            'instantiate class variables
            Dim returnValue As New StringBuilder

            'like a numeric string each of the chars should have a value
            If aCreditCardVerifyCode.One <> "" Then returnValue.Append(aCreditCardVerifyCode.One) Else Throw New System.Exception("aCreditCardVerifyCode.One is nothing.")
            If aCreditCardVerifyCode.Two <> "" Then returnValue.Append(aCreditCardVerifyCode.Two) Else Throw New System.Exception("aCreditCardVerifyCode.Two is nothing.")
            If aCreditCardVerifyCode.Three <> "" Then returnValue.Append(aCreditCardVerifyCode.Three) Else Throw New System.Exception("aCreditCardVerifyCode.Three is nothing.")

            'Amex has four digits on the front of the credit card
            If aCreditCardVerifyCode.AmexHasFour <> ControlChars.NullChar Then returnValue.Append(aCreditCardVerifyCode.AmexHasFour) Else WarningMessage = "aCreditCardVerifyCode.AmexHasFour is nothing."

            'return the return value
            CreditCardVerifyCode_ToString = returnValue.ToString

        Catch ex As System.Exception : RaiseException(ex)
        End Try
    End Function
    Public Function CountryCode_ToString(ByVal aCountryCode As CountryCode) As String
        Try
            'instantiate class variables
            Dim returnValue As New StringBuilder

            'like a numeric string each of the chars should have a value
            If aCountryCode.One <> "" Then returnValue.Append(aCountryCode.One) Else Throw New System.Exception("aCountryCode.One is nothing.")
            If aCountryCode.Two <> "" Then returnValue.Append(aCountryCode.Two) Else Throw New System.Exception("aCountryCode.Two is nothing.")

            'return the return value
            CountryCode_ToString = returnValue.ToString

        Catch ex As System.Exception : RaiseException(ex)
        End Try
    End Function

End Class
