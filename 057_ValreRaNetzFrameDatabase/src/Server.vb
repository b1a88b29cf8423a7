' Runs stored procedures and query text against whichever database a DBConnectConfig describes,
' choosing a route first by its DataProvider_Type and, under OLE DB, by its DatabaseProduct_Type:
' SqlClient, OracleClient, DB2, OLE DB for FoxPro and Access, and ODBC for MySQL. Each public call
' checks Enabled and hands off to a private routine for that product. The routine builds a new
' Connection from the config and the connections INI, opens it, usually runs the work in a local
' transaction, commits and disconnects. Procedure routines leave their return value and output
' parameters in shared fields that Returned, Outputs and the Results event read afterwards, so
' these always reflect the latest run. Failures are caught and passed to the inherited
' RaiseException, and the event handlers at the end forward connection messages to this object's
' own events.
Imports System.Collections.Specialized
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports System.Data.SqlClient
Imports IBM.Data.DB2
Imports ValreRa.NetzFrame.Data.base.Objects
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Syztem

Namespace ValreRa.NetzFrame.Data.base
    ''' <summary>
    ''' Holds one connection config and one connection list for its whole life, but keeps no
    ''' connection open between calls: every operation creates, opens and closes its own Connection.
    ''' Procedure results are therefore the only state carried from one call to the next.
    ''' </summary>
    <Serializable()> Public Class Server
        Inherits ObjectZ
        Implements FoxPro_DDL_Server
        Implements IMssqlServer
        ''' <summary>
        ''' Raised by the handlers at the end of the class whenever the current provider connection
        ''' raises its own Print event.
        ''' </summary>
        Public Event Print(ByVal Message As PrintMessage) Implements IMssqlServer.Print
        ''' <summary>
        ''' This is raised after each procedure run through IMssqlServer, with hasError set when the
        ''' run returned no data set.
        ''' </summary>
        Public Event Results As ResultsEventHandler Implements IMssqlServer.Results

#Region " Privates "
        ''' <summary>
        ''' Each provider field is WithEvents, so assigning a new Connection to it hooks the Print
        ''' handler below. Every routine reassigns the field for its provider at the start, so it
        ''' refers to the connection of the most recent operation on that provider.
        ''' </summary>
        Private WithEvents mobjDB2Connection As DB2CONN
        ''' <summary>
        ''' Generic view of the latest Connection. Because it is WithEvents, its message and
        ''' exception events reach the handlers at the end, which pass them to the base class.
        ''' </summary>
        Private WithEvents mobjDBConnection As Connection
        ''' <summary>
        ''' Assigned by the FoxPro and Access routines and by every OLE DB probe or query that does
        ''' not go through ODBC.
        ''' </summary>
        Private WithEvents mobjOLEConnection As OLEDBCONN
        Private WithEvents mobjSQLConnection As SQLSVRCONN
        ''' <summary>
        ''' Assigned only by the MySQL routines, which go through ODBC even though the config names
        ''' OLE DB as the provider.
        ''' </summary>
        Private WithEvents mobjODBCConnection As ODBCCONN
        Private WithEvents mobjORACLEConnection As ORACLECONN
        ''' <summary>
        ''' Used by every call: Enabled gates all work, the two type properties choose the route,
        ''' and the config is passed with mobjConnections to each new Connection.
        ''' </summary>
        Private mobjDBConnectConfig As DBConnectConfig
        ''' <summary>
        ''' Connection definitions from the INI. Every Connection this instance builds is given the
        ''' same list.
        ''' </summary>
        Private mobjConnections As InitZFile
        ''' <summary>
        ''' Output and input-output parameter values from the latest successful SQL Server, MySQL,
        ''' Oracle or DB2 procedure run. FoxPro and Access runs and plain queries do not touch it.
        ''' </summary>
        Private mobjSprocOuts As SprocOutputs
        ''' <summary>
        ''' Return value of the latest procedure run that set it. It is declared without a type, so
        ''' it is an Object and can hold DBNull as well as Nothing.
        ''' </summary>
        Private mobjReturned
#End Region

#Region " Constructor "
        ''' <summary>
        ''' Builds the connection list from the INI file in the GAC root. Any failure, whether in
        ''' decryption, in building the path or in Open, goes to RaiseException, and the instance
        ''' keeps whatever fields were set before the failure.
        ''' </summary>
        Public Sub New(ByVal DBConnectConfig As DBConnectConfig)
            Try
                mobjDBConnectConfig = DBConnectConfig
                ' Its callers (the AlbeMex host and data server) hand on a config whose password is
                ' encrypted in memory.
                mobjDBConnectConfig.DeCryptPasswordInMemory()

                ' The second argument, False, is passed straight through to InitZFile. The file is
                ' then opened for reading before any Connection is built from it.
                mobjConnections = New InitZFile(INIFile, False)
                mobjConnections.Open(FileOpenMode.Read)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub
        ''' <summary>
        ''' For callers that already hold a connection list. It is stored as given: this overload
        ''' does not build the INI path and does not call Open, so the caller must pass a list that
        ''' is ready to read.
        ''' </summary>
        Public Sub New(ByVal DBConnectConfig As DBConnectConfig, _
        ByVal IniAvaliableConnections As InitZFile)
            Try
                mobjDBConnectConfig = DBConnectConfig
                ' This is the same step as in the first constructor, done before any Connection is
                ' built from the config.
                mobjDBConnectConfig.DeCryptPasswordInMemory()
                mobjConnections = IniAvaliableConnections
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub
        ''' <summary>
        ''' The settings file that implements IDbConnectConfig also implements DBConnectConfig.
        ''' </summary>
        Public Sub New(ByVal DbConnectConfig As IDbConnectConfig)
            ' The cast is evaluated as an argument, outside the Try of the delegated constructor.
            ' An object of any other type therefore raises InvalidCastException straight to the
            ' caller.
            Me.New(CType(DbConnectConfig, DBConnectConfig))
        End Sub
#End Region

#Region " Properties "
        ''' <summary>
        ''' Reports the product named in the config, not one read from a live connection, so it
        ''' needs no round trip to the server.
        ''' </summary>
        Public ReadOnly Property DBType() As Objects.DatabaseProductType
            Get
                Return mobjDBConnectConfig.DatabaseProduct_Type
            End Get
        End Property
        ''' <summary>
        ''' Full path of the connections INI. Only the first constructor uses it.
        ''' </summary>
        Private ReadOnly Property INIFile() As String
            Get
                Try
                    ' The file name is appended with no separator, so FindGACRoot must return a
                    ' path that already ends in a directory separator.
                    Return Syztem.Environment.FindGACRoot() & "ValreRa.NetzFrame.Data.base.ini"
                Catch ex As Exception
                    ' If RaiseException returns, the getter ends without a Return and yields
                    ' Nothing, and that Nothing then reaches InitZFile as the path.
                    RaiseException(ex)
                End Try
            End Get
        End Property
#End Region

