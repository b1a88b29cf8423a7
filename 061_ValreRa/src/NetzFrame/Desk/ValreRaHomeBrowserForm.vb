' Shows a browser form that fits its browser control inside itself once loaded and then opens a
' fixed home page. Errors and messages raised by the browser control are forwarded to this form's
' RaiseException and RaiseMessage overloads. Failures while loading also go through
' RaiseException.
Imports System.ComponentModel


Namespace ValreRa.NetzFrame.Desk
    <Serializable()> Public Class ValreRaHomeBrowserForm

#Region "Constructors.."

        Public Sub New()
            MyBase.New()
            '
            'This call is required by the Windows Form Designer.
            '
            InitializeComponent()
        End Sub

        Public Sub New(ByVal CallerAssemblyLocation As String)
            MyBase.New(CallerAssemblyLocation)
            '
            'This call is required by the Windows Form Designer.
            '
            InitializeComponent()
        End Sub

#End Region

        Protected Friend Overrides Sub ImLoaded()

            ' The browser is sized from the form's current size before the page is requested, 55
            ' less in height and 25 less in width, so a 400 by 300 form gives a 375 by 245
            ' browser.
            Try

                '
                WebBrowser1.Height = Me.Height - 55
                WebBrowser1.Width = Me.Width - 25
                '

                WebBrowser1.Navigate("http://www.ValreRa.example")


            Catch Ex As Exception
                Me.RaiseException(Ex)
            End Try

        End Sub

        ''' <summary>
        ''' Each browser error event is passed on unchanged to the RaiseException overload taking
        ''' the same arguments.
        ''' </summary>
        Private Sub WebBrowser1_Exception(ByVal Ex As System.Exception) Handles WebBrowser1.Exception

            RaiseException(Ex)

        End Sub

        Private Sub WebBrowser1_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As Syztem.ExceptionType) Handles WebBrowser1.ExceptionMessage

            RaiseException(Message, ExceptionType)

        End Sub

        Private Sub WebBrowser1_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles WebBrowser1.ExceptionMessages

            RaiseException(Messages)

        End Sub

        Private Sub WebBrowser1_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles WebBrowser1.ExceptionReflection

            RaiseException(Ex, BustedObjectToReflect)

        End Sub

        Private Sub WebBrowser1_ExceptionURL(ByVal ErrorPageURL As String) Handles WebBrowser1.ExceptionURL

            RaiseException(ErrorPageURL)

        End Sub

        ''' <summary>
        ''' Plain messages from the browser control are shown centred.
        ''' </summary>
        Private Sub WebBrowser1_Message(ByVal What As String) Handles WebBrowser1.Message

            RaiseMessage(What, System.Windows.Forms.HorizontalAlignment.Center)

        End Sub

    End Class

End Namespace
