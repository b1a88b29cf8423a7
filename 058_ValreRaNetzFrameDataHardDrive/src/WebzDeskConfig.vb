' Declares a configuration record that is opened from a file with a FileOpenMode, holds Type,
' DomainHost, Name and Interface values, and is saved through WriteToDisk.
Namespace ValreRa.NetzFrame.Data.HardDrive


    Public Interface WebzDeskConfig

        Property FileOrPathFileName() As String

        Sub Open(ByVal aFileOpenMode As FileOpenMode)

        Property Type() As String
        Property DomainHost() As String
        Property Name() As String

        ''' <summary>
        ''' The brackets let the reserved word Interface serve as a property name.
        ''' </summary>
        Property [Interface]() As Integer

        Function WriteToDisk() As Boolean
        Function WriteToDisk(ByVal PathFileName As String) As Boolean

        Function DataNotBlank() As Boolean

    End Interface

End Namespace
