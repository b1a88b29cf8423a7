Namespace ValreRa.NetzFrame.Data.HardDrive

    ''' <summary>
    ''' Values are set explicitly, so reordering members does not change their numbers.
    ''' </summary>
    Public Enum FileOpenMode
        'Open Specified File
        Open = 0
        'Open or Create Specified file if ther not already is one
        OpenOrCreateAndOpen = 1
        'The modes that callers name: OpenOrCreate, Append and OpenRandomAccess make a missing
        'file as OpenOrCreateAndOpen does; the others open an existing file.
        Read = 2
        Append = 3
        ReadWrite = 4
        OpenOrCreate = 5
        OpenRandomAccess = 6
        Null = 7
        OpenExisting = 8
    End Enum

End Namespace
