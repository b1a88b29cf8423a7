''*****************************************************************************
''File                 : StringZ.vb
''Type                 : StringZ
''*****************************************************************************
Imports ValreRa.NetzFrame.Syztem

''' <summary>
''' String helpers that work on both StringBuilder and String inputs: inclusive substrings, removing
''' spaces or a fixed number of characters from either end, character-class tests, next-word lookup
''' and stripping the last dot-separated part. The companion types add a GUID-format check, a short
''' random identifier, typed conversion of text and a month/year formatter. Trim runs TrimLeft and
''' then TrimRight, and ValidAsString calls IsAllNumbersAndLetters before its hex parse. The
''' StringBuilder overloads without a count edit the caller's builder in place, while the counted
''' ones build a new builder. Errors in StringZ go to the inherited RaiseException; GuidZ and
''' ConvertZ each define their own.
''' </summary>
<Serializable()> _
Public Class StringZ
  Inherits ObjectZ

#Region " Include "
#End Region

#Region " Constructor "
  Public Sub New()
  End Sub
#End Region

#Region " Destructor "
#End Region

#Region " Access "
#End Region

#Region " Assign "
#End Region

#Region " Methods Public "

  ''' <summary>
  ''' Start and Finish are both inclusive, so ("abcdef",1,3) yields "bcd", and a Finish below Start
  ''' yields an empty builder. Only IndexOutOfRangeException is routed to RaiseException; any other
  ''' exception reaches the caller.
  ''' </summary>
  Public Function Substr(ByVal Stringz As System.Text.StringBuilder, _
                         ByVal Start As Integer, _
                         ByVal Finish As Integer) As System.Text.StringBuilder

    Dim Counter As Integer
    Dim TmpSubs As System.Text.StringBuilder

    Try

      TmpSubs = New System.Text.StringBuilder

      For Counter = Start To Finish
        TmpSubs.Append(Stringz(Counter))
      Next

      Return TmpSubs

    Catch ex As System.IndexOutOfRangeException

      RaiseException(ex)

    End Try

  End Function

  ''' <summary>
  ''' Returns the same builder it was given, now changed, because both helpers call Remove on it.
  ''' </summary>
  Public Function Trim(ByVal StringZ As System.Text.StringBuilder) As System.Text.StringBuilder

    Try

      StringZ = TrimLeft(StringZ)
      StringZ = TrimRight(StringZ)

      Return StringZ

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

  ''' <summary>
  ''' The loop stops at the first non-space, so Counter ends as the number of leading spaces. For "
  ''' ab", Counter is 2 and Remove(0,2) leaves "ab". If every character is a space, Counter ends
  ''' equal to the length and everything is removed; empty input gives Remove(0,0). Only the space
  ''' character is trimmed, not tabs.
  ''' </summary>
  Public Function TrimLeft(ByVal StringZ As System.Text.StringBuilder) As System.Text.StringBuilder

    Dim Counter As Integer
    Dim Length As Integer

    Try

      Length = StringZ.Length - 1

      For Counter = 0 To Length

        If StringZ(Counter) <> " " Then
          Exit For
        End If

      Next

      StringZ.Remove(0, Counter)

      Return StringZ

    Catch ex As Exception

      RaiseException(ex)

    End Try
  End Function

  ''' <summary>
  ''' Walks backward, counting trailing spaces in TrimLenght. After the loop, Counter holds the
  ''' index of the last non-space, so adding one gives the index where the spaces begin. For "ab  ",
  ''' Counter ends at 1, becomes 2, and Remove(2,2) leaves "ab". An all-space input ends at -1,
  ''' becomes 0, and loses every character.
  ''' </summary>
  Public Function TrimRight(ByVal StringZ As System.Text.StringBuilder) As System.Text.StringBuilder

    Dim Counter As Integer
    Dim Length As Integer
    Dim TrimLenght As Integer

    Try

      Length = StringZ.Length - 1

      For Counter = Length To 0 Step -1

        If StringZ(Counter) <> " " Then
          Exit For
        End If

        TrimLenght = TrimLenght + 1
      Next

      Counter = Counter + 1

      StringZ.Remove(Counter, TrimLenght)
      Return StringZ

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

  ''' <summary>
  ''' Builds a new builder from index HowMany to the end and leaves the input untouched. "abcdef"
  ''' with 2 gives "cdef", and a HowMany at or past the length gives an empty result.
  ''' </summary>
  Public Function TrimLeft(ByVal StringZ As System.Text.StringBuilder, ByVal HowMany As Short) As System.Text.StringBuilder

    Dim Counter As Integer
    Dim Length As Integer

    Try

      Length = StringZ.Length - 1
      TrimLeft = New System.Text.StringBuilder

      For Counter = HowMany To Length
        TrimLeft.Append(StringZ(Counter))
      Next

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

  ''' <summary>
  ''' Copies indexes 0 through Length-HowMany into a new builder, which drops the last HowMany
  ''' characters. For "abcdef" with 2, Length is 5, so indexes 0 to 3 are kept and the result is
  ''' "abcd".
  ''' </summary>
  Public Function TrimRight(ByVal StringZ As System.Text.StringBuilder, ByVal HowMany As Short) As System.Text.StringBuilder

    Dim Counter As Integer
    Dim Length As Integer

    Try

      Length = StringZ.Length - 1
      TrimRight = New System.Text.StringBuilder

      For Counter = 0 To Length - HowMany
        TrimRight.Append(StringZ(Counter))
      Next

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

  ''' <summary>
  ''' String version of the builder Substr, with the same inclusive bounds and the same narrow
  ''' catch.
  ''' </summary>
  Public Function Substr(ByVal Stringz As String, _
                         ByVal Start As Integer, _
                         ByVal Finish As Integer) As String

    Dim Counter As Integer
    Dim TmpSubs As System.Text.StringBuilder

    Try

      TmpSubs = New System.Text.StringBuilder

      For Counter = Start To Finish
        TmpSubs.Append(Stringz(Counter))
      Next

      Return TmpSubs.ToString

    Catch ex As System.IndexOutOfRangeException

      RaiseException(ex)

    End Try

  End Function

  ''' <summary>
  ''' Strings are immutable, so each step reassigns the local StringZ; the caller's string is never
  ''' changed.
  ''' </summary>
  Public Function Trim(ByVal StringZ As String) As String

    Try

      StringZ = TrimLeft(StringZ)
      StringZ = TrimRight(StringZ)

      Return StringZ

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

  Public Function TrimLeft(ByVal StringZ As String) As String

    Dim Counter As Integer
    Dim Length As Integer

    Try

      Length = StringZ.Length - 1

      For Counter = 0 To Length

        If StringZ(Counter) <> " " Then
          Exit For
        End If

      Next

      StringZ = StringZ.Remove(0, Counter)

      Return StringZ

    Catch ex As Exception

      RaiseException(ex)

    End Try
  End Function

  Public Function TrimRight(ByVal StringZ As String) As String

    Dim Counter As Integer
    Dim Length As Integer
    Dim TrimLenght As Integer

    Try

      Length = StringZ.Length - 1

      For Counter = Length To 0 Step -1

        If StringZ(Counter) <> " " Then
          Exit For
        End If

        TrimLenght = TrimLenght + 1
      Next

      Counter = Counter + 1
      StringZ = StringZ.Remove(Counter, TrimLenght)

      Return StringZ

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

  Public Function TrimLeft(ByVal StringZ As String, ByVal HowMany As Integer) As String

    Dim Counter As Integer
    Dim Length As Integer
    Dim ReturnString As System.Text.StringBuilder

    Try

      ReturnString = New System.Text.StringBuilder
      Length = StringZ.Length - 1

      For Counter = HowMany To Length
        ReturnString.Append(StringZ(Counter))
      Next

      Return ReturnString.ToString

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

  Public Function TrimRight(ByVal StringZ As String, _
                            ByVal HowMany As Integer) As String

    Dim Counter As Integer
    Dim Length As Integer
    Dim ReturnString As System.Text.StringBuilder

    Try

      ReturnString = New System.Text.StringBuilder
      Length = StringZ.Length - 1

      For Counter = 0 To Length - HowMany
        ReturnString.Append(StringZ(Counter))
      Next

      Return ReturnString.ToString

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

  ''' <summary>
  ''' An empty string returns True because the loop never runs. Char.IsDigit and Char.IsLetter
  ''' accept any Unicode decimal digit or letter, not only ASCII ones, so "é1" passes.
  ''' </summary>
  Public Function IsAllNumbersAndLetters(ByVal TestString As String) As Boolean

    Dim Counter As Integer
    Dim Length As Integer
    Dim SB As System.Text.StringBuilder
    Dim CharToTest As Char

    Try

      SB = New System.Text.StringBuilder(TestString)
      Length = SB.Length - 1

      For Counter = 0 To Length

        CharToTest = SB(Counter)

        If (Char.IsDigit(CharToTest) = False) And (Char.IsLetter(CharToTest) = False) Then
          IsAllNumbersAndLetters = False
          Exit Function
        End If

      Next

      IsAllNumbersAndLetters = True

    Catch ex As Exception

      RaiseException(ex)

    End Try


  End Function


  ''' <summary>
  ''' As with the other tests, "" counts as all letters.
  ''' </summary>
  Public Function IsAllLetters(ByVal TestString As String) As Boolean

    Dim Counter As Integer
    Dim Length As Integer
    Dim SB As System.Text.StringBuilder
    Dim CharToTest As Char

    Try

      SB = New System.Text.StringBuilder(TestString)
      Length = SB.Length - 1

      For Counter = 0 To Length

        CharToTest = SB(Counter)

        If (Char.IsLetter(CharToTest) = False) Then
          IsAllLetters = False
          Exit Function
        End If

      Next

      IsAllLetters = True

    Catch ex As Exception

      RaiseException(ex)

    End Try


  End Function

  ''' <summary>
  ''' Signs, spaces and decimal points fail this test, while "" returns True.
  ''' </summary>
  Public Function IsAllNumbers(ByVal TestString As String) As Boolean

    Dim Counter As Integer
    Dim Length As Integer
    Dim SB As System.Text.StringBuilder
    Dim CharToTest As Char

    Try

      SB = New System.Text.StringBuilder(TestString)
      Length = SB.Length - 1

      For Counter = 0 To Length

        CharToTest = SB(Counter)

        If (Char.IsDigit(CharToTest) = False) Then
          IsAllNumbers = False
          Exit Function
        End If

      Next

      IsAllNumbers = True

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

  ''' <summary>
  ''' InStr is 1-based but the indexer is 0-based, so InStr plus the word length points one past the
  ''' match and skips the single character that follows it. For "set name Bob" and "name", InStr is
  ''' 5 and StartIndex is 9, which is "B". Copying then stops at the next space or at the end,
  ''' giving "Bob". Only the first occurrence counts, and a missing word gives "".
  ''' </summary>
  Public Function NextWord(ByVal InThis As String, ByVal AfterThisWord As String) As String

    Dim Counter As Integer
    Dim StartIndex As Integer
    Dim Length As Integer
    Dim TmpString As System.Text.StringBuilder

    Try

      If InStr(InThis, AfterThisWord) = 0 Then
        Return ""
      End If
      StartIndex = InStr(InThis, AfterThisWord) + Len(AfterThisWord)
      Length = Len(InThis) - 1
      TmpString = New System.Text.StringBuilder

      For Counter = StartIndex To Length

        If InThis(Counter) = " " Then
          Exit For
        End If
        TmpString.Append(InThis(Counter))
      Next

      Return TmpString.ToString

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

  ''' <summary>
  ''' Splits on dots, rejoins every part except the last with dots, then trims trailing dots, so
  ''' "report.v2.txt" gives "report.v2". Because TrimEnd removes every trailing dot, "a..txt" yields
  ''' "a".
  ''' </summary>
  Public Function RemoveLastDotString(ByVal FileName As String) As String

    Dim Parts() As String
    Dim Counter As Integer
    Dim Length As Integer
    Dim TmpString As System.Text.StringBuilder

    Try

      If InStr(FileName, ".") <= 0 Then
        Return FileName
      End If

      Parts = FileName.Split(New Char() {"."c})
      Length = Parts.Length - 2
      TmpString = New System.Text.StringBuilder

      For Counter = 0 To Length
        TmpString.Append(Parts(Counter) & ".")
      Next

      Return TmpString.ToString.TrimEnd(New Char() {"."c})

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

  ''' <summary>
  ''' Joins the values into one text with the delimiter between each two, e.g. "a;b;c".
  ''' </summary>
  Public Shared Sub Delimit(ByRef Delimited As String, ByRef Values As String(), ByVal Delimiter As Char)

    Try

      ' The joined text comes back through the ByRef Delimited. Being Shared, this method reports
      ' errors directly to Syztem.Xception.Handler.
      Delimited = String.Join(Delimiter.ToString, Values)

    Catch ex As Exception

      Syztem.Xception.Handler(ex)

    End Try

  End Sub

#End Region

#Region " Methods Friend "
#End Region

#Region " Methods Protected "
#End Region

#Region " Methods Private "
#End Region

#Region " Properties "
#End Region

End Class

''' <summary>
''' Does not inherit ObjectZ, so it defines its own RaiseException.
''' </summary>
<Serializable()> _
Public Class GuidZ

