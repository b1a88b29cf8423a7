' Holds one connection per database provider (SQL Server, OLE DB, Oracle, DB2 and ODBC) behind
' five private interface implementations, so callers reach it only through those interfaces. Each
' Connect call returns the held connection when it is already open. Otherwise it builds a fresh
' ConnectionString from the configuration and connection list given to the constructor, then
' creates and opens the provider connection. Disconnect closes the connection but keeps the
' object, so the next Connect replaces it with a new one. Provider info messages and
' ConnectionString events are routed into the inherited RaiseException and RaiseMessage calls and
' the per-interface Print events.
Option Explicit On 

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports IBM.Data.DB2
Imports System.Data.Odbc.OdbcConnection
Imports ValreRa.NetzFrame.Memory.Alternative.Collections
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.base.Objects
Imports System.Collections.Specialized

Namespace ValreRa.NetzFrame.Data.base

''' <summary>
''' Every member that implements the interfaces is Private, so a caller must cast to DB2CONN,
''' ODBCCONN, SQLSVRCONN, OLEDBCONN or ORACLECONN to use it. One instance can hold all five provider
''' connections at the same time.
''' </summary>
<Serializable()> _
    Public Class Connection

        Inherits Syztem.ObjectZ
        Implements DB2CONN
        Implements ODBCCONN
        Implements SQLSVRCONN
        Implements OLEDBCONN
        Implements ORACLECONN

        ''' <summary>
        ''' Each provider field is declared WithEvents so its InfoMessage handler below is attached
        ''' automatically. When a Connect method assigns a new connection, the handler is detached
        ''' from the old object and attached to the new one.
        ''' </summary>
        Private WithEvents mobjOLEConnection As OleDbConnection       'Need this instantiated for OLE Db
        Private WithEvents mobjORACLEConnection As OracleClient.OracleConnection
        ''' <summary>
        ''' Each interface exposes its own Print event, which is implemented here by a separate
        ''' private event. Only the SQL Server and OLE DB info-message handlers raise one.
        ''' </summary>
        Private Event SQLSVRCONN_Print(ByVal Message As PrintMessage) Implements SQLSVRCONN.Print
        Private WithEvents mobjDB2Connection As DB2Connection
        Private WithEvents mobjODBCConnection As Odbc.OdbcConnection
        ''' <summary>
        ''' Replaced on every Connect call for any provider, so the forwarded events at the end of
        ''' the class come from the most recently built connection string.
        ''' </summary>
        Private WithEvents mobjConnectionString As ConnectionString
        Private Event OLEDBCONN_Print(ByVal Message As PrintMessage) Implements OLEDBCONN.Print
        Private WithEvents mobjSQLConnection As SqlConnection
        Private Event ODBCCONN_Print(ByVal Message As PrintMessage) Implements ODBCCONN.Print
        Private Event DB2CONN_Print(ByVal Message As PrintMessage) Implements DB2CONN.Print
        Private Event ORACLE_Print(ByVal Message As PrintMessage) Implements ORACLECONN.Print
        ''' <summary>
        ''' One flag backs Hold for all five interfaces, so setting it through one interface changes
        ''' what the other four return.
        ''' </summary>
        Private mbooHold As Boolean
        Private mstrAppName As String
        ''' <summary>
        ''' Sequence number for OLE DB Print messages. It starts at 1 and grows by one for each OLE
        ''' DB info-message event on this instance.
        ''' </summary>
        Private mintPrintNumber As Integer = 1
        Private mobjDBConnectConfig As DBConnectConfig
        Private mobjAvailableConnections As InitZFile

        ''' <summary>
        ''' Only stores the two arguments; no connection is made here. Every Connect method reuses
        ''' them to build its connection string, so they must stay valid for the life of the object.
        ''' </summary>
        Public Sub New(ByVal DBConnectConfig As DBConnectConfig, ByVal AvailableConnections As InitZFile)

            mobjDBConnectConfig = DBConnectConfig
            mobjAvailableConnections = AvailableConnections

        End Sub