#Region " Methods "
#Region " Cransmission Methods "

        ''' <summary>
        ''' Tests whether a connection can be opened right now. It opens and closes one through the
        ''' probe for the configured provider, and the probe closes what it opened on both the
        ''' success path and the failure path.
        ''' </summary>
        Public ReadOnly Property CanConnect() As Boolean
            'REM CanConnect based on the selected DatabaseProduct
            '=================================================
            Get
                Try
                    ' A disabled config is reported as a warning and answered False without
                    ' touching the database.
                    If Not mobjDBConnectConfig.Enabled Then
                        RaiseWarning("DBConnectConfig not enabled.")
                        Return False
                    End If

                    ' DataProviderType.None throws into the Catch, which returns False.
                    Select Case mobjDBConnectConfig.DataProvider_Type
                        ' A provider value that has no branch here falls through to End Get, and
                        ' the getter then returns the Boolean default, False.
                        Case DataProviderType.SQL
                            Return (SQLCanConnect)
                        Case DataProviderType.OLEDB
                            ' MySQL is reached through ODBC.
                            If mobjDBConnectConfig.DatabaseProduct_Type = DatabaseProductType.MySQL Then Return (ODBCCanConnect)
                            ' Every other OLE DB product, FoxPro and Access included, is tested
                            ' through the OLE DB connection.
                            Return (OLECanConnect)
                        Case DataProviderType.Oracle
                            Return (ORACLECanConnect)
                        Case DataProviderType.DB2
                            Return (DB2CanConnect)
                        Case DataProviderType.None
                            Throw New Exception("DataProvider_Type is set to DataProviderType.None")
                    End Select
                Catch ex As Exception
                    RaiseException(ex)
                    ' Any exception makes the answer False after it is reported, including the one
                    ' thrown deliberately for DataProviderType.None.
                    Return False
                End Try
            End Get
        End Property
        ''' <summary>
        ''' With Ping True, the result carries the connection outcome together with the provider,
        ''' the product and the product's readable description. With Ping False it carries only the
        ''' outcome, and the other members are cleared to None and Nothing, so a caller can tell
        ''' which form it received.
        ''' </summary>
        Public ReadOnly Property CanConnect(ByVal Ping As Boolean) As Objects.Ping
            'REM CanConnect based on the selected DatabaseProduct
            '=================================================
            Get
                Try
                    If Ping Then
                        ' Inside this getter the property name stands for the value being
                        ' returned, so these lines set its members. Me.CanConnect calls the
                        ' parameterless overload, which does the actual test.
                        CanConnect.Connection_Succeeded = Me.CanConnect
                        CanConnect.DataProviderType = mobjDBConnectConfig.DataProvider_Type
                        CanConnect.DatabaseProductType = mobjDBConnectConfig.DatabaseProduct_Type
                        ' Only the Ping form asks DBConvert for the product description.
                        CanConnect.DatabaseProductDescription = DBConvert.DatabaseProductTypeToDescription(mobjDBConnectConfig.DatabaseProduct_Type)
                    Else
                        ' The connection test runs in both forms; only the extra detail differs.
                        CanConnect.Connection_Succeeded = Me.CanConnect
                        CanConnect.DataProviderType = Objects.DataProviderType.None
                        CanConnect.DatabaseProductType = Objects.DatabaseProductType.None
                        CanConnect.DatabaseProductDescription = Nothing
                    End If
                Catch ex As Exception
                    RaiseException(ex)
                    ' On failure the result is marked unsuccessful and the product is cleared.
                    ' DataProviderType and the description keep whatever was set before the
                    ' exception.
                    CanConnect.Connection_Succeeded = False
                    CanConnect.DatabaseProductType = Objects.DatabaseProductType.None
                End Try
            End Get
        End Property
#End Region

#Region "Query/Sproc execution Methods "
#Region "    Methods based on Sproc Execution "
        ''' <summary>
        ''' Runs a procedure when only its side effects matter. The DataSet each routine returns is
        ''' dropped, but the routine still updates Returned and, for SQL Server, Oracle, DB2 and
        ''' MySQL, Outputs.
        ''' </summary>
        Public Sub Execute(ByVal StoredProcedure As Objects.StoredProcedure)
            Try
                ' A disabled config is turned into an exception so that the Catch reports it
                ' through RaiseException like any other failure.
                If Not mobjDBConnectConfig.Enabled Then
                    Throw New Exception("Connection disabled.")
                End If

                Select Case mobjDBConnectConfig.DataProvider_Type
                    Case DataProviderType.SQL
                        ' SQL Server procedures go through the SqlClient routine, which also
                        ' refreshes Outputs and Returned.
                        SQLTDS_Open(StoredProcedure)
                    Case DataProviderType.Oracle
                        ORACLE_Open(StoredProcedure)
                    Case DataProviderType.DB2
                        DB2_Open(StoredProcedure)
                    ' Under OLE DB the product picks the procedure path. Informix, PostgreSQL
                    ' and Sybase have no branch, so a call for them does nothing.
                    Case DataProviderType.OLEDB
                        'REM from here we are going to figure out the
                        '        REM right OLEDB command based on the DatabaseProduct specified
                        '        REM ==========================================================
                        Select Case mobjDBConnectConfig.DatabaseProduct_Type
                            Case DatabaseProductType.Informix
                            Case DatabaseProductType.Fox_Pro
                                ' For FoxPro the return value is read from a result column, not
                                ' from a parameter; see FoxPro_Open.
                                FoxPro_Open(StoredProcedure)
                            Case DatabaseProductType.Access
                                Access_Open(StoredProcedure)
                            Case DatabaseProductType.MySQL
                                MySQL_Open(StoredProcedure)
                            Case DatabaseProductType.PostgreSQL,
                                 DatabaseProductType.Sybase
                        End Select
                    Case DataProviderType.None
                        Throw New Exception("DataProvider_Type is set to DataProviderType.None")
                End Select
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Returns the first table of the procedure's DataSet. Tables(0) is read without checking
        ''' the count, so a procedure that yields no result set reaches the Catch as an index error
        ''' rather than the warning below.
        ''' </summary>
        Public Function ExecuteForDataTable(ByVal StoredProcedure As Objects.StoredProcedure) As DataTable
            Try
                If Not mobjDBConnectConfig.Enabled Then
                    Throw New Exception("Connection disabled.")
                End If


                Dim xobjDataSet As DataSet
                ' The branches mirror Execute; each returns as soon as it has a table.
                Select Case mobjDBConnectConfig.DataProvider_Type
                    Case DataProviderType.SQL

                        xobjDataSet = SQLTDS_Open(StoredProcedure)
                        If Not xobjDataSet Is Nothing Then
                            Return xobjDataSet.Tables(0)
                        End If
                    Case DataProviderType.Oracle
                        xobjDataSet = ORACLE_Open(StoredProcedure)
                        If Not xobjDataSet Is Nothing Then
                            Return xobjDataSet.Tables(0)
                        End If
                    Case DataProviderType.DB2
                        xobjDataSet = DB2_Open(StoredProcedure)
                        If Not xobjDataSet Is Nothing Then
                            Return xobjDataSet.Tables(0)
                        End If
                    Case DataProviderType.OLEDB
                        'REM from here we are going to figure out the
                        '        REM right OLEDB command based on the DatabaseProduct specified
                        '        REM ==========================================================
                        Select Case mobjDBConnectConfig.DatabaseProduct_Type
                            ' Informix has an empty branch, as in Execute, so a call for it ends
                            ' at the warning.
                            Case DatabaseProductType.Informix
                            Case DatabaseProductType.Fox_Pro

                                xobjDataSet = FoxPro_Open(StoredProcedure)
                                If Not xobjDataSet Is Nothing Then
                                    Return xobjDataSet.Tables(0)
                                End If
                            Case DatabaseProductType.Access
                                xobjDataSet = Access_Open(StoredProcedure)
                                If Not xobjDataSet Is Nothing Then
                                    Return xobjDataSet.Tables(0)
                                End If
                            Case DatabaseProductType.MySQL
                                xobjDataSet = MySQL_Open(StoredProcedure)
                                If Not xobjDataSet Is Nothing Then
                                    Return xobjDataSet.Tables(0)
                                End If
                            Case DatabaseProductType.PostgreSQL,
                                 DatabaseProductType.Sybase
                        End Select

                    Case DataProviderType.None
                        Throw New Exception("DataProvider_Type is set to DataProviderType.None")
                End Select

                ' This line is reached when no branch returned a table, either because the product
                ' has no routine or because the routine handed back Nothing after reporting its
                ' own failure. If RaiseException returns, the function ends with Nothing.
                RaiseException("No datatable returned.", ExceptionType.Warning)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' Uses the same dispatch as ExecuteForDataTable but returns the whole DataSet, so a
        ''' procedure with several result sets yields one table per set.
        ''' </summary>
        Public Function ExecuteForDataSet(ByVal StoredProcedure As Objects.StoredProcedure) As DataSet
            Try
                If Not mobjDBConnectConfig.Enabled Then
                    Throw New Exception("Connection disabled.")
                End If


                ' Stays Nothing when the chosen branch is empty, which sends the call to the
                ' warning below.
                Dim xobjDataSet As DataSet
                Select Case mobjDBConnectConfig.DataProvider_Type
                    Case DataProviderType.SQL
                        xobjDataSet = SQLTDS_Open(StoredProcedure)
                    Case DataProviderType.Oracle
                        xobjDataSet = ORACLE_Open(StoredProcedure)
                    Case DataProviderType.DB2
                        xobjDataSet = DB2_Open(StoredProcedure)
                    Case DataProviderType.OLEDB
                        'REM from here we are going to figure out the
                        '        REM right OLEDB command based on the DatabaseProduct specified
                        '        REM ==========================================================
                        Select Case mobjDBConnectConfig.DatabaseProduct_Type
                            Case DatabaseProductType.Informix
                            Case DatabaseProductType.Fox_Pro

                                xobjDataSet = FoxPro_Open(StoredProcedure)
                            Case DatabaseProductType.Access

                                xobjDataSet = Access_Open(StoredProcedure)
                            Case DatabaseProductType.MySQL
                                xobjDataSet = MySQL_Open(StoredProcedure)
                            Case DatabaseProductType.PostgreSQL,
                                 DatabaseProductType.Sybase
                        End Select

                    Case DataProviderType.None
                        Throw New Exception("DataProvider_Type is set to DataProviderType.None")
                End Select

                If Not xobjDataSet Is Nothing Then
                    Return xobjDataSet
                End If

                ' If RaiseException returns, the function falls off the end and returns Nothing.
                RaiseException("No dataset returned.", ExceptionType.Warning)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Function
#End Region

#Region "    Methods based on Sproc Execution through IMssqlServer "
        ''' <summary>
        ''' The interface form calls the interface ExecuteForDataSet below. Unlike the
        ''' Objects.StoredProcedure overload, it therefore also raises Results.
        ''' </summary>
        Public Sub Execute(ByVal StoredProcedure As ISqlServerStoredProcedure) Implements IMssqlServer.Execute
            ExecuteForDataSet(StoredProcedure)
        End Sub
        ''' <summary>
        ''' Returns Nothing, with no warning, when the run yields no DataSet or a DataSet with no
        ''' tables.
        ''' </summary>
        Public Function ExecuteForDataTable(ByVal StoredProcedure As ISqlServerStoredProcedure) As DataTable Implements IMssqlServer.ExecuteForDataTable
            Dim xobjDataSet As DataSet = ExecuteForDataSet(StoredProcedure)
            If Not xobjDataSet Is Nothing AndAlso xobjDataSet.Tables.Count >= 1 Then
                Return xobjDataSet.Tables(0)
            End If
        End Function
        ''' <summary>
        ''' Every interface procedure call ends up here. The procedure is cast, run through the
        ''' common dispatch, and then reported through Results.
        ''' </summary>
        Public Function ExecuteForDataSet(ByVal StoredProcedure As ISqlServerStoredProcedure) As DataSet Implements IMssqlServer.ExecuteForDataSet
            ' CType raises InvalidCastException for an ISqlServerStoredProcedure that is not an
            ' Objects.StoredProcedure, and this line has no Try around it.
            Dim xobjDataSet As DataSet = ExecuteForDataSet(CType(StoredProcedure, Objects.StoredProcedure))
            ' A Nothing DataSet is the only error signal here. A run that succeeds with no result
            ' sets still returns an empty DataSet and counts as success.
            Dim xblnHasError As Boolean = xobjDataSet Is Nothing
            ' Returned and Outputs are passed as they stand after the run. If the run failed
            ' before refreshing them, they still hold the values from the previous run.
            RaiseEvent Results(mobjReturned, mobjSprocOuts, xblnHasError)
            Return xobjDataSet
        End Function
        ''' <summary>
        ''' The sequence overloads run every procedure in order. ExecuteForDataTable returns the
        ''' table of the last one, ExecuteForDataTableUnion all their tables merged into one.
        ''' </summary>
        Public Sub Execute(ByVal StoredProcedures As IEnumerable(Of ISqlServerStoredProcedure)) Implements IMssqlServer.Execute
            ' Runs each procedure through ExecuteForDataSets, so Results is raised once per
            ' procedure, in sequence order.
            ExecuteForDataSets(StoredProcedures)
        End Sub
        Public Function ExecuteForDataTable(ByVal StoredProcedures As IEnumerable(Of ISqlServerStoredProcedure)) As DataTable Implements IMssqlServer.ExecuteForDataTable
            Dim xobjDataTables As DataTables = ExecuteForDataTables(StoredProcedures)
            ' For example, with three procedures where the last yields nothing, two tables are
            ' collected and the second procedure's table is returned. With no tables at all, the
            ' function returns Nothing.
            If xobjDataTables.Count >= 1 Then Return xobjDataTables(xobjDataTables.Count - 1)
        End Function
        Public Function ExecuteForDataTableUnion(ByVal StoredProcedures As IEnumerable(Of ISqlServerStoredProcedure)) As DataTable Implements IMssqlServer.ExecuteForDataTableUnion
            ' The empty table takes on the columns of the first table merged into it, and adds any
            ' new columns from later tables.
            Dim xobjDataTable As New DataTable
            For Each xobjTable As DataTable In ExecuteForDataTables(StoredProcedures)
                ' Merge matches rows on a primary key. Tables filled by a data adapter have none
                ' by default, so rows are appended: tables of 3 and 2 rows give 5.
                xobjDataTable.Merge(xobjTable)
            Next
            Return xobjDataTable
        End Function
        ''' <summary>
        ''' Collects the first table of each run's DataSet and skips runs that gave Nothing or no
        ''' tables. Positions in the result therefore need not line up with positions in the input.
        ''' </summary>
        Public Function ExecuteForDataTables(ByVal StoredProcedures As IEnumerable(Of ISqlServerStoredProcedure)) As DataTables Implements IMssqlServer.ExecuteForDataTables
            ExecuteForDataTables = New DataTables
            For Each xobjDataSet As DataSet In ExecuteForDataSets(StoredProcedures)
                ' Only the first table of each DataSet is kept; any further result sets from the
                ' same procedure are dropped.
                If Not xobjDataSet Is Nothing AndAlso xobjDataSet.Tables.Count >= 1 Then ExecuteForDataTables.Add(xobjDataSet.Tables(0))
            Next
        End Function
        Public Function ExecuteForDataSets(ByVal StoredProcedures As IEnumerable(Of ISqlServerStoredProcedure)) As DataSets Implements IMssqlServer.ExecuteForDataSets
            ExecuteForDataSets = New DataSets
            For Each xobjStoredProcedure As ISqlServerStoredProcedure In StoredProcedures
                ' Each run's result is passed to Add exactly as returned, Nothing included, in
                ' sequence order.
                ExecuteForDataSets.Add(ExecuteForDataSet(xobjStoredProcedure))
            Next
        End Function
        ''' <summary>
        ''' Adds the parameters that SQL Server declares for the procedure and returns their names.
        ''' </summary>
        Public Function AddStoredProcedureParams(ByRef StoredProcedure As ISqlServerStoredProcedure) As String() Implements IMssqlServer.AddStoredProcedureParams
            ' Always takes the SQL Server route, whatever DataProvider_Type says, and does not
            ' check Enabled.
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjSQLConnection = mobjDBConnection
                Dim xobjSQLCommand As New SqlCommand(StoredProcedure.Name, SQLConnect(mobjSQLConnection))
                xobjSQLCommand.CommandType = CommandType.StoredProcedure
                ' DeriveParameters asks the server for the procedure's declared parameters and
                ' needs the connection open, so it runs before the disconnect. The list it returns
                ' includes the return-value parameter, whose direction is ReturnValue.
                SqlCommandBuilder.DeriveParameters(xobjSQLCommand)
                SQLDisConnect(mobjSQLConnection)
                For Each xobjParameter As SqlParameter In xobjSQLCommand.Parameters
                    ' Each parameter is added with a Nothing value but keeps its name, type, size
                    ' and direction, so the caller only has to set the values before running the
                    ' procedure.
                    StoredProcedure.Parameters.Add(xobjParameter.ParameterName, Nothing, xobjParameter.SqlDbType, xobjParameter.Size, xobjParameter.Direction)
                Next
                ' The parameters are added to the caller's own object, and the names come back in
                ' the order KeyListOrdered gives.
                Return StoredProcedure.Parameters.KeyListOrdered
            Catch ex As Exception
                ' Disconnecting in the Catch covers a failure that happens after the connection
                ' was opened, such as an unknown procedure name.
                SQLDisConnect(mobjSQLConnection)
                RaiseException(ex)
            End Try
        End Function
#End Region

