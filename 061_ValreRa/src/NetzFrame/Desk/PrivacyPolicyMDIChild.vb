' A form that shows a fixed privacy policy web page in its embedded browser control once it loads.
' It relays that control's exceptions, and its one-, two- and three-part messages, to the base
' form's RaiseException and RaiseMessage, always centred. A failure while starting navigation is
' caught and reported the same way, so it never escapes the Loaded handler.
Option Strict On

Imports ValreRa.NetzFrame.Data.Remoting.Channels.MultiProxy
Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Security
Imports ValreRa.NetzFrame.Data.Remoting

Namespace ValreRa.NetzFrame.Desk

Public NotInheritable Class PrivacyPolicyMDIChild

    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' The caller's assembly location goes to the base constructor before the controls are built.
    ''' </summary>
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        InitializeComponent()
    End Sub
    Private Sub PrivacyPolicyForm_Loaded() Handles MyBase.Loaded
        Try
            WebBrowserWithControls1.Navigate("http://www.policy-host.example/docs/Privacy.Policy.htm")
        Catch ex As Exception
            ' Navigation errors are reported through the form's own exception channel instead of
            ' being thrown out of the event.
            RaiseException(ex)
        End Try
    End Sub
    Private Sub Warning_Handler(ByVal Message As String) Handles MyBase.Warning
        Try
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub WebBrowserWithControls1_Exception(ByVal Ex As System.Exception) Handles WebBrowserWithControls1.Exception
        RaiseException(Ex)
    End Sub

    Private Sub WebBrowserWithControls1_Message(ByVal What As String) Handles WebBrowserWithControls1.Message
        ' Every browser message is shown centred, whatever its number of parts.
        RaiseMessage(What, HorizontalAlignment.Center)
    End Sub

    Private Sub WebBrowserWithControls1_Message2(ByVal What As String, ByVal What2 As String) Handles WebBrowserWithControls1.Message2
        RaiseMessage(What, What2, HorizontalAlignment.Center)
    End Sub

    Private Sub WebBrowserWithControls1_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles WebBrowserWithControls1.Message3
        RaiseMessage(What, What2, What3, HorizontalAlignment.Center)
    End Sub
End Class


End Namespace
