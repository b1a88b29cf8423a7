' Hosts a browser next to a strip of navigation controls and wires the two together. Each
' navigation event from MediaBrowserControls1 is passed to the matching method on WebBrowser1.
' Error and message events from WebBrowser1 are re-raised through this control's own
' RaiseException and RaiseMessage. The base class's Exception event goes to a shared handler.
Option Strict Off
Option Explicit On 

Imports System.Windows.Forms

Namespace NetzFrame.Desk.Controls2

    <Serializable()> Partial Public Class MediaBrowserWithControls
        Inherits NetzFrame.Desk.Controls0.UserControlZ

        ''' <summary>
        ''' Unlike the other constructor, a failure in InitializeComponent here is not caught.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.InitializeComponent()
        End Sub

        ''' <summary>
        ''' Designer setup errors are reported through RaiseException instead of being thrown, so
        ''' the caller still gets an instance, possibly only partly initialised.
        ''' </summary>
        Public Sub New(ByVal CallerAssemblyLocation As String)
            MyBase.New(CallerAssemblyLocation)
            Try
                Me.InitializeComponent()
            Catch Ex As Exception
                Me.RaiseException(Ex)
            End Try
        End Sub

#Region " Properties "

        Public ReadOnly Property MediaBrowser() As WebBrowser
            Get
                ' If reading the field throws, the exception is raised and the getter returns
                ' Nothing, the default for its return value.
                Try
                    MediaBrowser = Me.WebBrowser1
                Catch Ex As Exception
                    Me.RaiseException(Ex)
                End Try
            End Get
        End Property

#End Region

#Region " Event Handlers "

        ''' <summary>
        ''' Each navigation handler forwards its event directly, without checking the browser's
        ''' state.
        ''' </summary>
        Private Sub MediaBrowserControls1_GoFirst() Handles MediaBrowserControls1.GoFirst
            Me.WebBrowser1.GoFirst()
        End Sub

        Private Sub MediaBrowserControls1_GoHome() Handles MediaBrowserControls1.GoHome
            Me.WebBrowser1.GoHome()
        End Sub

        Private Sub MediaBrowserControls1_GoForward() Handles MediaBrowserControls1.GoForward
            Me.WebBrowser1.GoForward()
        End Sub

        Private Sub MediaBrowserControls1_GoBack() Handles MediaBrowserControls1.GoBack
            Me.WebBrowser1.GoBack()
        End Sub

        Private Sub MediaBrowserControls1_Refresh() Handles MediaBrowserControls1.Refresh
            Me.WebBrowser1.Refresh()
        End Sub

        Private Sub MediaBrowserControls1_StopLoad() Handles MediaBrowserControls1.StopLoad
            Me.WebBrowser1.StopLoad()
        End Sub

        ''' <summary>
        ''' The browser's error events are re-raised as this control's own, so that subscribers need
        ''' only listen here.
        ''' </summary>
        Private Sub WebBrowser1_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles WebBrowser1.ExceptionMessage
            Me.RaiseException(Message, ExceptionType)
        End Sub

        Private Sub WebBrowser1_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles WebBrowser1.ExceptionMessages
            Me.RaiseException(Messages)
        End Sub

        Private Sub WebBrowser1_ExceptionURL(ByVal ErrorPageURL As String) Handles WebBrowser1.ExceptionURL
            Me.RaiseException(ErrorPageURL)
        End Sub

        Private Sub WebBrowser1_Message(ByVal What As String) Handles WebBrowser1.Message
            Me.RaiseMessage(What)
        End Sub

#End Region

        ''' <summary>
        ''' The base class's Exception event is passed to the central Xception.Handler.
        ''' </summary>
        Private Sub MeException(ByVal Ex As Exception) Handles MyBase.Exception
            NetzFrame.Syztem.Xception.Handler(Ex)
        End Sub

    End Class

End Namespace