#Region " Security Properties and Methods "

        Private Property Hold() As Boolean Implements ODBCCONN.Hold, OLEDBCONN.Hold, DB2CONN.Hold, ORACLECONN.Hold, SQLSVRCONN.Hold

            Get
                Return mbooHold
            End Get
            Set(ByVal Value As Boolean)
                mbooHold = Value
            End Set

        End Property

        ''' <summary>
        ''' A single read-only value returned through all five interfaces.
        ''' </summary>
        Private ReadOnly Property AppName() As String Implements ODBCCONN.AppName, OLEDBCONN.AppName, DB2CONN.AppName, ORACLECONN.AppName, SQLSVRCONN.AppName

            Get

                Return mstrAppName

            End Get

        End Property

#End Region

#Region "Connection Error Handling"

        ''' <summary>
        ''' Splits the provider's error list. The first entry goes out as a Print event numbered by
        ''' its line number, and any further entries are formatted and raised together as one
        ''' exception list. For example, three errors give one Print event and a two-item list with
        ''' indexes 1 and 2, while a single error gives only the Print event. An empty list makes
        ''' Errors(0) throw, which lands in the Catch.
        ''' </summary>
        Private Sub SqlInfoMessageEventHandler(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlInfoMessageEventArgs) Handles mobjSQLConnection.InfoMessage

            Try

                Dim intX As Integer
                Dim intHighIndex As Integer
                Dim StringList As StringCollection
                Dim PrintMessage As PrintMessage

                'Print the first error message 
                PrintMessage = New PrintMessage
                PrintMessage.Number = e.Errors(0).LineNumber
                PrintMessage.Text = e.Errors(0).Message
                RaiseEvent SQLSVRCONN_Print(PrintMessage)

                'Print the rest 
                intHighIndex = e.Errors.Count - 1
                StringList = New StringCollection

                ' Starts at 1 because entry 0 was already printed; with one error intHighIndex is
                ' 0 and the loop does not run.
                For intX = 1 To intHighIndex

                    StringList.Add(SqlError(intX, e.Errors(intX)))

                Next

                ' Prevents raising an empty list when only one message arrived.
                If StringList.Count > 0 Then

                    RaiseException(StringList)

                End If

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Sub

        ''' <summary>
        ''' Builds a four-line block for one error, and Index keeps the position from the original
        ''' error list. If formatting throws, the exception is raised and the function returns
        ''' Nothing.
        ''' </summary>
        Private Function SqlError(ByVal Index As Integer, ByVal aError As System.Data.SqlClient.SqlError) As String

            Try

                Return "Index #" & Index.ToString & ControlChars.NewLine & _
                                    "Line: " & aError.LineNumber.ToString & ControlChars.NewLine & _
                                    "Procedure: " & aError.Procedure & ControlChars.NewLine & _
                                    "Message: " & aError.Message & ControlChars.NewLine

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Function

        ''' <summary>
        ''' Follows the same split as the SQL Server handler, except that the Print number comes
        ''' from mintPrintNumber rather than from the error. Successive OLE DB messages are
        ''' therefore numbered 1, 2, 3 and so on for the life of this instance.
        ''' </summary>
        Private Sub OLEDBInfoMessageEventHandler(ByVal sender As Object, ByVal e As System.Data.OleDb.OleDbInfoMessageEventArgs) Handles mobjOLEConnection.InfoMessage

            Try

                Dim intX As Integer
                Dim intHighIndex As Integer
                Dim StringList As StringCollection
                Dim PrintMessage As PrintMessage

                'Print the first error message 
                PrintMessage = New PrintMessage
                PrintMessage.Number = mintPrintNumber
                mintPrintNumber += 1
                PrintMessage.Text = e.Errors(0).Message
                RaiseEvent OLEDBCONN_Print(PrintMessage)

                'Print the rest 
                intHighIndex = e.Errors.Count - 1
                StringList = New StringCollection

                For intX = 1 To intHighIndex

                    StringList.Add(OLEDBError(intX, e.Errors(intX)))

                Next

                If StringList.Count > 0 Then

                    RaiseException(StringList)

                End If

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Sub

        ''' <summary>
        ''' Formats one OLE DB error with its message, native code, source and SQL state, each on
        ''' its own line.
        ''' </summary>
        Private Function OLEDBError(ByVal Index As Integer, ByVal aError As OleDbError) As String

            Try

                Return "Index #" & Index.ToString & ControlChars.NewLine & _
                                                "Message: " & aError.Message & ControlChars.NewLine & _
                                                "Native: " & aError.NativeError.ToString & ControlChars.NewLine & _
                                                "Source: " & aError.Source & ControlChars.NewLine & _
                                                "SQL: " & aError.SQLState & ControlChars.NewLine

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Function

        ''' <summary>
        ''' The Oracle event carries one code and message, so it is wrapped in a one-item list and
        ''' raised as an exception rather than printed.
        ''' </summary>
        Private Sub OracleInfoMessageEventHandler(ByVal sender As Object, ByVal e As System.Data.OracleClient.OracleInfoMessageEventArgs) Handles mobjORACLEConnection.InfoMessage

            Try

                'Handle messages
                Dim ErrorCollection As New StringCollection
                ErrorCollection.Add("Code : " & e.Code.ToString & " Message : " & e.Message & " Source : " & e.Source & ControlChars.NewLine)
                RaiseException(ErrorCollection)

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Sub

        ''' <summary>
        ''' Each DB2Exception in the event can carry several errors. Each exception is expanded into
        ''' its own list and raised separately, so two exceptions give two RaiseException calls.
        ''' </summary>
        Private Sub DB2InfoMessageEventHandler(ByVal sender As Object, ByVal e As IBM.Data.DB2.DB2InfoMessageEventArgs) Handles mobjDB2Connection.InfoMessage

            Try

                Dim Ex As IBM.Data.DB2.DB2Exception
                For Each Ex In e.Errors
                    RaiseException(DB2ErrorCollection(Ex))
                Next

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Sub

        Private Function DB2ErrorCollection(ByVal aException As IBM.Data.DB2.DB2Exception) As StringCollection

            Try

                Dim Loopz As Integer
                Dim ErrorCollection As New StringCollection

                ' Indexes here start at 0, unlike the SQL Server and OLE DB lists. An exception
                ' with no errors gives Count - 1 = -1, so the loop is skipped and an empty
                ' collection is returned.
                For Loopz = 0 To CInt(aException.Errors.Count - 1)

                    ErrorCollection.Add("Index #" & Loopz.ToString & ControlChars.NewLine & _
                                        "Message: " & aException.Errors(Loopz).Message & ControlChars.NewLine & _
                                        "Native: " & aException.Errors(Loopz).NativeError.ToString & ControlChars.NewLine & _
                                        "Source: " & aException.Errors(Loopz).Source & ControlChars.NewLine & _
                                        "SQL: " & aException.Errors(Loopz).SQLState & ControlChars.NewLine)

                Next

                Return ErrorCollection

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Function

        ''' <summary>
        ''' All ODBC messages go out together, the first one included, and no Print event is raised.
        ''' </summary>
        Private Sub ODBCInfoMessageEventHandler(ByVal sender As Object, ByVal e As System.Data.Odbc.OdbcInfoMessageEventArgs) Handles mobjODBCConnection.InfoMessage

            Try

                ' The entries are OdbcError objects, so they are raised together as one list.
                RaiseException(ODBCErrorCollection(e.Errors))

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Sub

        Private Function ODBCErrorCollection(ByVal aErrors As System.Data.Odbc.OdbcErrorCollection) As StringCollection

            Try

                Dim Loopz As Integer
                Dim ErrorCollection As New StringCollection

                ' For an empty error collection the upper bound is -1, so no entries are added and
                ' an empty list is returned to the handler.
                For Loopz = 0 To CInt(aErrors.Count - 1)

                    ErrorCollection.Add("Index #" & Loopz.ToString & ControlChars.NewLine & _
                                        "Message: " & aErrors(Loopz).Message & ControlChars.NewLine & _
                                        "Native: " & aErrors(Loopz).NativeError.ToString & ControlChars.NewLine & _
                                        "Source: " & aErrors(Loopz).Source & ControlChars.NewLine & _
                                        "SQL: " & aErrors(Loopz).SQLState & ControlChars.NewLine)

                Next

                Return ErrorCollection

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Function

#End Region

#Region " Connection Methods "

#Region " SQL Server "

        ''' <summary>
        ''' Reuses the held connection only when it exists and is open. A null or closed one falls
        ''' through and is replaced by a new connection.
        ''' </summary>
        Private Function SQLConnectTo() As SqlClient.SqlConnection Implements SQLSVRCONN.Connect

            If mobjSQLConnection Is Nothing Then

            Else

                If mobjSQLConnection.State = ConnectionState.Open Then

                    Return mobjSQLConnection

                End If

            End If

            Try

                ' Rebuilt on every reconnect from the constructor's arguments. Assigning it moves
                ' the ConnectionString event handlers at the end of the class to the new object.
                mobjConnectionString = New ConnectionString(mobjDBConnectConfig, mobjAvailableConnections)

                Try

                    mobjSQLConnection = New SqlConnection(mobjConnectionString.Iz)
                    mobjSQLConnection.Open()

                Catch ex As SqlClient.SqlException

                    ' A failed Open is raised as an alert only, and execution continues to the
                    ' Return. The caller therefore receives a connection object whose State is not
                    ' Open.
                    RaiseException(CType(ex, SqlClient.SqlException).Message, ExceptionType.AlertOnly)

                End Try

                Return mobjSQLConnection

            Catch ex As Exception

                ' For any other failure the function ends without a Return, so it yields Nothing
                ' if RaiseException comes back.
                RaiseException(ex)

            End Try

        End Function

        ''' <summary>
        ''' Closes the connection but neither disposes nor clears it, and returns True whether or
        ''' not one existed. A later SQLConnectTo sees the closed state and creates a new
        ''' connection.
        ''' </summary>
        Private Function SQLDisconnect() As Boolean Implements SQLSVRCONN.Disconnect

            Try

                If mobjSQLConnection Is Nothing Then

                    'No DBs Connected
                Else
                    mobjSQLConnection.Close()
                End If
                Return True
            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Function

