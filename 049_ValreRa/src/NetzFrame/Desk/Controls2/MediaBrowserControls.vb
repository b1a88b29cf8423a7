' Media navigation toolbar whose buttons each raise one parameterless event, such as GoFirst,
' GoForward, GoBack, Refresh or StopLoad, that the host handles. The buttons come from
' InitializeComponent, and their tooltips are set when the control loads. Errors from the base
' control's Exception event go to Xception.Handler.
Imports System.Windows.Forms
Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Syztem
Imports System.Resources


Namespace NetzFrame.Desk.Controls2
    <Serializable()> Public Class MediaBrowserControls
        Inherits UserControlZ

        Public Event Refresh()
        Public Event GoFirst()
        Public Event GoHome()
        Public Event GoForward()
        Public Event GoBack()
        Public Event StopLoad()
        Private WithEvents ToolTip1 As New ToolTip

        ''' <summary>
        ''' There is no Try here, so a failure in InitializeComponent reaches the caller instead of
        ''' RaiseException.
        ''' </summary>
        Public Sub New()
            InitializeComponent()

        End Sub
        ''' <summary>
        ''' Passes the caller's assembly location to the UserControlZ base constructor before the
        ''' designer controls are built.
        ''' </summary>
        Public Sub New(ByVal CallerAssemblyLocation As String)
            MyBase.New(CallerAssemblyLocation)

            Try
                InitializeComponent()
                ' add any initialization after the InitializeComponent() call.

            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Tooltips are set on Load, after InitializeComponent has created the buttons they refer
        ''' to.
        ''' </summary>
        Private Sub WebBrowserControls_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Try
                ToolTip1.SetToolTip(Button1, "Replay first media in series.")
                ToolTip1.SetToolTip(Button3, "Go forward.")
                ToolTip1.SetToolTip(Button4, "Go back.")
                ToolTip1.SetToolTip(Button5, "Reload current media.")
                ToolTip1.SetToolTip(Button6, "Stop play.")
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            RaiseEvent GoFirst()
        End Sub

        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            'not currently impl.
            RaiseEvent GoHome()
        End Sub

        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            RaiseEvent GoForward()
        End Sub

        Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
            RaiseEvent GoBack()
        End Sub

        Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
            RaiseEvent Refresh()
        End Sub

        Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
            RaiseEvent StopLoad()
        End Sub

        ''' <summary>
        ''' Handles the Exception event declared by the base control and sends the error straight to
        ''' Xception.Handler.
        ''' </summary>
        Private Sub MeException(ByVal Ex As Exception) Handles MyBase.Exception
            Xception.Handler(Ex)
        End Sub

    End Class
End Namespace
