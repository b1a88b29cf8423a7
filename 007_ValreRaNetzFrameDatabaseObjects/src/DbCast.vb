''' <summary> Module DbCast - DBNull cast to full typed objects. </summary>
''' <remarks> Versions 1.0.1 </remarks>
Public Module DbCast
    ''' <summary> Cast object as object - (DBNull:Nothing). </summary>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Function O(ByVal value As Object) As Object
        ' DBNull is tested first because Convert throws InvalidCastException on DBNull; a VB
        ' Nothing is not DBNull and goes on to Convert.
        If Convert.IsDBNull(value) Then
            Return Nothing
        Else : Return CType(value, Object)
        End If
    End Function
    ''' <summary> Cast object as long - (DBNull:0). </summary>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Function L(ByVal value As Object) As Long
        ' Other values go through Convert, so numeric strings parse and fractions round to even,
        ' e.g. 2.5 gives 2 and 3.5 gives 4; out-of-range values throw OverflowException.
        If Convert.IsDBNull(value) Then
            Return 0
        Else : Return Convert.ToInt64(value)
        End If
    End Function
    ''' <summary> Cast object as integer - (DBNull:0). </summary>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Function I(ByVal value As Object) As Integer
        If Convert.IsDBNull(value) Then
            Return 0
        Else : Return Convert.ToInt32(value)
        End If
    End Function
    ''' <summary> Cast object as string - (DBNull:Nothing). </summary>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Function S(ByVal value As Object) As String
        If Convert.IsDBNull(value) Then
            Return Nothing
        Else : Return Convert.ToString(value)
        End If
    End Function
    ''' <summary> Cast object as boolean - (DBNull:False). </summary>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Function B(ByVal value As Object) As Boolean
        ' Convert.ToBoolean treats any nonzero number as True and accepts "True"/"False" in any
        ' case; other strings throw FormatException.
        If Convert.IsDBNull(value) Then
            Return False
        Else : Return Convert.ToBoolean(value)
        End If
    End Function
    ''' <summary> Cast object as date - (DBNull:DateTime.MinValue). </summary>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Function D(ByVal value As Object) As Date
        If Convert.IsDBNull(value) Then
            ' A null date comes back as DateTime.MinValue, so a stored DateTime.MinValue cannot be
            ' told apart from DBNull.
            Return DateTime.MinValue
        Else : Return Convert.ToDateTime(value)
        End If
    End Function
End Module
