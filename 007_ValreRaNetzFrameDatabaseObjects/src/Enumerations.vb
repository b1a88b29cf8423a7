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
    MySQL = 5
    ORACLE8 = 6
    ORACLE9 = 7
    ORACLE10 = 8
    DB2v8 = 9
    MSAccess = 10
    MSFoxpro = 11
End Enum
