''' <summary>
''' Kinds of media, with zero standing for no media type.
''' </summary>
Public Enum MediaType
    [Null] = 0
    Audio = 1
    Video = 2
End Enum