#End Region

#Region " OLE "

        ''' <summary>
        ''' Follows the same reuse-or-reconnect path as SQLConnectTo, using the OLE DB provider with
        ''' the same connection string rules.
        ''' </summary>
        Private Function OLEDBConnectTo() As OleDb.OleDbConnection Implements OLEDBCONN.Connect
            If mobjOLEConnection Is Nothing Then
            Else
                If mobjOLEConnection.State = ConnectionState.Open Then
                    Return mobjOLEConnection
                End If
            End If
            Try
                mobjConnectionString = New ConnectionString(mobjDBConnectConfig, mobjAvailableConnections)

                Try

                    mobjOLEConnection = New OleDb.OleDbConnection(mobjConnectionString.Iz)
                    mobjOLEConnection.Open()

                Catch ex As OleDb.OleDbException

                    ' The OLE DB open failure is reported as an alert, and the unopened connection
                    ' is still returned.
                    RaiseException(CType(ex, OleDb.OleDbException).Message, ExceptionType.AlertOnly)

                End Try

                Return mobjOLEConnection
            Catch ex As Exception

                RaiseException(ex)
            End Try

        End Function

        ''' <summary>
        ''' Closes the OLE DB connection if one was made and reports True. The object is kept, so a
        ''' later OLEDBConnectTo replaces it.
        ''' </summary>
        Private Function OLEDBDisconnect() As Boolean Implements OLEDBCONN.Disconnect
            Try

                If mobjOLEConnection Is Nothing Then

                    'No DBs Connected

                Else

                    mobjOLEConnection.Close()

                End If
                Return True
            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Function

