' Declares a store of string values keyed by section and element names, with members to add, read,
' write and delete entries, list sections and elements, export a section as a string array or a
' Cortex, save to disk and reset.
Imports ValreRa.NetzFrame.Data.Memory.Cortex

Namespace ValreRa.NetzFrame.Data.HardDrive

    Public Interface Extended
        Function SectionCortex(ByVal Section As String, ByVal SortType As SortType) As Data.Memory.Cortex
        Function SectionArray(ByVal Section As String, ByVal Sort As Boolean) As String()
        Sub Add(ByVal Section As String, ByVal Element As String, ByVal Value As String)
        ReadOnly Property SectionList() As String()
        Default ReadOnly Property ElementList(ByVal Section As String) As String()
        Sub Delete(ByVal Section As String)
        Sub Delete(ByVal Section As String, ByVal Element As String)
        Property StrFile(ByVal Section As String, ByVal Element As String) As String

        Sub WriteToDisk()
        ''' <summary>
        ''' Overload that takes an explicit save location.
        ''' </summary>
        Sub WriteToDisk(ByVal Location As String)

        Sub Reset()

    End Interface

End Namespace
