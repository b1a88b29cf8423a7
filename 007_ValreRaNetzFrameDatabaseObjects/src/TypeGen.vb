' Builds string arrays of the member names of the SqlDbType, OracleType, DB2Type and OleDbType
' enumerations. Each function casts every integer in a fixed range to its enum and stores the
' ToString result at the same index, so an index equals its enum value. On an error a function
' passes the exception to RaiseException and then returns Nothing.
Imports ValreRa.NetzFrame.Syztem

<Serializable()> Public Class TypeGen

    Public Shared Function SQLDB() As String()
        Try
            Dim i As Int16
            Dim t As SqlDbType
            ' A bound of 23 gives 24 slots, indexes 0 to 23. A value with no named member would be
            ' stored as its digits.
            Dim lst(23) As String
            For i = 0 To 23
                t = i
                lst(i) = t.ToString
            Next
            Return lst
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function

    Public Shared Function OracleDB() As String()
        Try
            Dim i As Int16
            Dim t As System.Data.OracleClient.OracleType
            Dim lst(30) As String
            For i = 0 To 30
                ' The skipped indexes stay Nothing, so callers must allow for empty slots.
                If Not i = 0 And Not i = 17 And Not i = 21 Then
                    t = i
                    lst(i) = t.ToString
                End If
            Next
            Return lst
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function

    Public Shared Function DB2DB() As String()
        Try
            Dim i As Int16
            Dim t As IBM.Data.DB2.DB2Type
            Dim lst(26) As String
            For i = 0 To 26
                t = i
                lst(i) = t.ToString
            Next
            Return lst
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function

    Public Shared Function OLEDB() As String()
        Try
            Dim i As Int16
            Dim t As System.Data.OleDb.OleDbType
            Dim lst(21) As String
            For i = 0 To 21
                ' Indexes 1 and 15 are left as Nothing, in the same way as the skipped slots in
                ' OracleDB.
                If Not i = 1 And Not i = 15 Then
                    t = i
                    lst(i) = t.ToString
                End If
            Next
            Return lst
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function

#Region " Exception "
    Protected Shared Sub RaiseException(ByVal Ex As Exception)
        Try
            ' Only an exception thrown by the handler itself reaches the event log below.
            Xception.Handler(Ex)
        Catch Except As Exception
            System.Diagnostics.EventLog.WriteEntry("ValreRa.NetzFrame.Data.base.Objects.TypeGen", Except.Message, System.Diagnostics.EventLogEntryType.Error)
        End Try
    End Sub
#End Region

End Class
