' Checks whether text is a valid email address or money amount and reports the outcome in a Result
' with a success flag and a message. Each check stops at the first failed rule, and unexpected
' exceptions go to RaiseException.
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization

<Serializable()> _
Public Structure Result
    Public Succeeded As Boolean
    Public Message As String

End Structure

<Serializable()> _
Public Class Check
    Inherits ValreRa.NetzFrame.Syztem.ObjectZ

    Public Function EmailAddress(ByVal Input As String) As Result

        Try

            Input = Input.Trim

            If Input = "" Then
                EmailAddress.Succeeded = False
                EmailAddress.Message = "Email address must not be blank."
                Exit Function
            End If

            If Not Regex.IsMatch(Input, "^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,}|[0-9]{1,3})(\]?)$") Then
                EmailAddress.Succeeded = False
                EmailAddress.Message = "Email address is not valid."
                Exit Function
            End If

            EmailAddress.Succeeded = True
            EmailAddress.Message = "OK"
        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Function

    Public Function Money(ByVal Input As String) As Result

        Try

            Dim parts() As String = Input.Split(".")

            ' Exactly one dot is required: "12.50" passes, while "12" and "1.2.3" fail.
            If parts.Length <> 2 Then
                Money.Succeeded = False
                Money.Message = "Money format is not valid."
                Exit Function
            End If

            Dim s As String

            For Each s In parts
                Dim i As Integer
                Try
                    ' Empty parts fail here, so "12." is rejected.
                    If Not Regex.IsMatch(s, "^[0-9]+$") Then Throw New FormatException()
                    ' Digit runs too large for Integer, such as "99999999999.00", overflow here
                    ' and are reported as a format failure.
                    i = CType(s, Integer)
                Catch
                    Money.Succeeded = False
                    Money.Message = "Money must be all digits with a decimal point."
                    Exit Function
                End Try
            Next

            Money.Succeeded = True
            Money.Message = "OK"
        Catch ex As Exception
            RaiseException(ex)
        End Try


    End Function
End Class
