<Serializable()> Public Enum TestInterval
    Null
    Second
    TenSeconds
    OneMinute
    ' The names that the service gives: no test interval (the hourly check), and the test run
    ' in which every minute counts as one hour of the trial.
    None = Null
    Default60Minutes = OneMinute
End Enum
