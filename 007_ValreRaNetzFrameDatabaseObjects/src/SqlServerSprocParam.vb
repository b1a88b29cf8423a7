Imports System.Data
''' <summary> Sql Server Sproc Param - min base for sql server sproc. </summary>
''' <remarks> Versions 1.0.1 </remarks>
<Serializable()> Public Class SqlServerSprocParam
    Inherits SQLServer_SprocParam
    Private mValue As Object = Nothing
    ''' <summary> Sql param value. </summary>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Property Value() As Object
        Get
            Return mValue
        End Get
        Set(ByVal value As Object)
            ' Applies only to Bit parameters given a String. The listed words, in any case, become
            ' Boolean, and any other string, such as "1", is stored unchanged. SqlDbType must be
            ' set before Value, or the string is stored as is.
            If Me.SqlDbType = System.Data.SqlDbType.Bit And TypeOf value Is String Then
                Select Case value.ToString.ToLower
                    Case "true" : mValue = True
                    Case "false" : mValue = False
                    Case "t" : mValue = True
                    Case "f" : mValue = False
                    Case "yes" : mValue = True
                    Case "no" : mValue = False
                    Case Else : mValue = value
                End Select
            Else : mValue = value
            End If
            MyBase.Value = mValue
        End Set
    End Property

End Class