#Region " Include "
#End Region

#Region " Constructor "
#End Region

#Region " Destructor "
#End Region

#Region " Access "
#End Region

#Region " Assign "
#End Region

#Region " Methods Public "

  ''' <summary>
  ''' Accepts only the 36-character hyphenated layout of five groups sized 8-4-4-4-12, so a
  ''' 38-character braced form fails the first test. A Nothing argument throws on Length and goes to
  ''' RaiseException, after which the function yields False if the handler returns.
  ''' </summary>
  Public Shared Function ValidAsString(ByVal GUIDstring As String) As Boolean

    Dim Parts() As String
    Dim Counter As Integer
    Dim Length As Integer
    Dim StringZ As StringZ

    Try

      If GUIDstring.Length <> 36 Then
        Return False
      End If

      Parts = GUIDstring.Split(New Char() {"-"c})

      If Parts.GetUpperBound(0) <> 4 Then
        Return False
      End If

      If Parts(0).Length <> 8 Then
        Return False
      End If

      If Parts(1).Length <> 4 Then
        Return False
      End If

      If Parts(2).Length <> 4 Then
        Return False
      End If

      If Parts(3).Length <> 4 Then
        Return False
      End If

      If Parts(4).Length <> 12 Then
        Return False
      End If

      ' No group is longer than twelve hex digits (48 bits), so the Long parse below cannot
      ' overflow. A letter outside a-f, such as "g", makes it fail.
      Length = Parts.Length - 1
      StringZ = New StringZ

      For Counter = 0 To Length

        ' Letters and digits alone are not enough: each group must read as hex digits.
        If StringZ.IsAllNumbersAndLetters(Parts(Counter)) = False OrElse Not Long.TryParse(Parts(Counter), Globalization.NumberStyles.AllowHexSpecifier, Nothing, 0L) Then
          Return False
        End If

      Next

      Return True

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

  ''' <summary>
  ''' Returns the first group of a new GUID in its default hyphenated text: eight hex characters,
  ''' which hold 32 of the GUID's 128 bits.
  ''' </summary>
  Public Shared Function [Short]() As String

    Dim NewGuid As String

    Try

      NewGuid = Guid.NewGuid.ToString
      Return NewGuid.Split(New Char() {"-"c})(0)

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

#End Region

#Region " Methods Friend "
#End Region

#Region " Methods Protected "

  ''' <summary>
  ''' If the shared handler itself throws, that message is written to the Windows event log under
  ''' the Guidz source name and is not rethrown.
  ''' </summary>
  Protected Shared Sub RaiseException(ByVal ex As Exception)

    Try

      Syztem.Xception.Handler(ex)

    Catch ex2 As Exception

      System.Diagnostics.EventLog.WriteEntry("ValreRa.NetzFrame.Data.Guidz", ex2.Message, EventLogEntryType.Error)

    End Try

  End Sub

#End Region

#Region " Methods Private "
#End Region

#Region " Properties "
#End Region

End Class

<Serializable()> _
Public Class ConvertZ

#Region " Include "
#End Region

#Region " Constructor "
#End Region

#Region " Destructor "
#End Region

#Region " Access "
#End Region

#Region " Assign "
#End Region

#Region " Methods Public "

  ''' <summary>
  ''' The type name is matched case-insensitively, so "Int32" and "int32" both work. XmlConvert
  ''' parses culture-independent XML Schema forms, so "1" and "true" are both valid booleans, while
  ''' "1,5" is not a valid double. An unknown type or a Nothing Value goes to RaiseException, and
  ''' the function then returns Nothing if the handler returns.
  ''' </summary>
  Public Shared Function StringToTypedValue(ByVal Type As String, ByVal Value As String) As Object


    Try

      If Value Is Nothing Then
        Throw New Exception("Value is nothing.")
      End If

      Select Case Type.ToLower

        Case "string"
          Return Value

        Case "int16"
          Return Xml.XmlConvert.ToInt16(Value)

        Case "int32"
          Return Xml.XmlConvert.ToInt32(Value)

        Case "int64"
          Return Xml.XmlConvert.ToInt64(Value)

        Case "boolean"
          Return Xml.XmlConvert.ToBoolean(Value)

        Case "double"
          Return Xml.XmlConvert.ToDouble(Value)


        Case Else
          Throw New Exception("Case Type.ToLower error.")

      End Select

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

  ''' <summary>
  ''' Checks only lengths, not digits: Month must be two characters and Year four. "07" with a
  ''' four-character year gives "07/" followed by the year, while "7" returns the text "Error".
  ''' </summary>
  Public Shared Function MonthYearToString(ByVal aMonthYear As ValreRa.NetzFrame.Data.MonthYear) As String

    Try

      If aMonthYear.Month.Length <> 2 Then
        Return "Error"
      End If

      If aMonthYear.Year.Length <> 4 Then
        Return "Error"
      End If

      Return aMonthYear.Month + "/" + aMonthYear.Year

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

#End Region

#Region " Methods Friend "
#End Region

#Region " Methods Protected "

  ''' <summary>
  ''' Same fallback as in GuidZ, logged under the Convertz source name.
  ''' </summary>
  Protected Shared Sub RaiseException(ByVal ex As Exception)

    Try

      Syztem.Xception.Handler(ex)

    Catch ex2 As Exception

      System.Diagnostics.EventLog.WriteEntry("ValreRa.NetzFrame.Data.Convertz", ex2.Message, EventLogEntryType.Error)

    End Try

  End Sub

#End Region

#Region " Methods Private "
#End Region

#Region " Properties "
#End Region

End Class

''' <summary>
''' Month and year are both kept as text; Dim fields in a structure are public, which is how
''' ConvertZ reads them.
''' </summary>
<Serializable()> _
Public Structure MonthYear
  Dim Month As String
  Dim Year As String
End Structure
