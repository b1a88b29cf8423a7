''' <summary>
''' Serialized values carry these numbers, so keep existing values unchanged when adding
''' members.
''' </summary>
<Serializable()> _
Public Enum DataProviderType
    None = 0
    SQLTDS = 1 'For SQL Server .Net Framework Data Provider
    OLEDBS = 2
    ORACLEDPS = 3
    DB2DPS = 4
    ' The names that the other parts give to these providers. The providers that reach their
    ' database through OLE DB or ODBC share the OLE DB value, whose path picks the product.
    SQL = SQLTDS
    SqlServer = SQLTDS
    OleDb = OLEDBS
    Odbc = OLEDBS
    MySql = OLEDBS
    Oracle = ORACLEDPS
    OracleClient = ORACLEDPS
    DB2 = DB2DPS
    Db2Client = DB2DPS
End Enum

<Serializable()> _
Public Enum DatabaseProductType
    ''' <summary>
    ''' None = 0 is what any unassigned field of this type holds.
    ''' </summary>
    None = 0
    MSSQLServer7 = 1
    MSSQLServer2000 = 2
    MSSQLServer2005 = 3
    MSSQLSServerMSDE = 4
    Mysql = 5
    ORACLE8 = 6
    ORACLE9 = 7
    ORACLE10 = 8
    DB2v8 = 9
    MSAccess = 10
    MSFoxpro = 11
    ' The names that the other parts give to these products, and the products that only they name.
    MicrosoftSqlServer = MSSQLServer2005
    Microsoft_SQLServer = MSSQLServer2005
    SQLServer = MSSQLServer2005
    Mssql = MSSQLServer2005
    SQLServer2000 = MSSQLServer2000
    SQL2000 = MSSQLServer2000
    SQLServer2005 = MSSQLServer2005
    SQL2005 = MSSQLServer2005
    SQLDesktop = MSSQLSServerMSDE
    Oracle = ORACLE10
    Oracle8i = ORACLE8
    Oracle8_0_4_5 = ORACLE8
    Oracle9i = ORACLE9
    Db2 = DB2v8
    IBM_DB2 = DB2v8
    Access = MSAccess
    Microsoft_Access = MSAccess
    FoxPro = MSFoxpro
    Fox_Pro = MSFoxpro
    NotSet = None
    SQLServer2008 = 12
    SQL2008 = SQLServer2008
    SQL97 = 13
    Oracle7_3_4_5 = 14
    Oracle_ODBC_Driver = 15
    Oracle_OLE_DB_Provider = 16
    DB2ISeries = 17
    DB2PC = 18
    Access2003 = 19
    Excel = 20
    OleDB = 21
    Informix = 22
    Interbase = 23
    Paradox = 24
    PostgreSQL = 25
    Sybase = 26
    Default_01 = 27
    Default_02 = 28
    Default_03 = 29
    [Error] = 30
End Enum
