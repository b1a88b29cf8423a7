<Serializable()> Public Enum Status
    Null
    Trial
    Registered
    Expired
    RegFileCorrupt
    ' The names that the server and the desks give to these states, and the states that only
    ' they name.
    Unknown = Null
    TrialExpired = Expired
    TrialHasExpired = Expired
    RegistrtionFileCorrupted = RegFileCorrupt
    Invalid
    Unregistered
    SystemError
End Enum
