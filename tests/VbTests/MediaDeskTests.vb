Imports System.Windows.Forms
Imports ValreRa.MediaDesk.Desk

' Media Desk (032): its Frame plays and publishes the series of a resource locator (.dzrl);
' the media comes from the host that the locator names, here reached through the loopback proxy.

Public Class MediaDeskTests

    Private Const Host As String = "help-media.example/albemex/R1/help/media"

    <Fact>
    Public Sub MediaDesk_PublishesASeriesAndItsTestPlaysItFromTheLocatorsHost()
        Dim strOld As String = IO.Directory.GetCurrentDirectory()
        Dim strDir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "MediaDesk." & Guid.NewGuid().ToString("N"))).FullName
        ' A new locator as the resource-file editor leaves it: the host, no series yet.
        IO.File.WriteAllLines(IO.Path.Combine(strDir, "New-Media-Desk-Resource-Locator.dzrl"), {"[$#Media_Desk#!]", "Title=Tour", "RemoteDomainHost=" & Host})
        IO.Directory.SetCurrentDirectory(strDir)
        Try
            Using Server As New PageServer("")
                Dim intListed As Integer = -1
                Ui.RunProgram(AddressOf Frame.Main,
                    Sub()
                        Dim Publish As Form = Ui.WaitForForm(GetType(PublishForm))
                        Dim Series As ComboBox = Ui.Find(Of ComboBox)(Publish, Function(c) c.Name = "ComboBox1")
                        intListed = Series.Items.Count
                        Series.Text = "Tour"
                        Click(Publish, "&Add")
                        Ui.Find(Of MediaSeriesDataGrid)(Publish).DataTable.Rows.Add("Intro.mp3", "Normal", "Network")
                        Click(Publish, "&Apply")
                        Click(Publish, "&Test")
                        Dim Play As Form = Ui.WaitForForm(GetType(MediaForm))
                        Ui.WaitFor(Function() Ui.Shown(Play).Contains("Played"))
                    End Sub)
                Assert.Equal(0, intListed)
                Assert.Equal({"http://" & Host & "/Intro.mp3"}, Server.Requests.ToArray())
            End Using
            Assert.Equal({"[$#Media_Desk#!]", "Title=Tour", "RemoteDomainHost=" & Host, "[Tour]", "Intro.mp3=Normal;Network"}, IO.File.ReadAllLines(IO.Path.Combine(strDir, "New-Media-Desk-Resource-Locator.dzrl")))
        Finally
            IO.Directory.SetCurrentDirectory(strOld)
            IO.Directory.Delete(strDir, True)
        End Try
    End Sub

    ''' <summary>
    ''' The program as the .dzrl association starts it, with a locator as Help writes it: a series
    ''' found under Location plays from there, the other one from the host.
    ''' </summary>
    <Fact>
    Public Sub MediaDesk_PlaysTheLocatorOnItsCommandLine_ALocalCopyFirst()
        Dim strDir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "MediaDesk." & Guid.NewGuid().ToString("N"))).FullName & "/"
        IO.File.WriteAllText(strDir & "Local.mp3", "ID3")
        Dim strLocator As String = strDir & "Help.12.dzrl"
        IO.File.WriteAllLines(strLocator, {"[$#Media_Desk#!]", "Location=" & strDir, "RemoteDomainHost=" & Host, "[One]", "Media_File=Local.mp3", "[Two]", "Media_File=Help.12.wmv"})
        Using Server As New PageServer("")
            Dim Start As New Diagnostics.ProcessStartInfo("mono", """" & GetType(Frame).Assembly.Location & """ """ & strLocator & """") With {.UseShellExecute = False}
            Start.EnvironmentVariables("http_proxy") = CType(Net.WebRequest.DefaultWebProxy, Net.WebProxy).Address.ToString()
            Start.EnvironmentVariables("MONO_IOMAP") = "all"
            Using Desk As Diagnostics.Process = Diagnostics.Process.Start(Start)
                Try
                    Ui.WaitFor(Function() Server.Requests.Count > 0, 60000)
                Finally
                    Desk.Kill()
                End Try
            End Using
            Assert.Equal({"http://" & Host & "/Help.12.wmv"}, Server.Requests.ToArray())
        End Using
        IO.Directory.Delete(strDir, True)
    End Sub

    ''' <summary>
    ''' Help writes a topic's locator beside its caller, with the caller's folder as its Location,
    ''' where Media Desk looks for a local copy first.
    ''' </summary>
    <Fact>
    Public Sub Help_WritesATopicsLocatorWithItsLocation()
        Dim strDir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "MediaDesk." & Guid.NewGuid().ToString("N"))).FullName & "/"
        Dim objHelp As New ValreRa.NetzFrame.Help.Media(strDir)
        ' Opening the written locator needs a .dzrl association, which this machine lacks.
        AddHandler objHelp.Exception, Sub(Ex) Return
        DirectCast(objHelp, ValreRa.NetzFrame.Help.Media.Setup).Configure("Prod", "Dev", Host)
        DirectCast(objHelp, ValreRa.NetzFrame.Help.Media.Show).Media(12, "Topic")
        Assert.Contains("Location=" & strDir, IO.File.ReadAllLines(strDir & "Prod.Dev.Help.12.dzrl"))
        IO.Directory.Delete(strDir, True)
    End Sub

    Private Shared Sub Click(ByVal Form As Form, ByVal Text As String)
        Ui.Find(Of Button)(Form, Function(b) b.Text = Text).PerformClick()
        Application.DoEvents()
    End Sub

End Class
