''' <summary>
''' Holds the settings Configure stores and ShowMedia copies into a MediaFile.
''' </summary>
Public Structure MediaInfo
    Public FileName As String
    Public RemoteDomainHost As String
    Public ShowBackgroundInfo As Boolean
End Structure