#End Region

#Region " Oracle "

        ''' <summary>
        ''' Follows the same reuse-or-reconnect path for Oracle. An OracleException on Open is
        ''' raised as an alert, and the unopened connection is returned.
        ''' </summary>
        Private Function OracleConnectTo() As OracleClient.OracleConnection Implements ORACLECONN.Connect

            If mobjORACLEConnection Is Nothing Then

            Else

                If mobjORACLEConnection.State = ConnectionState.Open Then

                    Return mobjORACLEConnection

                End If

            End If

            Try

                mobjConnectionString = New ConnectionString(mobjDBConnectConfig, mobjAvailableConnections)

                Try

                    mobjORACLEConnection = New System.Data.OracleClient.OracleConnection(mobjConnectionString.Iz)
                    mobjORACLEConnection.Open()

                Catch ex As OracleClient.OracleException

                    RaiseException(CType(ex, OracleClient.OracleException).Message, ExceptionType.AlertOnly)

                End Try

                Return mobjORACLEConnection

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Function
        ''' <summary>
        ''' Closes the Oracle connection if one exists and reports True, even when nothing was
        ''' connected.
        ''' </summary>
        Private Function OracleDisconnect() As Boolean Implements ORACLECONN.Disconnect
            Try
                If mobjORACLEConnection Is Nothing Then
                Else
                    mobjORACLEConnection.Close()
                End If
                Return True
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Function
#End Region

