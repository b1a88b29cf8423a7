' Declares one connection contract per data provider (SQL Server, Oracle, DB2, ODBC, OLE DB) with
' the same members, differing only in the connection type that Connect returns, plus a one-method
' contract for running DDL statements. Callers can swap providers by changing the interface they
' hold, while the Print event reports PrintMessage objects the same way for each provider.
Imports System.Data.OracleClient
Imports ValreRa.NetzFrame.Data.base.Objects
Imports IBM.Data.DB2

Namespace ValreRa.NetzFrame.Data.base

    ''' <summary>
    ''' Connect hands back a live SqlClient connection, and Disconnect reports its outcome as a
    ''' Boolean rather than throwing.
    ''' </summary>
    Public Interface SQLSVRCONN
        Event Print(ByVal Message As PrintMessage)
        Function Connect() As SqlClient.SqlConnection
        Function Disconnect() As Boolean
        Property Hold() As Boolean
        ReadOnly Property AppName() As String
    End Interface

    Public Interface ORACLECONN
        Event Print(ByVal Message As PrintMessage)
        Function Connect() As OracleConnection
        Function Disconnect() As Boolean
        Property Hold() As Boolean
        ReadOnly Property AppName() As String
    End Interface

    Public Interface DB2CONN
        Event Print(ByVal Message As PrintMessage)
        Function Connect() As DB2Connection
        Function Disconnect() As Boolean
        Property Hold() As Boolean
        ReadOnly Property AppName() As String
    End Interface

    Public Interface ODBCCONN
        Event Print(ByVal Message As PrintMessage)
        Function Connect() As Odbc.OdbcConnection
        Function Disconnect() As Boolean
        Property Hold() As Boolean
        ReadOnly Property AppName() As String
    End Interface

    Public Interface OLEDBCONN
        Event Print(ByVal Message As PrintMessage)
        Function Connect() As OleDb.OleDbConnection
        Function Disconnect() As Boolean
        Property Hold() As Boolean
        ReadOnly Property AppName() As String
    End Interface

    ''' <summary>
    ''' The statement goes in as a raw string and Execute returns nothing.
    ''' </summary>
    Public Interface FoxPro_DDL_Server
        Sub Execute(ByVal DDLStatement As String)
    End Interface

End Namespace
