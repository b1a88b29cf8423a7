' Shows a support web page inside a child form and relays the embedded browser control's
' exceptions and messages through the form's own RaiseException and RaiseMessage overloads. Both
' constructors only call the matching base constructor and build the designer controls.
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Data.base
Imports ValreRa.NetzFrame.Desk.Controls2
Imports ValreRa.NetzFrame.Syztem

Namespace ValreRa.NetzFrame.Desk

    Partial Public NotInheritable Class SupportMDIChild

        ' methods
        ' ********************
        ' ********************
        Public Sub New()

            MyBase.New()

            InitializeComponent()

        End Sub
        Public Sub New(ByVal CallerAssemblyLocation As String)

            MyBase.New(CallerAssemblyLocation)

            InitializeComponent()

        End Sub

        ''' <summary>
        ''' Navigation waits until the base class raises Loaded instead of starting in a
        ''' constructor, and a navigation error is reported rather than thrown.
        ''' </summary>
        Private Sub PrivacyPolicyForm_Loaded() Handles MyBase.Loaded

            Try

                Me.WebBrowserWithControls1.Navigate("http://www.valrera.com/support.htm")

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Sub
        Private Sub Warning_Handler(ByVal Message As String) Handles MyBase.Warning

            Try


            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Sub

        ''' <summary>
        ''' Each browser event is passed to the RaiseException or RaiseMessage overload with the
        ''' same arguments, so listeners on this form receive the control's output.
        ''' </summary>
        Private Sub WebBrowserWithControls1_Exception(ByVal Ex As System.Exception) Handles WebBrowserWithControls1.Exception

            RaiseException(Ex)

        End Sub
        Private Sub WebBrowserWithControls1_Message(ByVal What As String) Handles WebBrowserWithControls1.Message

            RaiseMessage(What)

        End Sub
        Private Sub WebBrowserWithControls1_Message2(ByVal What As String, ByVal What2 As String) Handles WebBrowserWithControls1.Message2

            RaiseMessage(What, What2)

        End Sub
        Private Sub WebBrowserWithControls1_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles WebBrowserWithControls1.Message3

            RaiseMessage(What, What2, What3)

        End Sub
    End Class

End Namespace