#Region " DB2 "

        ''' <summary>
        ''' Follows the same reuse-or-reconnect path for DB2. Only a DB2Exception from construction
        ''' or Open is reduced to an alert; anything else goes to the outer Catch and yields
        ''' Nothing.
        ''' </summary>
        Private Function DB2ConnectTo() As IBM.Data.DB2.DB2Connection Implements DB2CONN.Connect

            If mobjDB2Connection Is Nothing Then
            Else
                If mobjDB2Connection.State = ConnectionState.Open Then
                    Return mobjDB2Connection
                End If
            End If

            Try

                mobjConnectionString = New ConnectionString(mobjDBConnectConfig, mobjAvailableConnections)

                Try

                    mobjDB2Connection = New IBM.Data.DB2.DB2Connection(mobjConnectionString.Iz)
                    mobjDB2Connection.Open()

                Catch ex As IBM.Data.DB2.DB2Exception

                    RaiseException(CType(ex, IBM.Data.DB2.DB2Exception).Message, ExceptionType.AlertOnly)

                End Try

                Return mobjDB2Connection

            Catch ex As Exception

                RaiseException(ex)

            End Try
        End Function

        ''' <summary>
        ''' Closes the DB2 connection if one exists and always returns True when Close does not
        ''' throw.
        ''' </summary>
        Private Function DB2Disconnect() As Boolean Implements DB2CONN.Disconnect

            Try

                If mobjDB2Connection Is Nothing Then

                Else

                    mobjDB2Connection.Close()

                End If
                Return True

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Function

#End Region

#Region " ODBC "

        ''' <summary>
        ''' Follows the same reuse-or-reconnect path for ODBC, with a different connection string
        ''' build step below.
        ''' </summary>
        Private Function ODBCConnectTo() As Odbc.OdbcConnection Implements ODBCCONN.Connect

            If mobjODBCConnection Is Nothing Then

            Else

                If mobjODBCConnection.State = ConnectionState.Open Then

                    Return mobjODBCConnection

                End If

            End If

            Try

                ' Only the ODBC path passes True as a third argument when building the connection
                ' string; the other four providers use the two-argument form.
                mobjConnectionString = New ConnectionString(mobjDBConnectConfig, mobjAvailableConnections, True)

                Try

                    mobjODBCConnection = New Odbc.OdbcConnection(mobjConnectionString.Iz)
                    mobjODBCConnection.Open()

                Catch ex As Odbc.OdbcException

                    RaiseException(CType(ex, Odbc.OdbcException).Message, ExceptionType.AlertOnly)

                End Try

                Return mobjODBCConnection

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Function

        ''' <summary>
        ''' Closes the ODBC connection if one exists, keeps the object and reports True.
        ''' </summary>
        Private Function ODBCDisconnect() As Boolean Implements ODBCCONN.Disconnect

            Try

                If mobjODBCConnection Is Nothing Then

                Else

                    mobjODBCConnection.Close()

                End If
                Return True

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Function

#End Region

#End Region

#Region " Connection String Events"

        ''' <summary>
        ''' These handlers forward each ConnectionString event unchanged to the matching inherited
        ''' RaiseException or RaiseMessage overload. Callers of this class therefore see
        ''' connection-string problems as this object's own events.
        ''' </summary>
        Private Sub mobjConnectionString_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As Syztem.ExceptionType) Handles mobjConnectionString.ExceptionMessage
            RaiseException(Message, ExceptionType)
        End Sub

        Private Sub mobjConnectionString_Message(ByVal What As String) Handles mobjConnectionString.Message
            RaiseMessage(What)
        End Sub

        Private Sub mobjConnectionString_Exception(ByVal Ex As System.Exception) Handles mobjConnectionString.Exception
            RaiseException(Ex)
        End Sub

        Private Sub mobjConnectionString_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjConnectionString.ExceptionMessages
            RaiseException(ErrorMessages)
        End Sub

        ''' <summary>
        ''' The page string goes to the single-string RaiseException overload, the same one that
        ''' receives a message with no type.
        ''' </summary>
        Private Sub mobjConnectionString_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjConnectionString.ExceptionPage
            RaiseException(ErrorPageURL)
        End Sub

        ''' <summary>
        ''' Passes the failing object along with the exception so the inherited handler receives
        ''' both.
        ''' </summary>
        Private Sub mobjConnectionString_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjConnectionString.ExceptionReflection
            RaiseException(Ex, BustedObjectToReflect)
        End Sub

        Private Sub mobjConnectionString_Message2(ByVal What As String, ByVal What2 As String) Handles mobjConnectionString.Message2
            RaiseMessage(What, What2)
        End Sub

        Private Sub mobjConnectionString_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjConnectionString.Message3
            RaiseMessage(What, What2, What3)
        End Sub

#End Region

    End Class

End Namespace
