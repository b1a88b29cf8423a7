''' <summary>
''' MDI child that shows the privacy policy page in an embedded browser, loaded once the base Loaded
''' event fires.
''' </summary>
Public NotInheritable Class PrivacyPolicyForm

#Region " Contructors "

    Public Sub New()
        ' The base constructor runs first because InitializeComponent passes
        ' Me.CallerAssemblyLocation to the browser control.
        MyBase.New(NetzFrame.Assembly.Local.Location)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Form Loaded "

    Private Sub PrivacyPolicyForm_Loaded() Handles MyBase.Loaded
        Try
            ' A failed navigation is reported through RaiseException and leaves the form open.
            Me.WebBrowserWithControls1.Navigate("http://docs.example/privacy/Privacy.Policy.htm")

        Catch ex As Exception
            'Let the user know what went wrong.
            MyBase.RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " Warning "

    Private Sub Warning_Handler(ByVal Message As String) Handles MyBase.Warning
        Try
            'The Form_Warning_Handler("Message") Event is raised by the parent form after instantiation of this 
            'child form and you do need to check for number value of variables here or elsewhere.

            'Do not call methods or run code here, run it the Form_Paint or Form_Loaded() Events

        Catch ex As Exception
            'Let the user know what went wrong.
            MyBase.RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " Browser: Events "

    ''' <summary>
    ''' Browser exceptions and messages are forwarded to the base form, so the parent sees them as
    ''' this form's own.
    ''' </summary>
    Private Sub WebBrowserWithControls1_Exception(ByVal Ex As System.Exception) Handles WebBrowserWithControls1.Exception
        'Bounce the exception.
        MyBase.RaiseException(Ex)
    End Sub

    Private Sub WebBrowserWithControls1_Message(ByVal What As String) Handles WebBrowserWithControls1.Message
        'Bounce the message
        MyBase.RaiseMessage(What)
    End Sub

    ''' <summary>
    ''' Two- and three-part messages are always shown centred.
    ''' </summary>
    Private Sub WebBrowserWithControls1_Message2(ByVal What As String, ByVal What2 As String) Handles WebBrowserWithControls1.Message2
        'Bounce the message
        MyBase.RaiseMessage(What, What2, HorizontalAlignment.Center)
    End Sub

    Private Sub WebBrowserWithControls1_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles WebBrowserWithControls1.Message3
        'Bounce the message
        MyBase.RaiseMessage(What, What2, What3, HorizontalAlignment.Center)
    End Sub

#End Region

End Class
