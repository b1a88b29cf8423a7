Imports System.IO
Imports HardDrive = ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.AlbeMex.Connections

Public Module Folders
    ''' <summary>A new empty folder under the temporary folder, with a closing separator.</summary>
    Public Function NewFolder() As String
        Dim lstrFolder As String = Path.Combine(Path.GetTempPath(), "ValreRa.Tests." & Guid.NewGuid.ToString("N")) & "/"
        Directory.CreateDirectory(lstrFolder)
        Return lstrFolder
    End Function
End Module

Public Class SettingsFileTests

    <Fact> Public Sub DocWritesItsValuesAndReadsThemBack()
        Dim lstrPath As String = NewFolder() & "report.doc"
        Dim d As New HardDrive.Doc(lstrPath)
        d.Str("Page", "Title") = "Q3 = final"
        d.Int("Page", "Count") = 3
        d.Bool("Page", "Draft") = True
        d.Str("Page", "Key", True) = "secret"
        Assert.True(d.Changed)
        d.WriteToDisk()
        Assert.False(d.Changed)
        Assert.DoesNotContain("secret", File.ReadAllText(lstrPath))

        Dim again As New HardDrive.Doc(lstrPath)
        Assert.Equal("Q3 = final", again.Str("page", "TITLE"))
        Assert.Equal(3, again.Int("Page", "Count"))
        Assert.True(again.Bool("Page", "Draft"))
        Assert.Equal("secret", again.Str("Page", "Key", True))
        Assert.Equal(7, again.Int("Page", "Missing", 7))
        Assert.Equal("none", again.Str("Gone", "Missing", "none"))
        Assert.False(again.Changed)
    End Sub

    <Fact> Public Sub ExtendedListsDeletesAndWritesElementsThroughToTheFile()
        Dim lstrFolder As String = NewFolder()
        Dim s As New HardDrive.State(lstrFolder)
        Dim e As HardDrive.Extended = s
        e.Add("Recent", "b.txt", "")
        e.Add("Recent", "a.txt", "")
        e.StrFile("Window", "Top") = "10"
        Dim lstrFile As String = lstrFolder & "ValreRa.NetzFrame.Data.HardDrive.State.ini"
        Assert.Equal(New String() {"[Window]", "Top=10"}, File.ReadAllLines(lstrFile))
        Assert.Equal("10", e.StrFile("window", "top"))
        Assert.Equal(New String() {"Recent", "Window"}, e.SectionList)
        Assert.Equal(New String() {"b.txt", "a.txt"}, e("Recent"))
        Assert.Equal(New String() {"a.txt", "b.txt"}, e.SectionArray("Recent", True))
        e.Delete("Recent", "b.txt")
        Assert.Equal(New String() {"a.txt"}, e("Recent"))
        e.Delete("Recent")
        Assert.Empty(e("Recent"))
        Directory.CreateDirectory(lstrFolder & "copy")
        e.WriteToDisk(lstrFolder & "copy/")
        Assert.Equal(New String() {"[Window]", "Top=10"}, File.ReadAllLines(lstrFolder & "copy/ValreRa.NetzFrame.Data.HardDrive.State.ini"))
    End Sub

    <Fact> Public Sub OpenMakesAMissingFileOnlyInTheCreateModes()
        Dim lstrPath As String = NewFolder() & "settings.ini"
        Dim f As New HardDrive.InitZFile(lstrPath, False)
        Assert.Throws(Of FileNotFoundException)(Sub() f.Open(HardDrive.FileOpenMode.Read))
        f.Open(HardDrive.FileOpenMode.OpenOrCreate)
        Assert.True(File.Exists(lstrPath))
        File.WriteAllLines(lstrPath, New String() {"[A]", "x = 1", "no value line", "y=a=b"})
        f.Open(HardDrive.FileOpenMode.Read)
        Assert.Equal(New String() {"x", "y"}, f.ElementList("A"))
        Assert.Equal("a=b", f.Str("A", "y"))
    End Sub

    <Fact> Public Sub MultiStateKeepsOneStatePerIndex()
        Dim lstrFolder As String = NewFolder()
        Dim m As New HardDrive.MultiState(lstrFolder)
        Dim s As HardDrive.State = m("Editor")
        Assert.Same(s, m("Editor"))
        Assert.True(File.Exists(lstrFolder & "ValreRa.NetzFrame.Data.HardDrive.State.Editor.ini"))
        Assert.True(File.Exists(lstrFolder & "ValreRa.NetzFrame.Data.HardDrive.State.ini") = False)
        m("Client").Str("Window", "Top") = "10"
        s.Str("Window", "Top") = "20"
        Assert.True(m.Changed)
        Assert.True(m.Changed("Editor"))
        m.SetAllChanged(False)
        Assert.False(m.Changed("Client"))
        Assert.False(m.Changed("Editor"))
    End Sub

End Class
