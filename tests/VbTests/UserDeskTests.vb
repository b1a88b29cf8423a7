Imports System.Data
Imports System.Windows.Forms
Imports ValreRa.AlbeMex.User.Desk

' The AlbeMex User Desk (044 Main runs its Frame): the channel to the AlbeMex server is
' chosen and tested (036 WWDChannelsControl), then a query or stored procedure runs with a chosen
' return type (036 DataReturnTypeComboBox) through 005's proxy.

Public Class UserDeskTests

    ''' <summary>
    ''' Against the AlbeMex service: the HTTP channel test reaches the key's database, then a query
    ''' runs for a scalar value and for a data table.
    ''' </summary>
    <Fact, Trait("Run", "NetworkNamespace")>
    Public Sub UserDesk_RunsAQueryOnTheKeysDatabaseForTheChosenReturnType()
        Dim Errors As New List(Of String)
        Dim strButton As String = Nothing, strScalar As String = Nothing, objTable As DataTable = Nothing
        Using Server As New AlbeMexService(), Channels As New ChannelsOfTheTest
            ' The administrator opens the server's HTTP channel for the users.
            Assert.True(Server.Admin().OpenHTTPChannel(AlbeMexService.HTTPPort).Succeeded)
            Ui.RunProgram(Sub() GetType(Frame).Assembly.EntryPoint.Invoke(Nothing, Nothing),
                Sub()
                    Dim Desk As Form = Ui.WaitForForm(GetType(Frame))
                    Dim Port As TextBox = Ui.Find(Of TextBox)(Desk, Function(t) t.Parent.Text = "HTTP Port")
                    Ui.WaitFor(Function() Port.Text <> "")
                    Ui.Find(Of TextBox)(Desk, Function(t) t.Parent.Text = "AlbeMex Domain Host").Text = "127.0.0.1"
                    Ui.Find(Of TextBox)(Desk, Function(t) t.Parent.Text = "AlbeMex Key").Text = AlbeMexService.Key
                    Port.Focus()
                    Port.Text = AlbeMexService.HTTPPort.ToString()
                    Dim Query As TextBox = Ui.Find(Of TextBox)(Desk, Function(t) t.Parent Is Desk)
                    Dim ReturnType As ComboBox = Ui.Find(Of ValreRa.AlbeMex.User.Desk.Controls.DataReturnTypeComboBox)(Desk)
                    Dim Grid As DataGrid = Ui.Find(Of DataGrid)(Desk, Function(g) g.ReadOnly)
                    Using New ErrorCatcher(Errors)
                        Click(Desk, "&Test")
                        strButton = Ui.Find(Of Button)(Desk, Function(b) b.Parent.Text = "Use Channel").Text
                        Query.Text = "SELECT 6 * 7"
                        ReturnType.SelectedItem = "Scalar Value"
                        Click(Desk, "&Execute")
                        strScalar = Grid.CaptionText
                        Query.Text = "SELECT 'a' AS Name UNION SELECT 'b'"
                        ReturnType.SelectedItem = "Data Table"
                        Click(Desk, "&Execute")
                        objTable = TryCast(Grid.DataSource, DataTable)
                    End Using
                End Sub)
        End Using
        Assert.Empty(Errors)
        Assert.Equal("&Succeeded", strButton)
        Assert.Equal("42", strScalar)
        Assert.Equal({"a", "b"}, objTable.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Name"))).ToArray())
    End Sub

    Private Shared Sub Click(ByVal Form As Form, ByVal Text As String)
        Dim Button As Button = Ui.Find(Of Button)(Form, Function(b) b.Text = Text)
        Button.Focus()
        Button.PerformClick()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub UserDesk_AFailedChannelTestIsReportedAndTurnsToTheOtherChannel()
        ' A port where nothing listens; the port boxes take numbers up to 32767.
        Dim intPort As Integer = 20000
        Do While Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().GetActiveTcpListeners().Any(Function(e) e.Port = intPort)
            intPort += 1
        Loop
        Dim Errors As New List(Of String)
        Dim strButton As String = Nothing, blnHTTP As Boolean
        Using New ChannelsOfTheTest
            Ui.RunProgram(Sub() GetType(Frame).Assembly.EntryPoint.Invoke(Nothing, Nothing),
                Sub()
                    Dim Desk As Form = Ui.WaitForForm(GetType(Frame))
                    Dim Port As TextBox = Ui.Find(Of TextBox)(Desk, Function(t) t.Parent.Text = "HTTPS Port")
                    ' Loaded once the state has set the ports.
                    Ui.WaitFor(Function() Port.Text <> "")
                    Ui.Find(Of TextBox)(Desk, Function(t) t.Parent.Text = "AlbeMex Domain Host").Text = "localhost"
                    Port.Focus()
                    Port.Text = intPort.ToString()
                    Ui.Find(Of RadioButton)(Desk, Function(r) r.Text = "HTTPS").Checked = True
                    Using New ErrorCatcher(Errors)
                        Dim Test As Button = Ui.Find(Of Button)(Desk, Function(b) b.Text = "&Test")
                        Test.Focus()
                        Test.PerformClick()
                        Application.DoEvents()
                    End Using
                    strButton = Ui.Find(Of Button)(Desk, Function(b) b.Parent.Text = "Use Channel").Text
                    blnHTTP = Ui.Find(Of RadioButton)(Desk, Function(r) r.Text = "HTTP").Checked
                End Sub)
        End Using
        Assert.Equal("&Failed", strButton)
        Assert.True(blnHTTP)
        Assert.NotEmpty(Errors)
    End Sub

End Class

''' <summary>
''' While it lives, closes each error window that a desk shows (modal) and keeps its text.
''' </summary>
Friend Class ErrorCatcher
    Implements IDisposable

    Private WithEvents mobjTimer As New Timer With {.Interval = 100, .Enabled = True}
    Private ReadOnly mobjErrors As List(Of String)

    Public Sub New(ByVal Errors As List(Of String))
        mobjErrors = Errors
    End Sub

    Private Sub mobjTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mobjTimer.Tick
        For Each Shown As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) TypeOf f Is ValreRa.NetzFrame.Desk.ErrorForm AndAlso f.Visible).ToArray()
            mobjErrors.Add(Ui.Find(Of RichTextBox)(Shown).Text)
            Shown.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjTimer.Dispose()
    End Sub

End Class

''' <summary>
''' Takes out the remoting channels that the desk registered while it lives, so that they serve
''' no later test.
''' </summary>
Friend Class ChannelsOfTheTest
    Implements IDisposable

    Private ReadOnly mobjBefore As Runtime.Remoting.Channels.IChannel() = Runtime.Remoting.Channels.ChannelServices.RegisteredChannels

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Channel As Runtime.Remoting.Channels.IChannel In Runtime.Remoting.Channels.ChannelServices.RegisteredChannels.Except(mobjBefore).ToArray()
            Runtime.Remoting.Channels.ChannelServices.UnregisterChannel(Channel)
        Next
    End Sub

End Class
