' Shows a help page in an embedded browser control and passes that control's errors and messages
' on to the inherited RaiseException and RaiseMessage methods, with messages centred. On load, the
' window title gets a prefix chosen from the caller assembly location. Main runs the form as a
' standalone application.
Imports ValreRa.NetzFrame.Desk


<Serializable()> _
Public Class DatabaseSupportForm
Inherits ValreRa.NetzFrame.Desk.SDIForm

<STAThread()> _
Public Overloads Shared Sub Main()
    Application.Run(New DatabaseSupportForm)
End Sub

Public Sub New()
    MyBase.New(ValreRa.NetzFrame.Assembly.Local.Location)
    InitializeComponent()
End Sub


Private Sub DatabaseSupportForm_Loaded() Handles Me.Loaded
    Try
        WebBrowserWithControls1.Navigate("http://www.help-docs.example/netzframe/docs/Data.base%20support.htm")
        ' InStr returns 0 when the text is absent. NetzFrame is tested first, so a location
        ' containing both names gets the NetzFrame prefix, and one containing neither keeps its
        ' title.
        If InStr(CallerAssemblyLocation, "NetzFrame") > 0 Then
            Me.Text = "NetzFrame " + Me.Text
        ElseIf InStr(CallerAssemblyLocation, "AlbeMex") > 0 Then
            Me.Text = "AlbeMex " + Me.Text
        End If
    Catch ex As Exception
        ' Failures in navigation or titling are passed to RaiseException rather than leaving the
        ' Loaded handler.
        RaiseException(ex)
    End Try
End Sub

Private Sub WebBrowserWithControls1_Exception(ByVal Ex As System.Exception) Handles WebBrowserWithControls1.Exception
    RaiseException(Ex)
End Sub
Private Sub WebBrowserWithControls1_Message(ByVal What As String) Handles WebBrowserWithControls1.Message
    ' Each message event keeps its argument count and adds centre alignment.
    RaiseMessage(What, HorizontalAlignment.Center)
End Sub

Private Sub WebBrowserWithControls1_Message2(ByVal What As String, ByVal What2 As String) Handles WebBrowserWithControls1.Message2
    RaiseMessage(What, What2, HorizontalAlignment.Center)
End Sub

Private Sub WebBrowserWithControls1_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles WebBrowserWithControls1.Message3
    RaiseMessage(What, What2, What3, HorizontalAlignment.Center)
End Sub
End Class
