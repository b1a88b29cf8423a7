''*****************************************************************************
''File                 : Array.vb
''Type                 : ArrayZ
''*****************************************************************************
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.Memory

''' <summary>
''' Compares two string arrays and reports, for each value, whether it occurs in both arrays or in
''' only one, using shared helpers for the linear lookups. Match makes two passes: first over Array1
''' checking Array2, then over Array2 checking Array1. Each pass calls Found for every element and
''' stores the value with its MatchResult in a Cortex. Find returns the first index of an exact or
''' space-trimmed match, or -1, while Found only answers yes or no and accepts a Nothing array.
''' </summary>
<Serializable()> _
Public Class ArrayZ
  Inherits ObjectZ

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

#Region " Types "

  ''' <summary>
  ''' Codes that Match stores for each value; NotInArray1 and NotInArray2 name the array the value
  ''' is missing from.
  ''' </summary>
  Public Enum MatchResult
    Matched = 0
    NotInArray1 = 1
    NotInArray2 = 2
  End Enum

#End Region

#Region " Methods Public "

  ''' <summary>
  ''' With {"a","b"} and {"b","c"}, the result gets a as NotInArray2, b as Matched from each pass,
  ''' and c as NotInArray1. If one array is Nothing, its pass is skipped and Found marks every
  ''' element of the other array as missing.
  ''' </summary>
  Public Function Match(ByVal Array1() As String, _
                        ByVal Array2() As String) As Cortex

    Dim Result As MatchResult
    Dim Instance As String
    Dim Matched As Cortex

    Try

      Result = New MatchResult
      Matched = New Cortex

      If Array1 IsNot Nothing Then
        For Each Instance In Array1
          If ArrayZ.Found(Instance, Array2) Then
            Result = MatchResult.Matched
            Matched.Add(Instance, Result, True)
          Else
            Result = MatchResult.NotInArray2
            Matched.Add(Instance, Result, True)
          End If
        Next
      End If

      If Array2 IsNot Nothing Then
        For Each Instance In Array2
          If ArrayZ.Found(Instance, Array1) Then
            Result = MatchResult.Matched
            Matched.Add(Instance, Result, True)
          Else
            Result = MatchResult.NotInArray1
            Matched.Add(Instance, Result, True)
          End If
        Next
      End If

      Return Matched

    Catch ex As Exception

      RaiseException(ex)

    End Try

  End Function

#End Region

#Region " Methods Shared "

  ''' <summary>
  ''' Linear scan that returns the first index equal to This, or -1. InArray must not be Nothing,
  ''' because its upper bound is read outside any guard. VB string equality treats Nothing and "" as
  ''' equal.
  ''' </summary>
  Public Overloads Shared Function Find(ByVal This As String, _
                                        ByVal InArray() As String) As Integer

    Dim Counter As Integer
    Dim Instance As String
    Dim UpperBound As Integer

    UpperBound = InArray.GetUpperBound(0)

    For Counter = 0 To UpperBound

      Instance = InArray(Counter)

      If InArray(Counter) = This Then
        Return Counter
      End If

    Next

    Return -1

  End Function

  ''' <summary>
  ''' With TrimCompare, Trim strips spaces from both ends of both strings, so " a " is found at the
  ''' slot holding "a".
  ''' </summary>
  Public Overloads Shared Function Find(ByVal This As String, _
                                        ByVal InArray() As String, _
                                        ByVal TrimCompare As Boolean) As Integer

    Dim Counter As Integer
    Dim UpperBound As Integer

    UpperBound = InArray.GetUpperBound(0)

    For Counter = 0 To UpperBound

      If TrimCompare Then

        If Trim(InArray(Counter)) = Trim(This) Then
          Return Counter
        End If

      Else

        If InArray(Counter) = This Then
          Return Counter
        End If

      End If

    Next

    Return -1

  End Function

  ''' <summary>
  ''' Returns False rather than failing when InArray is Nothing, which Match relies on when either
  ''' array is missing.
  ''' </summary>
  Public Shared Function Found(ByVal This As String, _
                               ByVal InArray() As String) As Boolean

    Dim Counter As Integer
    Dim Instance As String
    Dim UpperBound As Integer

    If InArray Is Nothing = False Then

      UpperBound = InArray.GetUpperBound(0)

      For Counter = 0 To UpperBound

        Instance = InArray(Counter)

        If InArray(Counter) = This Then
          Return True
        End If

      Next

    End If

    Return False

  End Function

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
