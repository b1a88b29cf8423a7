Imports System.IO
Imports HardDrive = ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.AlbeMex.Connections

Public Module Folders
    ''' <summary>A new empty folder under the temporary folder, with a closing separator.</summary>
    Public Function NewFolder() As String
        ' Format N gives the GUID as 32 hex digits with no dashes, so each call names a fresh
        ' folder. The "/" is appended so callers can join a file name with &.
        Dim lstrFolder As String = Path.Combine(Path.GetTempPath(), "ValreRa.Tests." & Guid.NewGuid.ToString("N")) & "/"
        Directory.CreateDirectory(lstrFolder)
        Return lstrFolder
    End Function
End Module

Public Class SettingsFileTests

    <Fact> Public Sub DocWritesItsValuesAndReadsThemBack()
        Dim lstrPath As String = NewFolder() & "report.doc"
        Dim d As New HardDrive.Doc(lstrPath)
        ' The value contains " = ", and reading it back unchanged shows that a separator inside a
        ' value survives the round trip.
        d.Str("Page", "Title") = "Q3 = final"
        d.Int("Page", "Count") = 3
        d.Bool("Page", "Draft") = True
        ' With the extra True argument the value is not stored as plain text, which the file check
        ' below proves; reading it needs the same True.
        d.Str("Page", "Key", True) = "secret"
        Assert.True(d.Changed)
        d.WriteToDisk()
        ' WriteToDisk clears Changed.
        Assert.False(d.Changed)
        Assert.DoesNotContain("secret", File.ReadAllText(lstrPath))

        Dim again As New HardDrive.Doc(lstrPath)
        ' Section and element names match regardless of case.
        Assert.Equal("Q3 = final", again.Str("page", "TITLE"))
        Assert.Equal(3, again.Int("Page", "Count"))
        Assert.True(again.Bool("Page", "Draft"))
        Assert.Equal("secret", again.Str("Page", "Key", True))
        ' The last argument is returned for a missing element or section, and such reads leave
        ' Changed False.
        Assert.Equal(7, again.Int("Page", "Missing", 7))
        Assert.Equal("none", again.Str("Gone", "Missing", "none"))
        Assert.False(again.Changed)
    End Sub

    <Fact> Public Sub ExtendedListsDeletesAndWritesElementsThroughToTheFile()
        Dim lstrFolder As String = NewFolder()
        Dim s As New HardDrive.State(lstrFolder)
        ' A State can be used as an Extended.
        Dim e As HardDrive.Extended = s
        e.Add("Recent", "b.txt", "")
        e.Add("Recent", "a.txt", "")
        e.StrFile("Window", "Top") = "10"
        Dim lstrFile As String = lstrFolder & "ValreRa.NetzFrame.Data.HardDrive.State.ini"
        ' Only the StrFile value is in the file at this point: StrFile writes through at once,
        ' while the two Add calls are not yet written.
        Assert.Equal(New String() {"[Window]", "Top=10"}, File.ReadAllLines(lstrFile))
        Assert.Equal("10", e.StrFile("window", "top"))
        Assert.Equal(New String() {"Recent", "Window"}, e.SectionList)
        ' The indexer lists elements in the order they were added. SectionArray with True gives
        ' "element=value" strings with a.txt first and nothing after the "=".
        Assert.Equal(New String() {"b.txt", "a.txt"}, e("Recent"))
        Assert.Equal(New String() {"a.txt=", "b.txt="}, e.SectionArray("Recent", True))
        e.Delete("Recent", "b.txt")
        Assert.Equal(New String() {"a.txt"}, e("Recent"))
        e.Delete("Recent")
        ' Once the section is deleted, the indexer returns an empty list rather than failing.
        Assert.Empty(e("Recent"))
        Directory.CreateDirectory(lstrFolder & "copy")
        ' WriteToDisk with a folder writes a same-named file there. Recent is absent from it
        ' because it was deleted.
        e.WriteToDisk(lstrFolder & "copy/")
        Assert.Equal(New String() {"[Window]", "Top=10"}, File.ReadAllLines(lstrFolder & "copy/ValreRa.NetzFrame.Data.HardDrive.State.ini"))
    End Sub

    <Fact> Public Sub OpenMakesAMissingFileOnlyInTheCreateModes()
        Dim lstrPath As String = NewFolder() & "settings.ini"
        Dim f As New HardDrive.InitZFile(lstrPath, False)
        ' Read mode throws on a missing file, and OpenOrCreate creates it.
        Assert.Throws(Of FileNotFoundException)(Sub() f.Open(HardDrive.FileOpenMode.Read))
        f.Open(HardDrive.FileOpenMode.OpenOrCreate)
        Assert.True(File.Exists(lstrPath))
        ' Traced: "x = 1" gives element x with its spaces trimmed, the line without "=" gives no
        ' element, and "y=a=b" splits at its first "=", so y holds "a=b".
        File.WriteAllLines(lstrPath, New String() {"[A]", "x = 1", "no value line", "y=a=b"})
        f.Open(HardDrive.FileOpenMode.Read)
        Assert.Equal(New String() {"x", "y"}, f.ElementList("A"))
        Assert.Equal("a=b", f.Str("A", "y"))
    End Sub

    <Fact> Public Sub MultiStateKeepsOneStatePerIndex()
        Dim lstrFolder As String = NewFolder()
        Dim m As New HardDrive.MultiState(lstrFolder)
        ' The indexer makes one State per index and returns the same instance on later calls. It
        ' names the file after the index, leaving the unindexed State file unwritten.
        Dim s As HardDrive.State = m("Editor")
        Assert.Same(s, m("Editor"))
        Assert.True(File.Exists(lstrFolder & "ValreRa.NetzFrame.Data.HardDrive.State.Editor.ini"))
        Assert.True(File.Exists(lstrFolder & "ValreRa.NetzFrame.Data.HardDrive.State.ini") = False)
        m("Client").Str("Window", "Top") = "10"
        s.Str("Window", "Top") = "20"
        ' Changed with no index is True when any state changed, and SetAllChanged(False) clears
        ' every state.
        Assert.True(m.Changed)
        Assert.True(m.Changed("Editor"))
        m.SetAllChanged(False)
        Assert.False(m.Changed("Client"))
        Assert.False(m.Changed("Editor"))
        ' Assigning the value the element already holds does not mark the state changed.
        s.Str("Window", "Top") = "20"
        Assert.False(m.Changed("Editor"))
    End Sub

End Class

Public Class WWDConnectionsTests

    ''' <summary>The connections are read from and written to the folder of the Assembly.Local library.</summary>
    Private ReadOnly mstrLocation As String = ValreRa.NetzFrame.Assembly.Local.Location

    Private Function NewKey() As String
        ' "T" plus eight hex digits gives a key that won't clash with other files in the shared
        ' library folder; each test deletes its file at the end.
        Return "T" & Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    <Fact> Public Sub SavedConnectionsLoadBackForTheActiveKeys()
        Dim lstrKey As String = NewKey()
        Dim lobjState As New HardDrive.State(NewFolder())
        Dim c As New WWDConnections(mstrLocation, lobjState)
        c.Add(lstrKey, "db.local", "Sales", "sa", "pw")
        c.WriteToDisk()
        Assert.Contains("Server=db.local", File.ReadAllText(mstrLocation & lstrKey & ".wwd.ini"))
        ' WriteToDisk records the key under ActiveWWDConnections in the State of the library
        ' folder, which is why it is read back from there.
        Dim lobjSaved As New HardDrive.State(mstrLocation)
        Assert.Contains(lstrKey, lobjSaved("ActiveWWDConnections"))

        Dim again As New WWDConnections(mstrLocation, lobjSaved)
        Assert.Equal("Sales", again.Database(lstrKey))
        Assert.Equal("sa", again.UserName(lstrKey))
        Dim r As DBConnectConfigReturn = again(lstrKey)
        Assert.Equal(ErrorType.None, r.WWDKeyError)
        Assert.Equal("db.local", r.DBConnectConfig.Server)
        File.Delete(mstrLocation & lstrKey & ".wwd.ini")
    End Sub

    <Fact> Public Sub KeysAreLoadedOnlyWhenActiveAndTheirFileIsThere()
        Dim lstrKey As String = NewKey(), lstrGone As String = NewKey()
        Dim lobjState As New HardDrive.State(NewFolder())
        ' A key marked active whose file does not exist is dropped from the list when
        ' WWDConnections loads.
        lobjState.Str("ActiveWWDConnections", lstrGone) = "*"
        Dim c As New WWDConnections(mstrLocation, lobjState)
        Assert.Empty(CType(lobjState, HardDrive.Extended)("ActiveWWDConnections"))
        ' A key that is neither active nor on disk gives NoWWDFileFound. Once the file exists but
        ' the key is not active, the error becomes NoWWDKeyFound and no config is returned, while
        ' passing True loads it anyway.
        Assert.Equal(ErrorType.NoWWDFileFound, c(lstrKey).WWDKeyError)

        Dim lobjFile As HardDrive.DBConnectConfig = New HardDrive.DbConnectInitZFile(mstrLocation & lstrKey & ".wwd.ini")
        lobjFile.Server = "db.local"
        lobjFile.WriteToDisk()
        Assert.Equal(ErrorType.NoWWDKeyFound, c(lstrKey).WWDKeyError)
        Assert.Null(c(lstrKey).DBConnectConfig)
        Assert.Equal("db.local", c(lstrKey, True).DBConnectConfig.Server)
        Assert.Equal("db.local", c.Server(lstrKey))
        File.Delete(mstrLocation & lstrKey & ".wwd.ini")
    End Sub

    <Fact> Public Sub PasswordsAreDecryptedInMemoryOnlyOnce()
        Dim lstrKey As String = NewKey()
        Dim lobjFile As New HardDrive.DbConnectInitZFile(mstrLocation & lstrKey & ".wwd.ini")
        CType(lobjFile, HardDrive.IDbConnectConfig).Server = "db.local"
        ' Password(True) takes the plain text; the raw value read back below with False is not
        ' "pw".
        CType(lobjFile, HardDrive.IDbConnectConfig).Password(True) = "pw"
        lobjFile.WriteToDisk()
        Dim lobjState As New HardDrive.State(NewFolder())
        lobjState.Str("ActiveWWDConnections", lstrKey) = "*"

        Dim c As New WWDConnections(mstrLocation, lobjState)
        Dim lobjStored As HardDrive.IDbConnectConfig = CType(c(lstrKey).DBConnectConfig, HardDrive.IDbConnectConfig)
        Assert.NotEqual("pw", lobjStored.Password(False))
        c.DeCryptPasswordsInMemory()
        ' The second call must not decrypt an already decrypted value, so the plain value is still
        ' "pw" after it.
        c.DeCryptPasswordsInMemory()
        Assert.Equal("pw", lobjStored.Password(False))
        ' After encrypting again, Password(True) and WWDConnections.Password both return the plain
        ' text.
        c.EnCryptPasswordsInMemory()
        Assert.Equal("pw", lobjStored.Password(True))
        Assert.Equal("pw", c.Password(lstrKey))
        File.Delete(mstrLocation & lstrKey & ".wwd.ini")
    End Sub

End Class
