Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports ValreRa.NetzFrame.Data.base
Imports ValreRa.NetzFrame.Data.base.Objects
Imports ValreRa.NetzFrame.Data.HardDrive

''' <summary>
''' Database work on the MariaDB that .ci/run starts on loopback (database and user "valrera"), reached
''' through ODBC (odbc-mariadb) with the templates of ValreRa.NetzFrame.Data.base.ini.
''' </summary>
Public Class DatabaseTests

    ''' <summary>
    ''' xUnit builds a new instance of the test class for each Fact, so this list starts empty in
    ''' every test. The handlers that NewServer adds fill it in the order the server raises things,
    ''' and the assertions compare that exact order and text.
    ''' </summary>
    Private ReadOnly mcolErrors As New List(Of String)

    ''' <summary>
    ''' Writes a connection settings file as the desks do, then reads it back as the service does.
    ''' </summary>
    Private Shared Function Settings(ByVal Enabled As Boolean, ByVal Password As String) As DBConnectConfig
        ' The writer and the reader both use this one temp path, so each call overwrites what the
        ' call before it wrote. The returned config carries only the latest Enabled and Password.
        Dim lstrPath As String = Path.Combine(Path.GetTempPath(), "valrera-test.wwd.ini")
        Dim lobjFile As IDbConnectConfig = New DbConnectInitZFile(lstrPath)
        lobjFile.Open(FileOpenMode.OpenOrCreateAndOpen)
        lobjFile.Server = "127.0.0.1"
        lobjFile.Database = "valrera"
        lobjFile.UserName = "valrera"
        lobjFile.Password(True) = Password
        lobjFile.Enabled = Enabled
        ' This description is also a key in the ODBC_Connection_Strings section of the templates.
        ' The last case of the failure test deletes "MySQL Server" there to get "No connection
        ' string."
        lobjFile.DatabaseProductDescription = "MySQL Server"
        ' The file has to be on disk before the second object opens it with FileOpenMode.Read;
        ' otherwise the reader would see values left by an earlier call.
        lobjFile.WriteToDisk()
        Dim lobjConfig As DBConnectConfig = New DbConnectInitZFile(lstrPath)
        lobjConfig.Open(FileOpenMode.Read)
        lobjConfig.DeCryptPasswordInMemory()
        Return lobjConfig
    End Function

    ''' <summary>The connection-string templates that ship beside the program.</summary>
    Private Shared Function Templates() As InitZFile
        ' The template file is read from the folder the test assembly runs from, where the build
        ' puts it beside the binaries.
        Dim lobjConnections As New InitZFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ValreRa.NetzFrame.Data.base.ini"), False)
        lobjConnections.Open()
        Return lobjConnections
    End Function

    Private Function NewServer(ByVal Config As DBConnectConfig, Optional ByVal WithoutTemplate As String = Nothing) As Server
        Dim lobjConnections As InitZFile = Templates()
        ' The key is removed before the Server is built, so the server starts with no template for
        ' that product.
        If WithoutTemplate IsNot Nothing Then lobjConnections.Delete("ODBC_Connection_Strings", WithoutTemplate)
        Dim lobjServer As New Server(Config, lobjConnections)
        ' All three error channels feed mcolErrors, each in the form the assertions expect.
        ' Exceptions give only their message, ExceptionMessage entries begin with their kind (for
        ' example "AlertOnly: ..."), and warnings begin with "Warning: ".
        AddHandler lobjServer.Exception, Sub(ex) mcolErrors.Add(ex.Message)
        AddHandler lobjServer.ExceptionMessage, Sub(m, t) mcolErrors.Add(t.ToString & ": " & m)
        AddHandler lobjServer.Warning, Sub(m) mcolErrors.Add("Warning: " & m)
        Return lobjServer
    End Function

    <Fact> Public Sub RunsQueriesAndAProcedureThroughOdbc()
        Dim lobjServer As Server = NewServer(Settings(True, "valrera"))
        Assert.True(lobjServer.CanConnect)
        ' CREATE OR REPLACE drops the rows and the counter of an earlier run, so the counts of
        ' three rows below hold on every run.
        lobjServer.Execute("CREATE OR REPLACE TABLE Item (Id INT AUTO_INCREMENT PRIMARY KEY, Name VARCHAR(20))")
        ' Only the step of one from this generated Id to the next one is asserted; its start value
        ' is never checked.
        Dim lintFirst As Integer = lobjServer.ExecuteForIdentity("INSERT INTO Item (Name) VALUES ('bolt')")
        Assert.Equal(lintFirst + 1, lobjServer.ExecuteForIdentity("INSERT INTO Item (Name) VALUES ('nut')"))
        lobjServer.Execute("INSERT INTO Item (Name) VALUES ('nut')")
        ' The inserts give bolt, nut and nut, so UPPER changes three rows. The grouped query then
        ' gives BOLT with 1 before NUT with 2.
        Assert.Equal(3, lobjServer.ExecuteForRowsAffected("UPDATE Item SET Name = UPPER(Name)"))
        Dim lobjRows As DataTable = lobjServer.ExecuteForDataTable("SELECT Name, COUNT(*) AS N FROM Item GROUP BY Name ORDER BY Name")
        Assert.Equal("BOLT", lobjRows.Rows(0)("Name"))
        Assert.Equal(2L, CLng(lobjRows.Rows(1)("N")))
        Assert.Equal(3L, CLng(lobjServer.ExecuteForScalarValue("SELECT COUNT(*) FROM Item")))
        ' Two statements in one command text give two result tables in the DataSet.
        Assert.Equal(2, lobjServer.ExecuteForDataSet("SELECT Name FROM Item; SELECT COUNT(*) FROM Item;").Tables.Count)

        lobjServer.Execute("CREATE OR REPLACE PROCEDURE ItemsNamed(IN pName VARCHAR(20), IN pFrom INT, IN pTo INT) SELECT Id, Name FROM Item WHERE Name = pName AND Id BETWEEN pFrom AND pTo ORDER BY Id")
        Dim lobjProcedure As MySQLStoredProcedure = New StoredProcedure("ItemsNamed")
        lobjProcedure.Parameters.Add("pName", "NUT", OleDbType.VarChar, 20, ParameterDirection.Input)
        ' With Ids first, first+1 and first+2, the range first+2 to first+9 keeps only the last
        ' NUT. For example, first=1 gives 1 bolt, 2 nut, 3 nut, and the range 3..9 returns only Id
        ' 3.
        lobjProcedure.Parameters.Add("pFrom", lintFirst + 2, OleDbType.Integer, 4, ParameterDirection.Input)
        lobjProcedure.Parameters.Add("pTo", lintFirst + 9, OleDbType.Integer, 4, ParameterDirection.Input)
        ' The cast turns the variable back into the StoredProcedure type it was created as, before
        ' it is passed to ExecuteForDataTable.
        lobjRows = lobjServer.ExecuteForDataTable(CType(lobjProcedure, StoredProcedure))
        Assert.Equal(1, lobjRows.Rows.Count)
        Assert.Equal(lintFirst + 2, CInt(lobjRows.Rows(0)("Id")))
        ' The connection tells that it closed.
        Dim lobjConnection As ODBCCONN = New Connection(Settings(True, "valrera"), Templates())
        ' The connection is built from the config and the templates alone, with no Server and none
        ' of its handlers, so Connect and Disconnect are checked on their own.
        Assert.Equal(ConnectionState.Open, lobjConnection.Connect().State)
        Assert.True(lobjConnection.Disconnect())
        ' Only the server's handlers write to mcolErrors, so an empty list means that none of the
        ' queries or the procedure raised anything.
        Assert.Empty(mcolErrors)
    End Sub

    <Fact> Public Sub DisabledOrWrongConnectionGivesTheErrorsTheCodeRaises()
        ' A disabled config still gives a Server. CanConnect is False, and ExecuteForDataTable
        ' returns Nothing instead of throwing.
        Dim lobjServer As Server = NewServer(Settings(False, "valrera"))
        Assert.False(lobjServer.CanConnect)
        Assert.Null(lobjServer.ExecuteForDataTable("SELECT 1"))
        ' The array must match exactly: the warning first, then "Connection disabled.", and
        ' nothing else, across the CanConnect check and the one query.
        Assert.Equal(New String() {"Warning: DBConnectConfig not enabled.", "Connection disabled."}, mcolErrors.ToArray)

        mcolErrors.Clear()
        lobjServer = NewServer(Settings(True, "wrong"))
        Assert.False(lobjServer.CanConnect)
        ' The wrong password makes the login fail. SQLSTATE 28000 is the ODBC code for an invalid
        ' authorization, and it arrives through ExceptionMessage with the AlertOnly kind.
        Assert.StartsWith("AlertOnly: ERROR [28000]", mcolErrors(0))

        mcolErrors.Clear()
        ' The config is enabled and the password is right, but the template for its product has
        ' been deleted, so the server has no connection string to connect with.
        lobjServer = NewServer(Settings(True, "valrera"), "MySQL Server")
        Assert.False(lobjServer.CanConnect)
        Assert.Equal("No connection string.", mcolErrors(0))
    End Sub

End Class
