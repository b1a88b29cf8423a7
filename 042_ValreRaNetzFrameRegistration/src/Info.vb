''' <summary>
''' Serializable value type that pairs a Status with a Short count of remaining trial days.
''' </summary>
<Serializable()> Public Structure Info
    Public Status As Status
    Public TrialDaysLeft As Short

End Structure
