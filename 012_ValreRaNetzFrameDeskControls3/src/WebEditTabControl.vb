' Pairs a web browser page with a rich-text edit page in a tab control and copies content between
' them when the user switches tabs. Two flags, both False until set, decide two things. One is
' whether moving to the edit page loads the browser's document body HTML into the edit box. The
' other is whether moving back renders the edited text in the browser. Navigate goes straight to
' the browser, errors are passed to RaiseException, and the control's own Exception event is
' handled by Xception.Handler.
Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Desk.Controls1
Imports ValreRa.NetzFrame.Desk.Controls2
Imports ValreRa.NetzFrame.Syztem

<Serializable()> _
Public Class WebEditTabControl
    Inherits UserControlZ

#Region "Attributes"
    Private mstrShowWebHTMLInEditBox As Boolean
    Private mstrShowEditedHTMLInWebBrowser As Boolean
#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)

        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call.
        Catch Ex As Exception
            Me.RaiseException(Ex)
        End Try
    End Sub
#End Region

#Region "Properties"
    Public Property ShowWebHTMLInEditBox() As Boolean
        Get
            Return mstrShowWebHTMLInEditBox
        End Get
        Set(ByVal Value As Boolean)
            mstrShowWebHTMLInEditBox = Value
        End Set
    End Property

    Public Property ShowEditedHTMLInWebBrowser() As Boolean
        Get
            Return mstrShowEditedHTMLInWebBrowser
        End Get
        Set(ByVal Value As Boolean)
            mstrShowEditedHTMLInWebBrowser = Value
        End Set
    End Property
#End Region

#Region "Methods"
    Public Sub Navigate(ByVal URL As String)
        Try
            Me.WebBrowserWithControls1.WebBrowser.Navigate(URL)
        Catch Ex As Exception
            Me.RaiseException(Ex)
        End Try
    End Sub
#End Region

#Region "Private Methods"
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Try
            ' Only indices 0 and 1 act, and any other tab does nothing. When the matching flag is
            ' False, the target keeps its earlier content, so the two pages can show different
            ' HTML.
            Select Case Me.TabControl1.SelectedIndex
                Case 0
                    If mstrShowEditedHTMLInWebBrowser = True Then
                        Me.WebBrowserWithControls1.WebBrowser.HTML(Me.EditRichTextBox1.Text, False, ValreRa.NetzFrame.Desk.Controls2.WebBrowser.Transition.NoTransition, 4, ValreRa.NetzFrame.Desk.Controls2.WebBrowser.Transition.NoTransition, 4, "", 1)
                    End If
                Case 1
                    If mstrShowWebHTMLInEditBox = True Then
                        ' Cleared first so the edit box holds only the current body HTML, rather
                        ' than adding it after text left from an earlier visit to this tab.
                        Me.EditRichTextBox1.Text = ""
                        Me.EditRichTextBox1.AppendText(Me.WebBrowserWithControls1.WebBrowser.DocumentBodyHTML)
                    End If
            End Select
        Catch Ex As Exception
            Me.RaiseException(Ex)
        End Try
    End Sub

    Private Sub MeException(ByVal Ex As Exception) Handles Me.Exception
        Xception.Handler(Ex)
    End Sub
#End Region

End Class