#Region "    Methods based on standard datbase queries written in standard database query language "
        ''' <summary>
        ''' Runs query text for its side effects only. FoxPro gets the SET prelude, Access the plain
        ''' OLE DB routine and MySQL the ODBC routine.
        ''' </summary>
        Public Sub Execute(ByVal Query As String) Implements IMssqlServer.Execute
            Try
                If Not mobjDBConnectConfig.Enabled Then
                    Throw New Exception("Connection disabled.")
                End If


                Select Case mobjDBConnectConfig.DataProvider_Type
                    Case DataProviderType.SQL
                        ' The whole text goes to SQL Server as one batch in one transaction.
                        Query_SQLServer_Execute(Query)
                    Case DataProviderType.Oracle
                        Query_ORACLEServer_Execute(Query)
                    Case DataProviderType.DB2
                        Query_DB2Server_Execute(Query)
                    Case DataProviderType.OLEDB
                        'REM from here we are going to figure out the
                        '        REM right OLEDB command based on the DatabaseProduct specified
                        '        REM ==========================================================
                        Select Case mobjDBConnectConfig.DatabaseProduct_Type
                            ' Informix, PostgreSQL and Sybase have empty branches, so a call for
                            ' them returns without running anything and without a warning.
                            Case DatabaseProductType.Informix
                            Case DatabaseProductType.Fox_Pro

                                Query_FoxProServer_Execute(Query)
                            Case DatabaseProductType.Access
                                Query_OLEServer_Execute(Query)
                            Case DatabaseProductType.MySQL
                                Query_MySQL_Execute(Query)
                            Case DatabaseProductType.PostgreSQL,
                                 DatabaseProductType.Sybase
                        End Select

                    Case DataProviderType.None
                        Throw New Exception("DataProvider_Type is set to DataProviderType.None")
                End Select
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Returns the first table the query produced. Unlike the procedure overload it checks the
        ''' table count, so a statement that yields no result set reaches the warning below.
        ''' </summary>
        Public Function ExecuteForDataTable(ByVal Query As String) As DataTable Implements IMssqlServer.ExecuteForDataTable
            Try
                If Not mobjDBConnectConfig.Enabled Then
                    Throw New Exception("Connection disabled.")
                End If

                Dim xobjDataSet As DataSet
                Select Case mobjDBConnectConfig.DataProvider_Type
                    Case DataProviderType.SQL
                        xobjDataSet = Query_SQLServer_ExecuteForDataSet(Query)
                        If Not xobjDataSet Is Nothing Then
                            If xobjDataSet.Tables.Count >= 1 Then
                                Return xobjDataSet.Tables(0)
                            End If
                        End If
                    Case DataProviderType.Oracle
                        xobjDataSet = Query_ORACLEServer_ExecuteForDataSet(Query)
                        If Not xobjDataSet Is Nothing Then
                            If xobjDataSet.Tables.Count >= 1 Then
                                Return xobjDataSet.Tables(0)
                            End If
                        End If
                    Case DataProviderType.DB2
                        xobjDataSet = Query_DB2Server_ExecuteForDataSet(Query)
                        If Not xobjDataSet Is Nothing Then
                            If xobjDataSet.Tables.Count >= 1 Then
                                Return xobjDataSet.Tables(0)
                            End If
                        End If
                    Case DataProviderType.OLEDB
                        'REM from here we are going to figure out the
                        '        REM right OLEDB command based on the DatabaseProduct specified
                        '        REM ==========================================================
                        Select Case mobjDBConnectConfig.DatabaseProduct_Type
                            ' MySQL text is split on semicolons, and the first statement's table
                            ' is the one returned.
                            Case DatabaseProductType.MySQL
                                xobjDataSet = Query_MySQL_ExecuteForDataSet(Query)
                                If Not xobjDataSet Is Nothing Then
                                    If xobjDataSet.Tables.Count >= 1 Then
                                        Return xobjDataSet.Tables(0)
                                    End If
                                End If
                            ' FoxPro goes through the plain OLE DB routine here, so the SET NULL
                            ' OFF and SET DELETED ON prelude is not sent. ExecuteForDataSet uses
                            ' the FoxPro routine instead.
                            Case DatabaseProductType.Fox_Pro
                                xobjDataSet = Query_OLEServer_ExecuteForDataSet(Query)
                                If Not xobjDataSet Is Nothing Then
                                    If xobjDataSet.Tables.Count >= 1 Then
                                        Return xobjDataSet.Tables(0)
                                    End If
                                End If
                            ' Informix, Interbase, Paradox and PostgreSQL fall through to the
                            ' warning. Sybase has no Case here and ends there too.
                            Case DatabaseProductType.Informix,
                                 DatabaseProductType.Interbase,
                                 DatabaseProductType.Paradox,
                                 DatabaseProductType.PostgreSQL
                            Case DatabaseProductType.Access
                                xobjDataSet = Query_OLEServer_ExecuteForDataSet(Query)
                                If Not xobjDataSet Is Nothing Then
                                    If xobjDataSet.Tables.Count >= 1 Then
                                        Return xobjDataSet.Tables(0)
                                    End If
                                End If
                        End Select
                    Case DataProviderType.None
                        Throw New Exception("DataProvider_Type is set to DataProviderType.None")
                End Select

                ' If RaiseException returns, the function ends with Nothing.
                RaiseException("No datatable returned.", ExceptionType.Warning)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' Returns every table the query produced. For Oracle, FoxPro, Access and MySQL, each
        ''' semicolon-separated statement gives its own table, while SQL Server and DB2 receive the
        ''' text as one batch.
        ''' </summary>
        Public Function ExecuteForDataSet(ByVal Query As String) As DataSet Implements IMssqlServer.ExecuteForDataSet
            Try
                If Not mobjDBConnectConfig.Enabled Then
                    Throw New Exception("Connection disabled.")
                End If

                Dim xobjDataSet As DataSet
                Select Case mobjDBConnectConfig.DataProvider_Type
                    Case DataProviderType.SQL
                        xobjDataSet = Query_SQLServer_ExecuteForDataSet(Query)
                    Case DataProviderType.Oracle
                        xobjDataSet = Query_ORACLEServer_ExecuteForDataSet(Query)
                    Case DataProviderType.DB2
                        xobjDataSet = Query_DB2Server_ExecuteForDataSet(Query)
                    Case DataProviderType.OLEDB
                        'REM from here we are going to figure out the
                        '        REM right OLEDB command based on the DatabaseProduct specified
                        '        REM ==========================================================
                        Select Case mobjDBConnectConfig.DatabaseProduct_Type
                            Case DatabaseProductType.MySQL
                                xobjDataSet = Query_MySQL_ExecuteForDataSet(Query)
                            Case DatabaseProductType.Fox_Pro
                                ' This FoxPro route does send the SET prelude before the
                                ' statements.
                                xobjDataSet = Query_FoxProServer_ExecuteForDataSet(Query)
                            Case DatabaseProductType.Informix,
                                 DatabaseProductType.Interbase,
                                 DatabaseProductType.Paradox,
                                 DatabaseProductType.PostgreSQL
                            Case DatabaseProductType.Access
                                xobjDataSet = Query_OLEServer_ExecuteForDataSet(Query)
                        End Select
                    Case DataProviderType.None
                        Throw New Exception("DataProvider_Type is set to DataProviderType.None")
                End Select

                If Not xobjDataSet Is Nothing Then
                    Return xobjDataSet
                End If

                ' If RaiseException returns, the function ends with Nothing.
                RaiseException("No dataset returned.", ExceptionType.Warning)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' Returns the count ExecuteNonQuery reports. By ADO.NET convention that is -1 for
        ''' statements other than INSERT, UPDATE and DELETE, such as a SELECT.
        ''' </summary>
        Public Function ExecuteForRowsAffected(ByVal Query As String) As Integer Implements IMssqlServer.ExecuteForRowsAffected
            Try
                If Not mobjDBConnectConfig.Enabled Then
                    Throw New Exception("Connection disabled.")
                End If


                Select Case mobjDBConnectConfig.DataProvider_Type
                    Case DataProviderType.SQL
                        Return QuerySQLServer_ExecuteForRowsAffected(Query)
                    Case DataProviderType.Oracle
                        Return QueryORACLEServer_ExecuteForRowsAffected(Query)
                    Case DataProviderType.DB2
                        Return QueryDB2Server_ExecuteForRowsAffected(Query)
                    Case DataProviderType.OLEDB
                        'REM from here we are going to figure out the
                        '        REM right OLEDB command based on the DatabaseProduct specified
                        '        REM ==========================================================
                        Select Case mobjDBConnectConfig.DatabaseProduct_Type
                            Case DatabaseProductType.MySQL
                                Return Query_MySQL_ExecuteForRowsAffected(Query)
                            Case DatabaseProductType.Fox_Pro
                                Return QueryFoxProServer_ExecuteForRowsAffected(Query)
                            Case DatabaseProductType.Access
                                Return QueryOLEServer_ExecuteForRowsAffected(Query)
                            ' Products with no routine leave the Select without a Return, and the
                            ' function then returns 0. It also returns 0 when RaiseException
                            ' returns after a failure.
                            Case DatabaseProductType.Informix,
                                 DatabaseProductType.Interbase,
                                 DatabaseProductType.Paradox,
                                 DatabaseProductType.PostgreSQL
                        End Select

                    Case DataProviderType.None
                        Throw New Exception("DataProvider_Type is set to DataProviderType.None")
                End Select
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns the first column of the first row. By ADO.NET rules that is Nothing when the
        ''' query yields no rows and DBNull when the value is null.
        ''' </summary>
        Public Function ExecuteForScalarValue(ByVal Query As String) As Object Implements IMssqlServer.ExecuteForScalarValue
            ' Stays Nothing when the product has no branch.
            Dim xobjReturnValue As Object
            Try
                If Not mobjDBConnectConfig.Enabled Then
                    Throw New Exception("Connection disabled.")
                End If

                Select Case mobjDBConnectConfig.DataProvider_Type
                    Case DataProviderType.SQL
                        xobjReturnValue = QuerySQLServer_ExecuteForScalarValue(Query)
                    Case DataProviderType.Oracle
                        xobjReturnValue = QueryORACLEServer_ExecuteForScalarValue(Query)
                    Case DataProviderType.DB2
                        xobjReturnValue = QueryDB2Server_ExecuteForScalarValue(Query)
                    Case DataProviderType.OLEDB
                        'REM from here we are going to figure out the
                        '        REM right OLEDB command based on the DatabaseProduct specified
                        '        REM ==========================================================
                        Select Case mobjDBConnectConfig.DatabaseProduct_Type
                            Case DatabaseProductType.MySQL
                                xobjReturnValue = Query_MySQL_ExecuteForScalarValue(Query)
                            Case DatabaseProductType.Fox_Pro
                                xobjReturnValue = QueryFoxProServer_ExecuteForScalarValue(Query)
                            Case DatabaseProductType.Access
                                xobjReturnValue = QueryOLEServer_ExecuteForScalarValue(Query)
                            Case DatabaseProductType.Informix,
                                 DatabaseProductType.Interbase,
                                 DatabaseProductType.Paradox,
                                 DatabaseProductType.PostgreSQL
                        End Select

                    Case DataProviderType.None
                        Throw New Exception("DataProvider_Type is set to DataProviderType.None")
                End Select

                Return xobjReturnValue
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' Runs an insert and reads back the key it generated, using the product's own function on
        ''' the same connection and transaction. A result of 0 means no key was reported or the
        ''' product has no routine.
        ''' </summary>
        Public Function ExecuteForIdentity(ByVal Query As String) As Integer Implements IMssqlServer.ExecuteForIdentity
            Try
                If Not mobjDBConnectConfig.Enabled Then
                    Throw New Exception("Connection disabled.")
                End If
                Select Case mobjDBConnectConfig.DataProvider_Type
                    Case DataProviderType.SQL
                        Return QuerySQLServer_ExecuteForIdentity(Query)
                    Case DataProviderType.Oracle
                        ' For Oracle the query text must carry the sequence name before a
                        ' semicolon; see QueryORACLEServer_ExecuteForIdentity.
                        Return QueryORACLEServer_ExecuteForIdentity(Query)
                    Case DataProviderType.DB2
                        Return QueryDB2Server_ExecuteForIdentity(Query)
                    Case DataProviderType.OLEDB
                        'REM from here we are going to figure out the
                        '        REM right OLEDB command based on the DatabaseProduct specified
                        '        REM ==========================================================
                        Select Case mobjDBConnectConfig.DatabaseProduct_Type
                            Case DatabaseProductType.MySQL
                                ' MySQL reads last_insert_id() through ODBC, without a
                                ' transaction.
                                Return Query_MySQL_ExecuteForIdentity(Query)
                            Case DatabaseProductType.Fox_Pro
                                Return QueryFoxProServer_ExecuteForIdentity(Query)
                            Case DatabaseProductType.Access
                                Return QueryOLEServer_ExecuteForIdentity(Query)
                            Case DatabaseProductType.Informix,
                                 DatabaseProductType.Interbase,
                                 DatabaseProductType.Paradox,
                                 DatabaseProductType.PostgreSQL
                        End Select

                    Case DataProviderType.None
                        Throw New Exception("DataProvider_Type is set to DataProviderType.None")
                End Select
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Function
#End Region
        ''' <summary>
        ''' Only procedure routines write this, so it keeps its value across plain queries.
        ''' </summary>
        Public ReadOnly Property Returned() As Object Implements IMssqlServer.Returned
            Get
                Returned = mobjReturned
            End Get
        End Property
        ''' <summary>
        ''' Outputs of the latest successful SQL Server, MySQL, Oracle or DB2 procedure run, keyed
        ''' by parameter name. It is Nothing until the first such run fills it.
        ''' </summary>
        Public ReadOnly Property Outputs() As Objects.SprocOutputs Implements IMssqlServer.Outputs
            Get
                Return mobjSprocOuts
            End Get
        End Property
#End Region
#End Region

#Region " Private Methods "

#Region " CanConnect "
        ''' <summary>
        ''' Opens a SQL Server connection, reports whether its State is Open, and then closes it.
        ''' </summary>
        Private ReadOnly Property SQLCanConnect() As Boolean
            'REM CanConnect based on the properties specified in the connections INI
            '=================================================================
            Get
                Try
                    mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                    mobjSQLConnection = mobjDBConnection
                    Dim xobjSQLConnection As SqlConnection = SQLConnect(mobjSQLConnection)
                    If Not xobjSQLConnection Is Nothing Then
                        ' If Connect gave back Nothing, SQLCanConnect stays False, because the
                        ' implicit return value starts at its default.
                        SQLCanConnect = CType(IIf(xobjSQLConnection.State = ConnectionState.Open, True, False), Boolean)
                    End If
                    ' The probe closes what it opened both here and in the Catch.
                    SQLDisConnect(mobjSQLConnection)
                    Return SQLCanConnect
                Catch ex As Exception
                    SQLDisConnect(mobjSQLConnection)
                    RaiseException(ex)
                    Return False
                End Try
            End Get
        End Property
        ''' <summary>
        ''' The same probe through OLE DB, used for FoxPro, Access and every other OLE DB product
        ''' except MySQL.
        ''' </summary>
        Private ReadOnly Property OLECanConnect() As Boolean
            'REM CanConnect based on the properties specified in the connections INI
            '=================================================================
            Get
                Try
                    mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                    mobjOLEConnection = mobjDBConnection
                    Dim xobjOLEConnection As OleDbConnection = OLEConnect(mobjOLEConnection)
                    If Not xobjOLEConnection Is Nothing Then
                        OLECanConnect = CType(IIf(xobjOLEConnection.State = ConnectionState.Open, True, False), Boolean)
                    End If
                    OLEDisConnect(mobjOLEConnection)
                    Return OLECanConnect
                Catch ex As Exception
                    OLEDisConnect(mobjOLEConnection)
                    RaiseException(ex)
                    Return False
                End Try
            End Get
        End Property
        ''' <summary>
        ''' ODBC probe, used only when the config names MySQL under OLE DB.
        ''' </summary>
        Private ReadOnly Property ODBCCanConnect() As Boolean
            'REM CanConnect based on the properties specified in the connections INI
            '=================================================================
            Get
                Try
                    mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                    mobjODBCConnection = mobjDBConnection
                    Dim xobjODBCConnection As OdbcConnection = ODBCConnect(mobjODBCConnection)
                    If Not xobjODBCConnection Is Nothing Then
                        ODBCCanConnect = CType(IIf(xobjODBCConnection.State = ConnectionState.Open, True, False), Boolean)
                    End If
                    ODBCDisConnect(mobjODBCConnection)
                    Return ODBCCanConnect
                Catch ex As Exception
                    ODBCDisConnect(mobjODBCConnection)
                    RaiseException(ex)
                    Return False
                End Try
            End Get
        End Property
        ''' <summary>
        ''' Oracle probe, with the same shape as the SQL Server probe.
        ''' </summary>
        Private ReadOnly Property ORACLECanConnect() As Boolean
            'REM CanConnect based on the properties specified in the connections INI
            '=================================================================
            Get
                Try
                    mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                    mobjORACLEConnection = mobjDBConnection
                    Dim xobjORACLEConnection As OracleConnection = ORACLEConnect(mobjORACLEConnection)
                    If Not xobjORACLEConnection Is Nothing Then
                        ORACLECanConnect = CType(IIf(xobjORACLEConnection.State = ConnectionState.Open, True, False), Boolean)
                    End If
                    ORACLEDisConnect(mobjORACLEConnection)
                    Return ORACLECanConnect
                Catch ex As Exception
                    ORACLEDisConnect(mobjORACLEConnection)
                    RaiseException(ex)
                    Return False
                End Try
            End Get
        End Property
        ''' <summary>
        ''' DB2 probe, with the same shape as the SQL Server probe.
        ''' </summary>
        Private ReadOnly Property DB2CanConnect() As Boolean
            'REM CanConnect based on the properties specified in the connections INI
            '=================================================================
            Get
                Try
                    mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                    mobjDB2Connection = mobjDBConnection
                    Dim xobjDB2Connection As DB2Connection = DB2Connect(mobjDB2Connection)
                    If Not xobjDB2Connection Is Nothing Then
                        DB2CanConnect = CType(IIf(xobjDB2Connection.State = ConnectionState.Open, True, False), Boolean)
                    End If
                    DB2DisConnect(mobjDB2Connection)
                    Return DB2CanConnect
                Catch ex As Exception
                    DB2DisConnect(mobjDB2Connection)
                    RaiseException(ex)
                    Return False
                End Try
            End Get
        End Property
#End Region

#Region " SQLServer Query/Sproc execution functions "
#Region "  'Default MS-SQL Query Methods "
#Region " Query based methods "
        ''' <summary>
        ''' Runs the text as one batch inside a local transaction. The changes become permanent only
        ''' when the commit follows a successful ExecuteNonQuery, and any failure rolls them back.
        ''' </summary>
        Private Sub Query_SQLServer_Execute(ByVal Query As String)
            'REM run generic SQL query strings, unsuitable for scrollable data
            '=============================================================
            Dim xobjSQLTrx As SqlTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjSQLConnection = mobjDBConnection
                Dim xobjSQLConnection As SqlConnection = SQLConnect(mobjSQLConnection)
                ' SqlClient requires every command on a connection with a pending local
                ' transaction to carry that transaction, which is why the command below is built
                ' with it.
                xobjSQLTrx = xobjSQLConnection.BeginTransaction
                Dim xobjSQLCommand As New SqlCommand(Query, xobjSQLConnection, xobjSQLTrx)
                xobjSQLCommand.ExecuteNonQuery()
                ' The commit comes before the disconnect, so the work is settled while the
                ' connection is still open.
                xobjSQLTrx.Commit()
                SQLDisConnect(mobjSQLConnection)
            Catch ex As Exception
                ' The transaction is still Nothing when the failure happened before
                ' BeginTransaction, for example in Connect, so only a transaction that was
                ' actually started is rolled back.
                If Not xobjSQLTrx Is Nothing Then
                    xobjSQLTrx.Rollback()
                End If
                SQLDisConnect(mobjSQLConnection)
                RaiseException(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Oracle form of the same pattern: a single command in a local transaction, committed
        ''' before the disconnect.
        ''' </summary>
        Private Sub Query_ORACLEServer_Execute(ByVal Query As String)
            Dim xobjORACLETrx As OracleTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjORACLEConnection = mobjDBConnection
                Dim xobjORACLEConnection As OracleConnection = ORACLEConnect(mobjORACLEConnection)
                xobjORACLETrx = xobjORACLEConnection.BeginTransaction
                Dim xobjORACLECommand As New OracleCommand(Query, xobjORACLEConnection, xobjORACLETrx)
                xobjORACLECommand.ExecuteNonQuery()
                xobjORACLETrx.Commit()
                ORACLEDisConnect(mobjORACLEConnection)
            Catch ex As Exception
                If Not xobjORACLETrx Is Nothing Then
                    xobjORACLETrx.Rollback()
                End If
                ORACLEDisConnect(mobjORACLEConnection)
                RaiseException(ex)
            End Try
        End Sub
        ''' <summary>
        ''' DB2 form of the same pattern.
        ''' </summary>
        Private Sub Query_DB2Server_Execute(ByVal Query As String)
            Dim xobjDB2Trx As DB2Transaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjDB2Connection = mobjDBConnection
                Dim xobjDB2Connection As DB2Connection = DB2Connect(mobjDB2Connection)
                xobjDB2Trx = xobjDB2Connection.BeginTransaction
                Dim xobjDB2Command As New DB2Command(Query, xobjDB2Connection, xobjDB2Trx)
                xobjDB2Command.ExecuteNonQuery()
                xobjDB2Trx.Commit()
                DB2DisConnect(mobjDB2Connection)
            Catch ex As Exception
                If Not xobjDB2Trx Is Nothing Then
                    xobjDB2Trx.Rollback()
                End If
                DB2DisConnect(mobjDB2Connection)
                RaiseException(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Fills from the whole text as one batch. Each result set becomes a table, named Table,
        ''' Table1 and so on by the adapter's default naming.
        ''' </summary>
        Private Function Query_SQLServer_ExecuteForDataSet(ByVal Query As String) As DataSet
            Dim xobjSQLTrx As SqlTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjSQLConnection = mobjDBConnection
                Dim xobjSQLConnection As SqlConnection = SQLConnect(mobjSQLConnection)
                xobjSQLTrx = xobjSQLConnection.BeginTransaction
                Dim xobjSQLCommand As New SqlCommand(Query, xobjSQLConnection, xobjSQLTrx)
                Dim xobjSQLDataAdapter As New SqlDataAdapter(xobjSQLCommand)
                Dim xobjDataSet As New DataSet

                ' Fill runs the command on the connection that is already open and leaves that
                ' connection open for the commit.
                xobjSQLDataAdapter.Fill(xobjDataSet)
                xobjSQLTrx.Commit()
                SQLDisConnect(mobjSQLConnection)
                Return xobjDataSet
            Catch ex As Exception
                If Not xobjSQLTrx Is Nothing Then
                    xobjSQLTrx.Rollback()
                End If
                SQLDisConnect(mobjSQLConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' Splits the text on semicolons and runs each piece as its own command, all inside one
        ''' transaction, so a failing piece rolls back the pieces run before it.
        ''' </summary>
        Private Function Query_ORACLEServer_ExecuteForDataSet(ByVal Query As String) As DataSet
            Dim xobjORACLETrx As OracleTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjORACLEConnection = mobjDBConnection
                Dim xobjORACLEConnection As OracleConnection = ORACLEConnect(mobjORACLEConnection)
                xobjORACLETrx = xobjORACLEConnection.BeginTransaction

                ' For example, "SELECT a FROM t; ; SELECT b FROM u;" gives four pieces, and the
                ' two blank ones are skipped.
                Dim xstrQueries() As String = Query.Split(";"c)
                Dim xobjDataSet As New DataSet
                Dim xintCount As Integer = 0
                For Each xstrQuery As String In xstrQueries
                    If xstrQuery.Trim.Length = 0 Then Continue For
                    Dim xobjDataTable As New DataTable
                    ' Names use the number of pieces already run plus one, and blank pieces do not
                    ' advance the count, so the example gives Data Table 1 and Data Table 2 with
                    ' no gap.
                    xobjDataTable.TableName = "Data Table " & (xintCount + 1).ToString
                    ' Every piece is given the shared transaction, so all pieces commit or roll
                    ' back together.
                    Dim xobjORACLECommand As New OracleCommand(xstrQuery, xobjORACLEConnection, xobjORACLETrx)
                    Dim xobjORACLEDataAdapter As New OracleDataAdapter(xobjORACLECommand)
                    xobjORACLEDataAdapter.Fill(xobjDataTable)
                    If Not xobjDataTable Is Nothing Then
                        xobjDataSet.Tables.Add(xobjDataTable)
                    End If
                    xintCount += 1
                Next

                ' The commit comes only after every piece has filled its table.
                xobjORACLETrx.Commit()
                ORACLEDisConnect(mobjORACLEConnection)
                Return xobjDataSet
            Catch ex As Exception
                If Not xobjORACLETrx Is Nothing Then
                    xobjORACLETrx.Rollback()
                End If
                ORACLEDisConnect(mobjORACLEConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' DB2 receives the text as one batch, like SQL Server, and the adapter names the tables.
        ''' </summary>
        Private Function Query_DB2Server_ExecuteForDataSet(ByVal Query As String) As DataSet
            Dim xobjDB2Trx As DB2Transaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjDB2Connection = mobjDBConnection
                Dim xobjDB2Connection As DB2Connection = DB2Connect(mobjDB2Connection)
                xobjDB2Trx = xobjDB2Connection.BeginTransaction
                Dim xobjDB2Command As New DB2Command(Query, xobjDB2Connection, xobjDB2Trx)
                Dim xobjDB2DataAdapter As New DB2DataAdapter(xobjDB2Command)
                Dim xobjDataSet As New DataSet

                ' Fill leaves the connection open so the commit below can run on it.
                xobjDB2DataAdapter.Fill(xobjDataSet)
                xobjDB2Trx.Commit()
                DB2DisConnect(mobjDB2Connection)
                Return xobjDataSet
            Catch ex As Exception
                If Not xobjDB2Trx Is Nothing Then
                    xobjDB2Trx.Rollback()
                End If
                DB2DisConnect(mobjDB2Connection)
                RaiseException(ex)
            End Try
        End Function
#End Region
#Region " Affected rows returning functions "
        ''' <summary>
        ''' Returns the ExecuteNonQuery count, which is read before the commit and returned after
        ''' the disconnect.
        ''' </summary>
        Private Function QuerySQLServer_ExecuteForRowsAffected(ByVal Query As String) As Integer
            Dim xobjSQLTrx As SqlTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjSQLConnection = mobjDBConnection
                Dim xobjSQLConnection As SqlConnection = SQLConnect(mobjSQLConnection)
                xobjSQLTrx = xobjSQLConnection.BeginTransaction
                Dim xobjSQLCommand As New SqlCommand(Query, xobjSQLConnection, xobjSQLTrx)
                Dim xintRowsAffected As Integer = xobjSQLCommand.ExecuteNonQuery
                xobjSQLTrx.Commit()
                SQLDisConnect(mobjSQLConnection)
                Return xintRowsAffected
            Catch ex As Exception
                If Not xobjSQLTrx Is Nothing Then
                    xobjSQLTrx.Rollback()
                End If
                SQLDisConnect(mobjSQLConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' Oracle form of the rows-affected routine.
        ''' </summary>
        Private Function QueryORACLEServer_ExecuteForRowsAffected(ByVal Query As String) As Integer
            Dim xobjORACLETrx As OracleTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjORACLEConnection = mobjDBConnection
                Dim xobjORACLEConnection As OracleConnection = ORACLEConnect(mobjORACLEConnection)
                xobjORACLETrx = xobjORACLEConnection.BeginTransaction
                Dim xobjORACLECommand As New OracleCommand(Query, xobjORACLEConnection, xobjORACLETrx)
                Dim xintRowsAffected As Integer = xobjORACLECommand.ExecuteNonQuery
                xobjORACLETrx.Commit()
                ORACLEDisConnect(mobjORACLEConnection)
                Return xintRowsAffected
            Catch ex As Exception
                If Not xobjORACLETrx Is Nothing Then
                    xobjORACLETrx.Rollback()
                End If
                ORACLEDisConnect(mobjORACLEConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' DB2 form of the rows-affected routine.
        ''' </summary>
        Private Function QueryDB2Server_ExecuteForRowsAffected(ByVal Query As String) As Integer
            Dim xobjDB2Trx As DB2Transaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjDB2Connection = mobjDBConnection
                Dim xobjDB2Connection As DB2Connection = DB2Connect(mobjDB2Connection)
                xobjDB2Trx = xobjDB2Connection.BeginTransaction
                Dim xobjDB2Command As New DB2Command(Query, xobjDB2Connection, xobjDB2Trx)
                Dim xintRowsAffected As Integer = xobjDB2Command.ExecuteNonQuery
                xobjDB2Trx.Commit()
                DB2DisConnect(mobjDB2Connection)
                Return xintRowsAffected
            Catch ex As Exception
                If Not xobjDB2Trx Is Nothing Then
                    xobjDB2Trx.Rollback()
                End If
                DB2DisConnect(mobjDB2Connection)
                RaiseException(ex)
            End Try
        End Function
        Private Function QuerySQLServer_ExecuteForIdentity(ByVal Query As String) As Integer
            Dim xobjSQLTrx As SqlTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjSQLConnection = mobjDBConnection
                Dim xobjSQLResult As Object
                Dim xobjSQLConnection As SqlConnection = SQLConnect(mobjSQLConnection)
                xobjSQLTrx = xobjSQLConnection.BeginTransaction
                Dim xobjSQLCommand1 As New SqlCommand(Query, xobjSQLConnection, xobjSQLTrx)
                xobjSQLCommand1.ExecuteNonQuery()
                Dim xobjSQLCommand2 As New SqlCommand("SELECT @@Identity", xobjSQLConnection, xobjSQLTrx)
                xobjSQLResult = xobjSQLCommand2.ExecuteScalar
                xobjSQLTrx.Commit()
                SQLDisConnect(mobjSQLConnection)
                ' @@Identity is NULL when the session has inserted no identity row; that arrives
                ' as DBNull and becomes 0. Otherwise it arrives as a decimal, which CType converts
                ' to Integer.
                If xobjSQLResult.GetType.ToString = "System.DBNull" Then
                    Return 0
                Else
                    Return CType(xobjSQLResult, Integer)
                End If
            Catch ex As Exception
                If Not xobjSQLTrx Is Nothing Then
                    xobjSQLTrx.Rollback()
                End If
                SQLDisConnect(mobjSQLConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' Expects "sequence; statement" when a key is wanted. For example, "ORDERS_SEQ; INSERT
        ''' INTO ORDERS (ID) VALUES (ORDERS_SEQ.NEXTVAL)" runs the insert and then reads
        ''' ORDERS_SEQ.CURRVAL. Text without a semicolon just runs and returns 0.
        ''' </summary>
        Private Function QueryORACLEServer_ExecuteForIdentity(ByVal Query As String) As Integer
            Dim xobjORACLETrx As OracleTransaction
            Dim xstrSequence As String
            Dim xblnHasSequence As Boolean
            Dim xobjORACLEResult As Object
            Try
                xblnHasSequence = False
                If InStr(Query, ";") > 0 Then
                    ' Only the first two pieces are used; anything after a second semicolon is not
                    ' run.
                    Dim xstrParts() As String = Query.Split(";"c)
                    xstrSequence = xstrParts(0).Trim
                    ' The statement replaces the parameter's value, so the sequence name never
                    ' reaches the database as part of the statement text.
                    Query = xstrParts(1).Trim
                    xblnHasSequence = True
                End If

                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjORACLEConnection = mobjDBConnection
                Dim xobjORACLEConnection As OracleConnection = ORACLEConnect(mobjORACLEConnection)
                xobjORACLETrx = xobjORACLEConnection.BeginTransaction
                Dim xobjORACLECommand1 As New OracleCommand(Query, xobjORACLEConnection, xobjORACLETrx)
                xobjORACLECommand1.ExecuteNonQuery()
                If xblnHasSequence Then
                    ' CURRVAL is kept per session, so it is read on the same connection and
                    ' transaction, right after the statement that advanced the sequence.
                    Dim xobjORACLECommand2 As New OracleCommand("SELECT " & xstrSequence & ".CURRVAL FROM DUAL", xobjORACLEConnection, xobjORACLETrx)
                    xobjORACLEResult = xobjORACLECommand2.ExecuteScalar
                Else
                    xobjORACLEResult = Nothing
                End If
                xobjORACLETrx.Commit()
                ORACLEDisConnect(mobjORACLEConnection)

                ' Without a sequence there is no result object, and 0 is returned before the
                ' DBNull check.
                If xobjORACLEResult Is Nothing Then
                    Return 0
                End If
                If xobjORACLEResult.GetType.ToString = "System.DBNull" Then
                    Return 0
                Else
                    Return CType(xobjORACLEResult, Integer)
                End If
            Catch ex As Exception
                If Not xobjORACLETrx Is Nothing Then
                    xobjORACLETrx.Rollback()
                End If
                ORACLEDisConnect(mobjORACLEConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' Reads IDENTITY_VAL_LOCAL(), which gives the last identity value assigned on this
        ''' connection, so it runs in the same transaction right after the insert.
        ''' </summary>
        Private Function QueryDB2Server_ExecuteForIdentity(ByVal Query As String) As Integer
            Dim xobjDB2Trx As DB2Transaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjDB2Connection = mobjDBConnection
                Dim xobjDB2Connection As DB2Connection = DB2Connect(mobjDB2Connection)
                xobjDB2Trx = xobjDB2Connection.BeginTransaction
                Dim xobjDB2Command1 As New DB2Command(Query, xobjDB2Connection, xobjDB2Trx)
                xobjDB2Command1.ExecuteNonQuery()
                Dim xobjDB2Result As Object
                Dim xobjDB2Command2 As New DB2Command("VALUES IDENTITY_VAL_LOCAL()", xobjDB2Connection, xobjDB2Trx)
                xobjDB2Result = xobjDB2Command2.ExecuteScalar
                xobjDB2Trx.Commit()
                DB2DisConnect(mobjDB2Connection)
                ' A NULL from IDENTITY_VAL_LOCAL() arrives as DBNull and becomes 0.
                If xobjDB2Result.GetType.ToString = "System.DBNull" Then
                    Return 0
                Else
                    Return CType(xobjDB2Result, Integer)
                End If
            Catch ex As Exception
                If Not xobjDB2Trx Is Nothing Then
                    xobjDB2Trx.Rollback()
                End If
                DB2DisConnect(mobjDB2Connection)
                RaiseException(ex)
            End Try
        End Function
#End Region
#Region " Scalar value returning functions "
        ''' <summary>
        ''' Returns ExecuteScalar's value unchanged, Nothing or DBNull included.
        ''' </summary>
        Private Function QuerySQLServer_ExecuteForScalarValue(ByVal Query As String) As Object
            Dim xobjSQLTrx As SqlTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjSQLConnection = mobjDBConnection
                Dim xobjSQLReturnValue As Object
                Dim xobjSQLConnection As SqlConnection = SQLConnect(mobjSQLConnection)
                xobjSQLTrx = xobjSQLConnection.BeginTransaction
                Dim xobjSQLCommand As New SqlCommand(Query, xobjSQLConnection, xobjSQLTrx)
                xobjSQLReturnValue = xobjSQLCommand.ExecuteScalar
                xobjSQLTrx.Commit()
                SQLDisConnect(mobjSQLConnection)
                Return xobjSQLReturnValue
            Catch ex As Exception
                If Not xobjSQLTrx Is Nothing Then
                    xobjSQLTrx.Rollback()
                End If
                RaiseException(ex)
                SQLDisConnect(mobjSQLConnection)
            End Try
        End Function
        ''' <summary>
        ''' Oracle scalar form; the value is returned unchanged after the commit and disconnect.
        ''' </summary>
        Private Function QueryORACLEServer_ExecuteForScalarValue(ByVal Query As String) As Object
            Dim xobjORACLETrx As OracleTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjORACLEConnection = mobjDBConnection
                Dim xobjORACLEConnection As OracleConnection = ORACLEConnect(mobjORACLEConnection)
                xobjORACLETrx = xobjORACLEConnection.BeginTransaction
                Dim xobjORACLECommand As New OracleCommand(Query, xobjORACLEConnection, xobjORACLETrx)
                Dim xobjORACLEReturnValue As Object = xobjORACLECommand.ExecuteScalar
                xobjORACLETrx.Commit()
                ORACLEDisConnect(mobjORACLEConnection)
                Return xobjORACLEReturnValue
            Catch ex As Exception
                If Not xobjORACLETrx Is Nothing Then
                    xobjORACLETrx.Rollback()
                End If
                ORACLEDisConnect(mobjORACLEConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' DB2 scalar form; the value is returned unchanged after the commit and disconnect.
        ''' </summary>
        Private Function QueryDB2Server_ExecuteForScalarValue(ByVal Query As String) As Object
            Dim xobjDB2Trx As DB2Transaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjDB2Connection = mobjDBConnection
                Dim xobjDB2Connection As DB2Connection = DB2Connect(mobjDB2Connection)
                xobjDB2Trx = xobjDB2Connection.BeginTransaction
                Dim xobjDB2Command As New DB2Command(Query, xobjDB2Connection, xobjDB2Trx)
                Dim xobjDB2ReturnValue As Object = xobjDB2Command.ExecuteScalar
                xobjDB2Trx.Commit()
                DB2DisConnect(mobjDB2Connection)
                Return xobjDB2ReturnValue
            Catch ex As Exception
                If Not xobjDB2Trx Is Nothing Then
                    xobjDB2Trx.Rollback()
                End If
                DB2DisConnect(mobjDB2Connection)
                RaiseException(ex)
            End Try
        End Function
#End Region
#End Region

#Region " OLEDB Query methods "
        ''' <summary>
        ''' FoxPro statement: SET NULL OFF and SET DELETED ON are sent first in the same
        ''' transaction, so both settings apply to the statement that follows on this connection.
        ''' </summary>
        Private Sub Query_FoxProServer_Execute(ByVal Query As String)
            Dim xobjOLETrx As OleDbTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjOLEConnection = mobjDBConnection
                Dim xobjOLECommand As OleDbCommand
                Dim xobjOLEConnection As OleDbConnection = OLEConnect(mobjOLEConnection)
                xobjOLETrx = xobjOLEConnection.BeginTransaction
                ' SET DELETED ON makes FoxPro treat rows marked as deleted as absent. FoxPro_Open
                ' explains the reason for NULL OFF.
                xobjOLECommand = New OleDbCommand("SET NULL OFF" & vbCrLf & "SET DELETED ON", xobjOLEConnection, xobjOLETrx)
                xobjOLECommand.ExecuteNonQuery()
                xobjOLECommand = New OleDbCommand(Query, xobjOLEConnection, xobjOLETrx)
                xobjOLECommand.ExecuteNonQuery()
                xobjOLETrx.Commit()
                OLEDisConnect(mobjOLEConnection)
            Catch ex As Exception
                If Not xobjOLETrx Is Nothing Then
                    xobjOLETrx.Rollback()
                End If
                OLEDisConnect(mobjOLEConnection)
                RaiseException(ex)
            End Try
        End Sub
        ''' <summary>
        ''' FoxPro DDL, reachable only through FoxPro_DDL_Server because the method is Private. It
        ''' runs without a transaction and without the SET prelude, and it does not check Enabled.
        ''' </summary>
        Private Sub FoxPro_DDL_Execute(ByVal DDLStatement As String) Implements FoxPro_DDL_Server.Execute
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjOLEConnection = mobjDBConnection
                Dim xobjOLEConnection As OleDbConnection = OLEConnect(mobjOLEConnection)
                ' The command has no transaction attached, so the statement is not undone if a
                ' later step fails.
                Dim xobjOLECommand As New OleDbCommand(DDLStatement, xobjOLEConnection)
                xobjOLECommand.ExecuteNonQuery()
                OLEDisConnect(mobjOLEConnection)
            Catch ex As Exception
                OLEDisConnect(mobjOLEConnection)
                RaiseException(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Plain OLE DB statement in a transaction; Execute uses it for Access.
        ''' </summary>
        Private Sub Query_OLEServer_Execute(ByVal Query As String)
            Dim xobjOLETrx As OleDbTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjOLEConnection = mobjDBConnection
                Dim xobjOLEConnection As OleDbConnection = OLEConnect(mobjOLEConnection)
                xobjOLETrx = xobjOLEConnection.BeginTransaction
                Dim xobjOLECommand As New OleDbCommand(Query, xobjOLEConnection, xobjOLETrx)
                xobjOLECommand.ExecuteNonQuery()
                xobjOLETrx.Commit()
                OLEDisConnect(mobjOLEConnection)
            Catch ex As Exception
                If Not xobjOLETrx Is Nothing Then
                    xobjOLETrx.Rollback()
                End If
                OLEDisConnect(mobjOLEConnection)
                RaiseException(ex)
            End Try
        End Sub
        ''' <summary>
        ''' MySQL through ODBC. No transaction is opened, so nothing is rolled back on failure.
        ''' </summary>
        Private Sub Query_MySQL_Execute(ByVal Query As String)
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjODBCConnection = mobjDBConnection
                Dim xobjODBCConnection As OdbcConnection = ODBCConnect(mobjODBCConnection)
                Dim xobjODBCCommand As New OdbcCommand(Query, xobjODBCConnection)
                xobjODBCCommand.ExecuteNonQuery()
                ODBCDisConnect(mobjODBCConnection)
            Catch ex As Exception
                ODBCDisConnect(mobjODBCConnection)
                RaiseException(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Sends the SET prelude, then runs each semicolon-separated statement into its own table,
        ''' all in one transaction, with the same naming and blank-skipping as the Oracle routine.
        ''' </summary>
        Private Function Query_FoxProServer_ExecuteForDataSet(ByVal Query As String) As DataSet
            Dim xobjOLETrx As OleDbTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjOLEConnection = mobjDBConnection
                Dim xobjOLEConnection As OleDbConnection = OLEConnect(mobjOLEConnection)
                xobjOLETrx = xobjOLEConnection.BeginTransaction
                Dim xobjOLECommand As New OleDbCommand("SET NULL OFF" & vbCrLf & "SET DELETED ON", xobjOLEConnection, xobjOLETrx)
                xobjOLECommand.ExecuteNonQuery()

                Dim xstrQueries() As String = Query.Split(";"c)
                Dim xobjDataSet As New DataSet
                Dim xintCount As Integer = 0
                For Each xstrQuery As String In xstrQueries
                    If xstrQuery.Trim.Length = 0 Then Continue For
                    Dim xobjDataTable As New DataTable
                    xobjDataTable.TableName = "Data Table " & (xintCount + 1).ToString
                    ' Each statement reuses the connection and transaction that the prelude ran
                    ' on, so the FoxPro settings stay in force.
                    xobjOLECommand = New OleDbCommand(xstrQuery, xobjOLEConnection, xobjOLETrx)
                    Dim xobjOLEDataAdapter As New OleDbDataAdapter(xobjOLECommand)
                    xobjOLEDataAdapter.Fill(xobjDataTable)
                    If Not xobjDataTable Is Nothing Then
                        xobjDataSet.Tables.Add(xobjDataTable)
                    End If
                    xintCount += 1
                Next

                xobjOLETrx.Commit()
                OLEDisConnect(mobjOLEConnection)
                Return xobjDataSet
            Catch ex As Exception
                If Not xobjOLETrx Is Nothing Then
                    xobjOLETrx.Rollback()
                End If
                OLEDisConnect(mobjOLEConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' Access and general OLE DB form of the split-and-fill routine, without the FoxPro
        ''' prelude.
        ''' </summary>
        Private Function Query_OLEServer_ExecuteForDataSet(ByVal Query As String) As DataSet
            Dim xobjOLETrx As OleDbTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjOLEConnection = mobjDBConnection
                Dim xobjOLEConnection As OleDbConnection = OLEConnect(mobjOLEConnection)
                xobjOLETrx = xobjOLEConnection.BeginTransaction

                Dim xstrQueries() As String = Query.Split(";"c)
                Dim xobjDataSet As New DataSet
                Dim xintCount As Integer = 0
                For Each xstrQuery As String In xstrQueries
                    If xstrQuery.Trim.Length = 0 Then Continue For
                    Dim xobjDataTable As New DataTable
                    xobjDataTable.TableName = "Data Table " & (xintCount + 1).ToString
                    Dim xobjOLECommand As New OleDbCommand(xstrQuery, xobjOLEConnection, xobjOLETrx)
                    Dim xobjOLEDataAdapter As New OleDbDataAdapter(xobjOLECommand)
                    xobjOLEDataAdapter.Fill(xobjDataTable)
                    If Not xobjDataTable Is Nothing Then
                        xobjDataSet.Tables.Add(xobjDataTable)
                    End If
                    xintCount += 1
                Next

                xobjOLETrx.Commit()
                OLEDisConnect(mobjOLEConnection)
                Return xobjDataSet
            Catch ex As Exception
                If Not xobjOLETrx Is Nothing Then
                    xobjOLETrx.Rollback()
                End If
                OLEDisConnect(mobjOLEConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' MySQL form of the split-and-fill routine. The text is split before connecting, and no
        ''' transaction is opened, so nothing is rolled back on a failure.
        ''' </summary>
        Private Function Query_MySQL_ExecuteForDataSet(ByVal Query As String) As DataSet
            Try
                Dim xstrQueries() As String = Query.Split(";"c)
                Dim xintCount As Integer = 0

                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjODBCConnection = mobjDBConnection
                Dim xobjODBCConnection As OdbcConnection = ODBCConnect(mobjODBCConnection)
                Dim xobjDataSet As New DataSet
                For Each xstrQuery As String In xstrQueries
                    If xstrQuery.Trim.Length = 0 Then Continue For
                    Dim xobjDataTable As New DataTable
                    xobjDataTable.TableName = "Data Table " & (xintCount + 1).ToString
                    Dim xobjODBCCommand As New OdbcCommand(xstrQuery, xobjODBCConnection)
                    Dim xobjODBCDataAdapter As New OdbcDataAdapter(xobjODBCCommand)
                    xobjODBCDataAdapter.Fill(xobjDataTable)
                    If Not xobjDataTable Is Nothing Then
                        xobjDataSet.Tables.Add(xobjDataTable)
                    End If
                    xintCount += 1
                Next

                ODBCDisConnect(mobjODBCConnection)
                Return xobjDataSet
            Catch ex As Exception
                ODBCDisConnect(mobjODBCConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' Rows-affected count for Access through OLE DB, inside a transaction.
        ''' </summary>
        Private Function QueryOLEServer_ExecuteForRowsAffected(ByVal Query As String) As Integer
            Dim xobjOLETrx As OleDbTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjOLEConnection = mobjDBConnection
                Dim xobjOLEConnection As OleDbConnection = OLEConnect(mobjOLEConnection)
                xobjOLETrx = xobjOLEConnection.BeginTransaction
                Dim xobjOLECommand As New OleDbCommand(Query, xobjOLEConnection, xobjOLETrx)
                Dim xintRowsAffected As Integer = xobjOLECommand.ExecuteNonQuery
                xobjOLETrx.Commit()
                OLEDisConnect(mobjOLEConnection)
                Return xintRowsAffected
            Catch ex As Exception
                If Not xobjOLETrx Is Nothing Then
                    xobjOLETrx.Rollback()
                End If
                OLEDisConnect(mobjOLEConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' FoxPro form: the SET prelude runs first, and only the second command's count is
        ''' returned.
        ''' </summary>
        Private Function QueryFoxProServer_ExecuteForRowsAffected(ByVal Query As String) As Integer
            Dim xobjOLETrx As OleDbTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjOLEConnection = mobjDBConnection
                Dim xobjOLECommand As OleDbCommand
                Dim xobjOLEConnection As OleDbConnection = OLEConnect(mobjOLEConnection)
                xobjOLETrx = xobjOLEConnection.BeginTransaction
                xobjOLECommand = New OleDbCommand("SET NULL OFF" & vbCrLf & "SET DELETED ON", xobjOLEConnection, xobjOLETrx)
                xobjOLECommand.ExecuteNonQuery()
                xobjOLECommand = New OleDbCommand(Query, xobjOLEConnection, xobjOLETrx)
                Dim xintRowsAffected As Integer = xobjOLECommand.ExecuteNonQuery
                xobjOLETrx.Commit()
                OLEDisConnect(mobjOLEConnection)
                Return xintRowsAffected
            Catch ex As Exception
                If Not xobjOLETrx Is Nothing Then
                    xobjOLETrx.Rollback()
                End If
                OLEDisConnect(mobjOLEConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' MySQL rows-affected count through ODBC, without a transaction.
        ''' </summary>
        Private Function Query_MySQL_ExecuteForRowsAffected(ByVal Query As String) As Integer
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjODBCConnection = mobjDBConnection
                Dim xobjODBCConnection As OdbcConnection = ODBCConnect(mobjODBCConnection)
                Dim xobjODBCCommand As New OdbcCommand(Query, xobjODBCConnection)
                Dim xintRowsAffected As Integer = xobjODBCCommand.ExecuteNonQuery
                ODBCDisConnect(mobjODBCConnection)
                Return xintRowsAffected
            Catch ex As Exception
                ODBCDisConnect(mobjODBCConnection)
                RaiseException(ex)
            End Try
        End Function
        Private Function QueryOLEServer_ExecuteForIdentity(ByVal Query As String) As Integer
            Dim xobjOLETrx As OleDbTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjOLEConnection = mobjDBConnection
                Dim xobjOLEResult As Object
                Dim xobjOLEConnection As OleDbConnection = OLEConnect(mobjOLEConnection)
                xobjOLETrx = xobjOLEConnection.BeginTransaction
                Dim xobjOLECommand1 As New OleDbCommand(Query, xobjOLEConnection, xobjOLETrx)
                xobjOLECommand1.ExecuteNonQuery()
                Dim xobjOLECommand2 As New OleDbCommand("SELECT @@Identity", xobjOLEConnection, xobjOLETrx)
                xobjOLEResult = xobjOLECommand2.ExecuteScalar
                xobjOLETrx.Commit()
                OLEDisConnect(mobjOLEConnection)
                If xobjOLEResult.GetType.ToString = "System.DBNull" Then
                    Return 0
                Else
                    Return CType(xobjOLEResult, Integer)
                End If
            Catch ex As Exception
                If Not xobjOLETrx Is Nothing Then
                    xobjOLETrx.Rollback()
                End If
                OLEDisConnect(mobjOLEConnection)
                RaiseException(ex)
            End Try
        End Function
        Private Function QueryFoxProServer_ExecuteForIdentity(ByVal Query As String) As Integer
            Dim xobjOLETrx As OleDbTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjOLEConnection = mobjDBConnection
                Dim xobjOLECommand As OleDbCommand
                Dim xobjOLEResult As Object
                Dim xobjOLEConnection As OleDbConnection = OLEConnect(mobjOLEConnection)
                xobjOLETrx = xobjOLEConnection.BeginTransaction
                xobjOLECommand = New OleDbCommand("SET NULL OFF" & vbCrLf & "SET DELETED ON", xobjOLEConnection, xobjOLETrx)
                xobjOLECommand.ExecuteNonQuery()
                xobjOLECommand = New OleDbCommand(Query, xobjOLEConnection, xobjOLETrx)
                xobjOLECommand.ExecuteNonQuery()
                Dim xobjOLECommand2 As New OleDbCommand("SELECT @@Identity", xobjOLEConnection, xobjOLETrx)
                xobjOLEResult = xobjOLECommand2.ExecuteScalar
                xobjOLETrx.Commit()
                OLEDisConnect(mobjOLEConnection)
                If xobjOLEResult.GetType.ToString = "System.DBNull" Then
                    Return 0
                Else
                    Return CType(xobjOLEResult, Integer)
                End If
            Catch ex As Exception
                If Not xobjOLETrx Is Nothing Then
                    xobjOLETrx.Rollback()
                End If
                OLEDisConnect(mobjOLEConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' Like the other MySQL paths, this goes through ODBC, as OLE DB does not exist on Mono. No
        ''' transaction is opened.
        ''' </summary>
        Private Function Query_MySQL_ExecuteForIdentity(ByVal Query As String) As Integer
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjODBCConnection = mobjDBConnection
                Dim xobjODBCResult As Object
                Dim xobjODBCConnection As OdbcConnection = ODBCConnect(mobjODBCConnection)
                Dim xobjODBCCommand1 As New OdbcCommand(Query, xobjODBCConnection)
                xobjODBCCommand1.ExecuteNonQuery()
                ' last_insert_id() is kept per connection, so it is read on the same connection
                ' the insert used.
                Dim xobjODBCCommand2 As New OdbcCommand("SELECT last_insert_id()", xobjODBCConnection)
                xobjODBCResult = xobjODBCCommand2.ExecuteScalar
                ODBCDisConnect(mobjODBCConnection)
                ' DBNull becomes 0; any other value goes through CType to Integer.
                If xobjODBCResult.GetType.ToString = "System.DBNull" Then
                    Return 0
                Else
                    Return CType(xobjODBCResult, Integer)
                End If
            Catch ex As Exception
                ODBCDisConnect(mobjODBCConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' Access scalar: ExecuteScalar's value is returned unchanged.
        ''' </summary>
        Private Function QueryOLEServer_ExecuteForScalarValue(ByVal Query As String) As Object
            Dim xobjOLETrx As OleDbTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjOLEConnection = mobjDBConnection
                Dim xobjOLEConnection As OleDbConnection = OLEConnect(mobjOLEConnection)
                xobjOLETrx = xobjOLEConnection.BeginTransaction
                Dim xobjOLECommand As New OleDbCommand(Query, xobjOLEConnection, xobjOLETrx)
                Dim xobjOLEReturnValue As Object = xobjOLECommand.ExecuteScalar
                xobjOLETrx.Commit()
                OLEDisConnect(mobjOLEConnection)
                Return xobjOLEReturnValue
            Catch ex As Exception
                If Not xobjOLETrx Is Nothing Then
                    xobjOLETrx.Rollback()
                End If
                OLEDisConnect(mobjOLEConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' FoxPro scalar: the prelude runs first, then the query's first column of its first row is
        ''' returned.
        ''' </summary>
        Private Function QueryFoxProServer_ExecuteForScalarValue(ByVal Query As String) As Object
            Dim xobjOLETrx As OleDbTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjOLEConnection = mobjDBConnection
                Dim xobjOLECommand As OleDbCommand
                Dim xobjOLEConnection As OleDbConnection = OLEConnect(mobjOLEConnection)
                xobjOLETrx = xobjOLEConnection.BeginTransaction
                xobjOLECommand = New OleDbCommand("SET NULL OFF" & vbCrLf & "SET DELETED ON", xobjOLEConnection, xobjOLETrx)
                xobjOLECommand.ExecuteNonQuery()
                xobjOLECommand = New OleDbCommand(Query, xobjOLEConnection, xobjOLETrx)
                Dim xobjOLEReturnValue As Object = xobjOLECommand.ExecuteScalar
                xobjOLETrx.Commit()
                OLEDisConnect(mobjOLEConnection)
                Return xobjOLEReturnValue
            Catch ex As Exception
                If Not xobjOLETrx Is Nothing Then
                    xobjOLETrx.Rollback()
                End If
                OLEDisConnect(mobjOLEConnection)
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' MySQL scalar through ODBC, without a transaction.
        ''' </summary>
        Private Function Query_MySQL_ExecuteForScalarValue(ByVal Query As String) As Object
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjODBCConnection = mobjDBConnection
                Dim xobjODBCConnection As OdbcConnection = ODBCConnect(mobjODBCConnection)
                Dim xobjODBCCommand As New OdbcCommand(Query, xobjODBCConnection)
                Dim xobjODBCReturnValue As Object = xobjODBCCommand.ExecuteScalar
                ODBCDisConnect(mobjODBCConnection)
                Return xobjODBCReturnValue
            Catch ex As Exception
                ODBCDisConnect(mobjODBCConnection)
                RaiseException(ex)
            End Try
        End Function
#End Region

#Region " SQLServer embedded methods "
        ''' <summary>
        ''' Runs a SQL Server procedure in a transaction and returns its result sets in a DataSet
        ''' named after the procedure. It then rebuilds Outputs and sets Returned from the command's
        ''' parameters.
        ''' </summary>
        Private Function SQLTDS_Open(ByVal StoredProcedure As Objects.SQLServerStoredProcedure) As DataSet
            'REM runs embedded sqlserver sprocs
            '==============================
            Dim xobjSQLTrx As SqlTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjSQLConnection = mobjDBConnection

                Dim xobjSQLConnection As SqlConnection = SQLConnect(mobjSQLConnection)
                xobjSQLTrx = xobjSQLConnection.BeginTransaction

                Dim xobjSQLCommand As New SqlCommand(StoredProcedure.Name, xobjSQLConnection, xobjSQLTrx)
                xobjSQLCommand.CommandType = CommandType.StoredProcedure

                Dim xobjParam As Objects.SQLServer_SprocParam
                If Not StoredProcedure.Parameters Is Nothing Then
                    ' The parameter list is walked from GoTop until EOC, one parameter per
                    ' NextParameter call, so the command receives the parameters in list order.
                    StoredProcedure.Parameters.GoTop()
                    Do While Not StoredProcedure.Parameters.EOC
                        xobjParam = StoredProcedure.NextParameter
                        ' With CommandType.StoredProcedure, SqlClient binds parameters by name, so
                        ' what matters is that the names match the procedure's declaration.
                        xobjSQLCommand.Parameters.Add(xobjParam.Name, xobjParam.SqlDBType, xobjParam.Size).Value = xobjParam.Value

                        ' The direction is set after the add by looking the parameter up again by
                        ' name.
                        xobjSQLCommand.Parameters(xobjParam.Name).Direction = xobjParam.Direction
                    Loop
                End If

                Dim xobjSQLDataAdapter As New SqlDataAdapter(xobjSQLCommand)
                Dim xobjDataSet As New DataSet(StoredProcedure.Name)

                ' Output and return values are filled in only once the result sets have been read,
                ' which Fill does, so the parameters are read after it.
                xobjSQLDataAdapter.Fill(xobjDataSet)
                xobjSQLTrx.Commit()
                SQLDisConnect(mobjSQLConnection)

                ' Outputs is built fresh only after a successful fill. A failure earlier leaves
                ' the previous run's Outputs in place.
                mobjSprocOuts = New Objects.SprocOutputs()
                Dim xobjEnum As IEnumerator = xobjSQLCommand.Parameters.GetEnumerator
                While xobjEnum.MoveNext
                    Dim xobjParameter As SqlParameter = xobjEnum.Current
                    ' For example, parameters @Id (Input), @Total (Output) and @RETURN_VALUE
                    ' (ReturnValue) give Outputs with the single key @Total and put the return
                    ' value in Returned. Input parameters are skipped.
                    If xobjParameter.Direction = ParameterDirection.InputOutput Or _
                       xobjParameter.Direction = ParameterDirection.Output Then
                        mobjSprocOuts.Add(xobjParameter.ParameterName, xobjParameter.Value)

                    ElseIf xobjParameter.Direction = ParameterDirection.ReturnValue Then
                        mobjReturned = xobjParameter.Value
                    End If
                End While
                Return xobjDataSet
            Catch ex As Exception
                If Not xobjSQLTrx Is Nothing Then
                    xobjSQLTrx.Rollback()
                End If
                SQLDisConnect(mobjSQLConnection)
                RaiseException(ex)
            End Try
        End Function
#End Region

#Region " MySQL embedded methods "
        ''' <summary>
        ''' MySQL procedure through ODBC in a transaction, with the same output handling as the SQL
        ''' Server routine.
        ''' </summary>
        Private Function MySQL_Open(ByVal StoredProcedure As Objects.MySQLStoredProcedure) As DataSet
            'REM runs embedded MySQL sprocs
            '===============================
            Dim xobjODBCTrx As OdbcTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjODBCConnection = mobjDBConnection

                Dim xobjODBCConnection As OdbcConnection = ODBCConnect(mobjODBCConnection)
                xobjODBCTrx = xobjODBCConnection.BeginTransaction
                Dim xobjODBCCommand As New OdbcCommand(StoredProcedure.Name, xobjODBCConnection, xobjODBCTrx)
                xobjODBCCommand.CommandType = CommandType.StoredProcedure

                Dim xobjParam As Objects.MySQL_SprocParam
                If Not StoredProcedure.Parameters Is Nothing Then
                    StoredProcedure.Parameters.GoTop()
                    Do While Not StoredProcedure.Parameters.EOC
                        xobjParam = StoredProcedure.NextParameter()
                        ' ODBC takes the type from the value, as the OLE DB types do not apply to it.
                        xobjODBCCommand.Parameters.AddWithValue(xobjParam.Name, xobjParam.Value).Size = xobjParam.Size
                        ' The direction is set after the add by looking the parameter up again by
                        ' name.
                        xobjODBCCommand.Parameters(xobjParam.Name).Direction = xobjParam.Direction
                    Loop
                End If
                ' ODBC calls a procedure through its call escape, one marker per parameter in the
                ' order they were added: "{call Name(?,?)}".
                xobjODBCCommand.CommandText = "{call " & StoredProcedure.Name & "(" & Mid(Replace(Space(xobjODBCCommand.Parameters.Count), " ", ",?"), 2) & ")}"

                ' For the call text set above: with two parameters, Space(2) is two blanks,
                ' Replace turns them into ",?,?", and Mid from position 2 drops the leading comma,
                ' giving "{call Name(?,?)}". With no parameters it gives "{call Name()}". ODBC
                ' binds markers by position, so the list order must match the procedure.
                Dim xobjODBCDataAdapter As New OdbcDataAdapter(xobjODBCCommand)
                Dim xobjDataSet As New DataSet(StoredProcedure.Name)

                xobjODBCDataAdapter.Fill(xobjDataSet)
                xobjODBCTrx.Commit()
                ODBCDisConnect(mobjODBCConnection)

                ' Rebuilt only after a successful fill, as in the SQL Server routine.
                mobjSprocOuts = New Objects.SprocOutputs()
                Dim xobjEnum As IEnumerator = xobjODBCCommand.Parameters.GetEnumerator
                While xobjEnum.MoveNext
                    Dim xobjParameter As OdbcParameter = xobjEnum.Current
                    If xobjParameter.Direction = ParameterDirection.InputOutput Or _
                       xobjParameter.Direction = ParameterDirection.Output Then
                        mobjSprocOuts.Add(xobjParameter.ParameterName, xobjParameter.Value)

                    ElseIf xobjParameter.Direction = ParameterDirection.ReturnValue Then
                        mobjReturned = xobjParameter.Value
                    End If
                End While
                Return xobjDataSet
            Catch ex As Exception
                If Not xobjODBCTrx Is Nothing Then
                    xobjODBCTrx.Rollback()
                End If
                ODBCDisConnect(mobjODBCConnection)
                RaiseException(ex)
            End Try
        End Function
#End Region

#Region " FoxPro embedded methods "
        ''' <summary>
        ''' FoxPro procedure through OLE DB in a transaction, run after the SET prelude. Only Input
        ''' parameters are sent; a parameter flagged ReturnValue only marks that the value should be
        ''' read from the result, and Output or InputOutput parameters are dropped. Outputs is not
        ''' touched.
        ''' </summary>
        Private Function FoxPro_Open(ByVal StoredProcedure As Objects.FoxproStoredProcedure) As DataSet
            'REM runs embedded FoxPro sprocs
            '================================
            Dim xobjOLETrx As OleDbTransaction
            ' Set when any parameter is flagged ReturnValue. The value is then read from the
            ' result rows, not from a command parameter.
            Dim xblnHasReturned As Boolean
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjOLEConnection = mobjDBConnection

                Dim xobjOLECommand As OleDbCommand
                Dim xobjOLEConnection As OleDbConnection = OLEConnect(mobjOLEConnection)
                'REM although not absolutely necessary
                '    REM this line MUST be used if inserting fox_pro blanks rather than nothing where no char values
                '    REM have been provided and the mobjDBConnectConfig.AllowNull property = True.
                '   REM Inserting nothing into char fields results in an error : '
                '    REM An INSERT or UPDATE command with BLANK field <fieldname> requires a v
                '    REM alue.'
                '    REM Without setting NULL OFF default value of null is inserted in to the field,
                '    REM which overrides the field default.
                '    REM with 'SET NULL OFF' The field is left 'BLANK' and the field default is used.
                '    REM which must be given when creating the database. Not setting this means that
                '    REM even if you do give the char fields a default of <all blanks> they will be
                '    REM set to the nr 7 character as explained previously ONLY IF .AllowNull is set. otherwise
                '    REM they will be set to default blanks.
                '    REM ====================================================================
                xobjOLETrx = xobjOLEConnection.BeginTransaction
                xobjOLECommand = New OleDbCommand("SET NULL OFF" & vbCrLf & "SET DELETED ON", xobjOLEConnection, xobjOLETrx)
                xobjOLECommand.ExecuteNonQuery()

                xobjOLECommand = New OleDbCommand(StoredProcedure.Name, xobjOLEConnection, xobjOLETrx)
                xobjOLECommand.CommandType = CommandType.StoredProcedure

                If Not StoredProcedure.Parameters Is Nothing Then
                    StoredProcedure.Parameters.GoTop()
                    Do While Not StoredProcedure.Parameters.EOC
                        Dim xobjParam As Objects.FoxPro_SprocParam = StoredProcedure.NextParameter()
                        If xobjParam.Direction = ParameterDirection.Input Then
                            ' OLE DB binds procedure parameters by position, so Input parameters
                            ' must appear in the list in the procedure's declared order.
                            xobjOLECommand.Parameters.Add(xobjParam.Name, xobjParam.FoxProType, xobjParam.Size).Value = xobjParam.Value
                            xobjOLECommand.Parameters(xobjParam.Name).Direction = xobjParam.Direction
                        ElseIf xobjParam.Direction = ParameterDirection.ReturnValue Then
                            xblnHasReturned = True
                        End If
                    Loop
                End If

                Dim xobjOLEDataAdapter As New OleDbDataAdapter(xobjOLECommand)
                Dim xobjDataSet As New DataSet(StoredProcedure.Name)

                xobjOLEDataAdapter.Fill(xobjDataSet)
                xobjOLETrx.Commit()
                OLEDisConnect(mobjOLEConnection)

                ' When no parameter is flagged, Returned keeps its previous value.
                If xblnHasReturned Then
                    ' The value comes from the column named return_value in the first row of the
                    ' first table. A flagged procedure must therefore return at least one row with
                    ' that column, or the lookup throws into the Catch.
                    Dim xobjReturnValue As Object = xobjDataSet.Tables(0).Rows(0).Item("return_value")
                    ' A DBNull in that column passes this check and is stored.
                    If Not xobjReturnValue Is Nothing Then
                        mobjReturned = xobjReturnValue
                    End If
                End If

                Return xobjDataSet
            Catch ex As Exception
                If Not xobjOLETrx Is Nothing Then
                    xobjOLETrx.Rollback()
                End If

                OLEDisConnect(mobjOLEConnection)
                RaiseException(ex)
            End Try
        End Function
#End Region

#Region " Access embedded methods "
        ''' <summary>
        ''' Access query run as a procedure through OLE DB in a transaction, with the same
        ''' Input-only parameter rule as FoxPro. The return value comes from the first column of the
        ''' first row, and Returned is cleared when no parameter is flagged.
        ''' </summary>
        Private Function Access_Open(ByVal StoredProcedure As Objects.AccessStoredProcedure) As DataSet
            'REM runs embedded Access sprocs
            '================================
            Dim xobjOLETrx As OleDbTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjOLEConnection = mobjDBConnection

                Dim xblnHasReturned As Boolean
                Dim xobjOLEConnection As OleDbConnection = OLEConnect(mobjOLEConnection)
                xobjOLETrx = xobjOLEConnection.BeginTransaction
                Dim xobjOLECommand As New OleDbCommand(StoredProcedure.Name, xobjOLEConnection, xobjOLETrx)
                xobjOLECommand.CommandType = CommandType.StoredProcedure
                xblnHasReturned = False
                If Not StoredProcedure.Parameters Is Nothing Then
                    StoredProcedure.Parameters.GoTop()
                    Do While Not StoredProcedure.Parameters.EOC
                        Dim xobjParam As Objects.Access_SprocParam = StoredProcedure.NextParameter()
                        If xobjParam.Direction = ParameterDirection.Input Then
                            ' OLE DB binds by position, so Input parameters must follow the
                            ' query's parameter order.
                            xobjOLECommand.Parameters.Add(xobjParam.Name, xobjParam.AccessType, xobjParam.Size).Value = xobjParam.Value
                            xobjOLECommand.Parameters(xobjParam.Name).Direction = xobjParam.Direction
                        ElseIf xobjParam.Direction = ParameterDirection.ReturnValue Then
                            xblnHasReturned = True
                        End If
                    Loop
                End If

                Dim xobjOLEDataAdapter As New OleDbDataAdapter(xobjOLECommand)
                Dim xobjDataSet As New DataSet(StoredProcedure.Name)

                xobjOLEDataAdapter.Fill(xobjDataSet)
                xobjOLETrx.Commit()
                OLEDisConnect(mobjOLEConnection)

                If xblnHasReturned Then
                    ' Item(0) takes the first column whatever its name. For example, a query
                    ' returning the columns Total and Count gives the Total of the first row.
                    Dim xobjReturnValue As Object = xobjDataSet.Tables(0).Rows(0).Item(0)
                    If Not xobjReturnValue Is Nothing Then
                        mobjReturned = xobjReturnValue
                    Else
                        mobjReturned = Nothing
                    End If
                Else
                    ' Cleared so that Returned does not carry a value over from an earlier run.
                    mobjReturned = Nothing
                End If

                Return xobjDataSet
            Catch ex As Exception
                If Not xobjOLETrx Is Nothing Then
                    xobjOLETrx.Rollback()
                End If

                OLEDisConnect(mobjOLEConnection)
                RaiseException(ex)
            End Try
        End Function
#End Region

#Region " ORACLE embedded methods "
        ''' <summary>
        ''' Oracle procedure routine. Unlike the other procedure routines, it reads the outputs
        ''' before the commit, while the connection is still open.
        ''' </summary>
        Private Function ORACLE_Open(ByVal StoredProcedure As Objects.OracleStoredProcedure) As DataSet
            'REM runs embedded ORACLE sprocs
            '===============================
            Dim xobjORACLETrx As OracleTransaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjORACLEConnection = mobjDBConnection

                Dim xobjORACLEConnection As OracleConnection = ORACLEConnect(mobjORACLEConnection)
                xobjORACLETrx = xobjORACLEConnection.BeginTransaction

                Dim xobjORACLECommand As New OracleCommand(StoredProcedure.Name, xobjORACLEConnection, xobjORACLETrx)
                xobjORACLECommand.CommandType = CommandType.StoredProcedure

                Dim xobjParam As Objects.ORACLE_SprocParam
                If Not StoredProcedure.Parameters Is Nothing Then
                    StoredProcedure.Parameters.GoTop()
                    Do While Not StoredProcedure.Parameters.EOC
                        xobjParam = StoredProcedure.NextParameter()
                        ' OracleType and size come from the parameter object, and the direction is
                        ' then set by looking the parameter up by name.
                        xobjORACLECommand.Parameters.Add(xobjParam.Name, xobjParam.OracleType, xobjParam.Size).Value = xobjParam.Value
                        xobjORACLECommand.Parameters(xobjParam.Name).Direction = xobjParam.Direction
                    Loop
                End If

                Dim xobjORACLEDataAdapter As New OracleDataAdapter(xobjORACLECommand)
                Dim xobjDataSet As New DataSet(StoredProcedure.Name)

                ' Fill turns the result sets, including cursor output parameters, into tables of
                ' the DataSet.
                xobjORACLEDataAdapter.Fill(xobjDataSet)

                mobjSprocOuts = New Objects.SprocOutputs()
                Dim xobjEnum As IEnumerator = xobjORACLECommand.Parameters.GetEnumerator
                While xobjEnum.MoveNext
                    Dim xobjParameter As OracleParameter = xobjEnum.Current
                    If xobjParameter.Direction = ParameterDirection.InputOutput Or _
                       xobjParameter.Direction = ParameterDirection.Output Then

                        ' Cursor outputs are left out of Outputs because their rows come back as
                        ' tables of the DataSet.
                        If Not xobjParameter.OracleType = OracleType.Cursor Then
                            mobjSprocOuts.Add(xobjParameter.ParameterName, xobjParameter.Value)
                        End If

                    ElseIf xobjParameter.Direction = ParameterDirection.ReturnValue Then
                        mobjReturned = xobjParameter.Value
                    End If
                End While
                xobjORACLETrx.Commit()
                ORACLEDisConnect(mobjORACLEConnection)

                Return xobjDataSet
            Catch ex As Exception
                If Not xobjORACLETrx Is Nothing Then
                    xobjORACLETrx.Rollback()
                End If

                ORACLEDisConnect(mobjORACLEConnection)
                RaiseException(ex)
            End Try
        End Function
#End Region

#Region " DB2 embedded methods "
        ''' <summary>
        ''' DB2 procedure routine, with the same flow as the SQL Server routine.
        ''' </summary>
        Private Function DB2_Open(ByVal StoredProcedure As Objects.DB2StoredProcedure) As DataSet
            'REM runs embedded DB2 sprocs
            '===============================
            Dim xobjDB2Trx As DB2Transaction
            Try
                mobjDBConnection = New Connection(mobjDBConnectConfig, mobjConnections)
                mobjDB2Connection = mobjDBConnection

                Dim xobjDB2Connection As DB2Connection = DB2Connect(mobjDB2Connection)
                xobjDB2Trx = xobjDB2Connection.BeginTransaction

                Dim xobjDB2Command As New DB2Command(StoredProcedure.Name, xobjDB2Connection, xobjDB2Trx)
                xobjDB2Command.CommandType = CommandType.StoredProcedure

                Dim xobjParam As Objects.DB2_SprocParam
                If Not StoredProcedure.Parameters Is Nothing Then
                    StoredProcedure.Parameters.GoTop()
                    Do While Not StoredProcedure.Parameters.EOC
                        xobjParam = StoredProcedure.NextParameter()
                        xobjDB2Command.Parameters.Add(xobjParam.Name, xobjParam.DB2Type, xobjParam.Size).Value = xobjParam.Value
                        xobjDB2Command.Parameters(xobjParam.Name).Direction = xobjParam.Direction
                    Loop
                End If

                Dim xobjDB2DataAdapter As New DB2DataAdapter(xobjDB2Command)
                Dim xobjDataSet As New DataSet(StoredProcedure.Name)

                xobjDB2DataAdapter.Fill(xobjDataSet)
                xobjDB2Trx.Commit()
                DB2DisConnect(mobjDB2Connection)

                ' Rebuilt only after a successful fill and commit.
                mobjSprocOuts = New Objects.SprocOutputs()
                Dim xobjEnum As IEnumerator = xobjDB2Command.Parameters.GetEnumerator
                While xobjEnum.MoveNext
                    Dim xobjParameter As DB2Parameter = xobjEnum.Current
                    If xobjParameter.Direction = ParameterDirection.InputOutput Or _
                       xobjParameter.Direction = ParameterDirection.Output Then
                        mobjSprocOuts.Add(xobjParameter.ParameterName, xobjParameter.Value)

                    ElseIf xobjParameter.Direction = ParameterDirection.ReturnValue Then
                        mobjReturned = xobjParameter.Value
                    End If
                End While
                Return xobjDataSet
            Catch ex As Exception
                If Not xobjDB2Trx Is Nothing Then
                    xobjDB2Trx.Rollback()
                End If

                DB2DisConnect(mobjDB2Connection)
                RaiseException(ex)
            End Try
        End Function
#End Region

#Region " Connect/Disconnect Functions "
        ''' <summary>
        ''' Thin wrappers that ask the provider-typed Connection for its provider connection. Every
        ''' routine above goes through them, and BeginTransaction on the result needs that
        ''' connection to be open.
        ''' </summary>
        Private Function SQLConnect(ByVal Connection As SQLSVRCONN) As SqlConnection
            Return Connection.Connect()
        End Function
        Private Function OLEConnect(ByVal Connection As OLEDBCONN) As OleDbConnection
            Return Connection.Connect()
        End Function
        Private Function ORACLEConnect(ByVal Connection As ORACLECONN) As OracleConnection
            Return Connection.Connect
        End Function
        Private Function DB2Connect(ByVal Connection As DB2CONN) As DB2Connection
            Return Connection.Connect()
        End Function
        Private Function ODBCConnect(ByVal Connection As ODBCCONN) As OdbcConnection
            Return Connection.Connect
        End Function

        ''' <summary>
        ''' Disconnect wrappers. No caller in this class uses their Boolean result.
        ''' </summary>
        Private Function SQLDisConnect(ByVal Connection As SQLSVRCONN) As Boolean
            Return Connection.Disconnect()
        End Function
        Private Function OLEDisConnect(ByVal Connection As OLEDBCONN) As Boolean
            Return Connection.Disconnect()
        End Function
        Private Function ORACLEDisConnect(ByVal Connection As ORACLECONN) As Boolean
            Return Connection.Disconnect
        End Function
        Private Function DB2DisConnect(ByVal Connection As DB2CONN) As Boolean
            Return Connection.Disconnect
        End Function
        Private Function ODBCDisConnect(ByVal Connection As ODBCCONN) As Boolean
            Return Connection.Disconnect()
        End Function
#End Region
#End Region
#End Region

#Region " Event Handlers "
        ''' <summary>
        ''' Print from whichever provider field holds the current Connection is re-raised as this
        ''' class's Print event, so callers only need to subscribe to the Server.
        ''' </summary>
        Private Sub mobjDB2Connection_Print(ByVal Message As PrintMessage) Handles mobjDB2Connection.Print
            RaiseEvent Print(Message)
        End Sub
        Private Sub mobjODBCConnection_Print(ByVal Message As PrintMessage) Handles mobjODBCConnection.Print
            RaiseEvent Print(Message)
        End Sub
        Private Sub mobjOLEConnection_Print(ByVal Message As PrintMessage) Handles mobjOLEConnection.Print
            RaiseEvent Print(Message)
        End Sub
        Private Sub mobjORACLEConnection_Print(ByVal Message As PrintMessage) Handles mobjORACLEConnection.Print
            RaiseEvent Print(Message)
        End Sub
        Private Sub mobjSQLConnection_Print(ByVal Message As PrintMessage) Handles mobjSQLConnection.Print
            RaiseEvent Print(Message)
        End Sub

        ''' <summary>
        ''' The generic connection's exception and message events go to the matching inherited Raise
        ''' methods with their arguments unchanged.
        ''' </summary>
        Private Sub mobjDBConnection_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As Syztem.ExceptionType) Handles mobjDBConnection.ExceptionMessage
            RaiseException(Message, ExceptionType)
        End Sub
        Private Sub mobjDBConnection_Message(ByVal What As String) Handles mobjDBConnection.Message
            RaiseMessage(What)
        End Sub
        Private Sub mobjDBConnection_Exception(ByVal Ex As Exception) Handles mobjDBConnection.Exception
            RaiseException(Ex)
        End Sub
        Private Sub mobjDBConnection_ExceptionMessages(ByVal ErrorMessages As StringCollection) Handles mobjDBConnection.ExceptionMessages
            RaiseException(ErrorMessages)
        End Sub
        ''' <summary>
        ''' The page argument goes to the single-string RaiseException overload.
        ''' </summary>
        Private Sub mobjDBConnection_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjDBConnection.ExceptionPage
            RaiseException(ErrorPageURL)
        End Sub
        ''' <summary>
        ''' The object to reflect is passed on together with the exception.
        ''' </summary>
        Private Sub mobjDBConnection_ExceptionReflection(ByVal Ex As Exception, ByVal BustedObjectToReflect As Object) Handles mobjDBConnection.ExceptionReflection
            RaiseException(Ex, BustedObjectToReflect)
        End Sub
        Private Sub mobjDBConnection_Message2(ByVal What As String, ByVal What2 As String) Handles mobjDBConnection.Message2
            RaiseMessage(What, What2)
        End Sub
        Private Sub mobjDBConnection_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjDBConnection.Message3
            RaiseMessage(What, What2, What3)
        End Sub
#End Region

    End Class
End Namespace
