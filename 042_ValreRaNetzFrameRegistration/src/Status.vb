<Serializable()> Public Enum Status
    Null
    Trial
    Registered
    Expired
    RegFileCorrupt
End Enum
