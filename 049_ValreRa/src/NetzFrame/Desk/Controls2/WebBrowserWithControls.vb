' Combines a navigation control bar and a browser control into one composite control. Each button
' event from WebBrowserControls1 is forwarded to the matching method on WebBrowser1. Message and
' error events from both children are re-raised through this control's own RaiseMessage and
' RaiseException. Each forwarded call is wrapped so that a failure, including a missing
' WebBrowser1, is reported through RaiseException rather than thrown to the caller. The control's
' own Exception event ends in Xception.Handler.
Imports System.Exception
Imports ValreRa.NetzFrame.Desk.Controls0
Namespace NetzFrame.Desk.Controls2
''' <summary>
''' Fields declared with Dim in a Structure are Public, and the Serializable attribute lets all six
''' be included when the structure is serialized.
''' </summary>
<Serializable()> _
Public Structure FirstRouter
    Dim HasInfo As Boolean
    Dim Number As Short
    Dim Info As String
    Dim InsertBackground As Boolean
    Dim TitleScript As String
    Dim ImageFile As String
End Structure
<Serializable()> _
Partial Public Class WebBrowserWithControls
    ''' <summary>
    ''' Unlike the overload below, a failure in InitializeComponent here propagates to the caller.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub
    ''' <summary>
    ''' The caller's assembly location goes to the base constructor. A failure while building the
    ''' child controls is reported through RaiseException, so construction still completes with the
    ''' children possibly only partly set up.
    ''' </summary>
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()
            'Add any initialization after the InitializeComponent() call
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    Public ReadOnly Property WebBrowser() As WebBrowser
        Get
            Try
                If Not Me.WebBrowser1 Is Nothing Then
                    Return Me.WebBrowser1
                Else
                    Return Nothing
                End If
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
            ' Reached only if the Try block throws and RaiseException returns normally, so callers
            ' must expect Nothing here as well as when WebBrowser1 is unset.
            Return Nothing
        End Get
    End Property
    Public Sub Navigate(ByVal URL As String)
        Try
            ' If WebBrowser1 is Nothing, the resulting NullReferenceException is caught and
            ' reported instead of thrown, and the same holds for each wrapped handler below.
            Me.WebBrowser1.Navigate(URL)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    Private Sub WebBrowserControls1_GoFirst() Handles WebBrowserControls1.GoFirst
        Try
            Me.WebBrowser1.GoFirst()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    Private Sub WebBrowserControls1_GoHome() Handles WebBrowserControls1.GoHome
        Try
            Me.WebBrowser1.GoHome()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    Private Sub WebBrowserControls1_GoForward() Handles WebBrowserControls1.GoForward
        Try
            Me.WebBrowser1.GoForward()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    Private Sub WebBrowserControls1_GoBack() Handles WebBrowserControls1.GoBack
        Try
            Me.WebBrowser1.GoBack()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    Private Sub WebBrowserControls1_Refresh() Handles WebBrowserControls1.Refresh
        Try
            Me.WebBrowser1.Refresh()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    Private Sub WebBrowserControls1_StopLoad() Handles WebBrowserControls1.StopLoad
        Try
            Me.WebBrowser1.StopLoad()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    Private Sub WebBrowser1_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles WebBrowser1.ExceptionMessage
        Try
            RaiseException(Message, ExceptionType)
        Catch Ex As Exception
            ' If re-raising the child's message itself throws, that exception is reported in turn,
            ' so it does not escape into WebBrowser1's event.
            RaiseException(Ex)
        End Try
    End Sub
    Private Sub WebBrowser1_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles WebBrowser1.ExceptionMessages
        Try
            RaiseException(Messages)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    Private Sub WebBrowser1_ExceptionURL(ByVal ErrorPageURL As String) Handles WebBrowser1.ExceptionURL
        Try
            RaiseException(ErrorPageURL)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    Private Sub WebBrowser1_Message(ByVal What As String) Handles WebBrowser1.Message
        Try
            RaiseMessage(What)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    Private Sub WebBrowserControls1_Larger() Handles WebBrowserControls1.Larger
        Try
            Me.WebBrowser1.Larger()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    Private Sub WebBrowserControls1_Smaller() Handles WebBrowserControls1.Smaller
        Try
            Me.WebBrowser1.Smaller()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    Private Sub WebBrowserControls1_Print() Handles WebBrowserControls1.Print
        Try
            Me.WebBrowser1.Print()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    ''' <summary>
    ''' These three handlers only relay an event and have no Try block, so any failure inside
    ''' RaiseException or RaiseMessage propagates back to the child that raised the event.
    ''' </summary>
    Private Sub WebBrowser1_Exception(ByVal Ex As Exception) Handles WebBrowser1.Exception
        RaiseException(Ex)
    End Sub
    Private Sub WebBrowserControls1_Exception(ByVal Ex As Exception) Handles WebBrowserControls1.Exception
        RaiseException(Ex)
    End Sub
    Private Sub WebBrowserControls1_Message(ByVal What As String) Handles WebBrowserControls1.Message
        RaiseMessage(What)
    End Sub
    ''' <summary>
    ''' Final sink for this control's Exception event, where the exception is handed to
    ''' Xception.Handler instead of being rethrown.
    ''' </summary>
    Private Sub MeException(ByVal Ex As Exception) Handles Me.Exception
        ValreRa.NetzFrame.Syztem.Xception.Handler(Ex)
    End Sub
End Class
End Namespace
