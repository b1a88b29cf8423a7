<Serializable()> Public Enum TestInterval
    Null
    Second
    TenSeconds
    OneMinute
End Enum
