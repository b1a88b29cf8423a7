' Hosts a web browser control that opens a samples page when the form loads, and routes everything
' that control reports through the base form. Text messages from the browser go to the base
' RaiseMessage centred. Its exception events go to RaiseException with the same arguments. The
' form's own exception events are raised again with an added True flag, or one message at a time.
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Desk
Imports ValreRa.NetzFrame.Desk.Controls2

Public Class Form

    Sub New()
        ' The base constructor receives the local assembly's location and runs before
        ' InitializeComponent creates the controls, including the browser.
        MyBase.New(ValreRa.NetzFrame.Assembly.Local.Location)
        InitializeComponent()
    End Sub

    Private Sub Form_Loaded() Handles MyBase.Loaded
        ' A navigation failure is caught and reported through RaiseException instead of escaping
        ' the Loaded handler.
        Try
            Me.WebBrowserWithControls1.WebBrowser.Navigate("www.devsamples.example/Developer_samples.htm")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Message, Message2 and Message3 differ only in how many strings they carry, and each passes
    ''' them on unchanged with centred alignment.
    ''' </summary>
    Private Sub WebBrowserWithControls1_Message(ByVal What As String) Handles WebBrowserWithControls1.Message
        MyBase.RaiseMessage(What, HorizontalAlignment.Center)
    End Sub

    Private Sub WebBrowserWithControls1_Message2(ByVal What As String, ByVal What2 As String) Handles WebBrowserWithControls1.Message2
        MyBase.RaiseMessage(What, What2, HorizontalAlignment.Center)
    End Sub

    Private Sub WebBrowserWithControls1_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles WebBrowserWithControls1.Message3
        MyBase.RaiseMessage(What, What2, What3, HorizontalAlignment.Center)
    End Sub

#Region                                                " Exception Handling "

    Private Sub WebBrowserWithControls1_Exception(ByVal Ex As Exception) Handles WebBrowserWithControls1.Exception
        RaiseException(Ex)
    End Sub

    Private Sub WebBrowserWithControls1_ExceptionMessage(ByVal Message As System.String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles WebBrowserWithControls1.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub

    Private Sub WebBrowserWithControls1_ExceptionMessages(Messages As System.Collections.Specialized.StringCollection) Handles WebBrowserWithControls1.ExceptionMessages
        RaiseException(Messages)
    End Sub

    Private Sub WebBrowserWithControls1_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles WebBrowserWithControls1.ExceptionReflection
        RaiseException(Ex, BustedObjectToReflect)
    End Sub

    Private Sub WebBrowserWithControls1_ExceptionURL(ByVal ErrorPageURL As System.String) Handles WebBrowserWithControls1.ExceptionURL
        RaiseException(ErrorPageURL)
    End Sub

    Private Sub Form_Exception(ByVal Ex As System.Exception) Handles MyBase.Exception
        MyBase.RaiseException(Ex, True)
    End Sub

    Private Sub Form_ExceptionMessage(ByVal Message As System.String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles MyBase.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub

    Private Sub Form_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles MyBase.ExceptionMessages
        Dim ErrorMessage As String
        ' Each string is raised on its own, with Nothing as the exception type and the True flag,
        ' so an empty collection raises nothing.
        For Each ErrorMessage In Messages
            RaiseException(ErrorMessage, Nothing, True)
        Next
    End Sub

    Private Sub Form_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles MyBase.ExceptionReflection
        ' The object given for reflection is dropped, and only the exception goes on, with True as
        ' in Form_Exception.
        MyBase.RaiseException(Ex, True)
    End Sub

    Private Sub Form_ExceptionReset(ByVal Mode As ValreRa.NetzFrame.Desk.ErrorMessage) Handles MyBase.ExceptionReset
        RaiseException(Mode)
    End Sub

    Private Sub Form_ExceptionURL(ByVal ErrorPageURL As System.String) Handles MyBase.ExceptionURL
        RaiseException(ErrorPageURL)
    End Sub

#End Region

End Class
