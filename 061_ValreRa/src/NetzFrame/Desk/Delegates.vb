' Declares two enumerations and a structure holding message texts alongside horizontal alignments,
' without any logic.
Namespace ValreRa.NetzFrame.Desk

    'Messages
    Public Enum Mode As Integer
        Author
        Client
    End Enum

    Public Enum ErrorMessage As Integer
        [Null]
        Reset
    End Enum

    ''' <summary>
    ''' The two arrays are independent fields, and nothing here ties their lengths together.
    ''' </summary>
    Friend Structure MessageInfo
        Public Texts As String()
        Public Alingnments As System.Windows.Forms.HorizontalAlignment()
    End Structure

End Namespace
