Namespace ValreRa.NetzFrame.Data.HardDrive

    ''' <summary>
    ''' Values are set explicitly, so reordering members does not change their numbers.
    ''' </summary>
    Public Enum FileOpenMode
        'Open Specified File
        Open = 0
        'Open or Create Specified file if ther not already is one
        OpenOrCreateAndOpen = 1
    End Enum

End Namespace
