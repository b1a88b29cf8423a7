' Shows content in either a rich-text edit box or a web browser, choosing by whether the input
' contains "<html" in any letter case, and brings whichever one received content to the front, so
' the latest append decides what is visible. Text reads back from the edit box first and the
' browser second. Every public member catches its own errors and passes them to RaiseException.
' The control's own Exception event goes to Xception.Handler, and the browser's exception, message
' and warning events are re-raised from this control. NavigateLocal builds paths from the
' CallerAssemblyLocation given to the second constructor.
Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Desk.Controls1
Imports ValreRa.NetzFrame.Desk.Controls2
Imports ValreRa.NetzFrame.Syztem

<Serializable()> _
Public Class WebEditControl
    Inherits UserControlZ

#Region "Constructors"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Passes the location to the base class, which exposes it as CallerAssemblyLocation for
    ''' NavigateLocal to put in front of file names.
    ''' </summary>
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
    Public ReadOnly Property Text() As String
        Get
            Try
                ' Edit box text takes precedence whenever it is non-empty, even if the browser was
                ' brought to the front later. If an exception is raised, the Get ends without a
                ' Return, so the property yields Nothing.
                If Me.EditRichTextBox1.Text <> "" Then
                    Return Me.EditRichTextBox1.Text
                ElseIf Me.WebBrowser1.Text <> "" Then
                    Return Me.WebBrowser1.Text
                Else
                    Return ""
                End If
            Catch Ex As Exception
                Me.RaiseException(Ex)
            End Try
        End Get
    End Property
#End Region

#Region "Public Methods"
    Public Sub AppendText(ByVal [Line] As String)
        Try
            ' InStr is 1-based and returns 0 when the text is not found, so > 0 means present.
            ' Lowercasing first makes "<HTML>" match at position 1. A Nothing line fails in
            ' ToLower, and that error goes to RaiseException.
            If InStr([Line].ToLower, "<html") > 0 Then
                Me.WebBrowser1.HTML([Line], True, ValreRa.NetzFrame.Desk.Controls2.WebBrowser.Transition.NoTransition, 4, ValreRa.NetzFrame.Desk.Controls2.WebBrowser.Transition.NoTransition, 4, "", 1)
                Me.WebBrowser1.BringToFront()
            Else
                Me.EditRichTextBox1.AppendText([Line])
                Me.EditRichTextBox1.BringToFront()
            End If
        Catch Ex As Exception
            Me.RaiseException(Ex)
        End Try
    End Sub

    Public Sub AppendText(ByVal [Lines]() As String)
        Try
            Dim blnHTML As Boolean
            Dim strLine As String

            ' One matching line is enough. For {"Title", "<Html><body>x"}, the second line sets
            ' blnHTML, and the whole array goes to the browser, not only that line. An empty array
            ' leaves blnHTML False and goes to the edit box.
            For Each strLine In [Lines]
                If InStr(strLine.ToLower, "<html") > 0 Then
                    blnHTML = True
                    Exit For
                End If
            Next

            If blnHTML Then
                Me.WebBrowser1.HTML([Lines], True, ValreRa.NetzFrame.Desk.Controls2.WebBrowser.Transition.NoTransition, 4, ValreRa.NetzFrame.Desk.Controls2.WebBrowser.Transition.NoTransition, 4)
                Me.WebBrowser1.BringToFront()
            Else
                Me.EditRichTextBox1.AppendText([Lines])
                Me.EditRichTextBox1.BringToFront()
            End If
        Catch Ex As Exception
            Me.RaiseException(Ex)
        End Try
    End Sub

    Public Sub AppendText(ByVal [Lines] As System.Collections.Specialized.StringCollection)
        Try
            Dim blnHTML As Boolean
            For Each strLine As String In [Lines]
                If InStr(strLine.ToLower, "<html") > 0 Then
                    blnHTML = True
                    Exit For
                End If
            Next

            If blnHTML Then
                Me.WebBrowser1.HTML([Lines], True, ValreRa.NetzFrame.Desk.Controls2.WebBrowser.Transition.NoTransition, 4, ValreRa.NetzFrame.Desk.Controls2.WebBrowser.Transition.NoTransition, 4)
                Me.WebBrowser1.BringToFront()
            Else
                ' The edit box takes an array, so the collection is copied into one of exactly
                ' Count slots. With Count 0 the upper bound is -1, which gives an empty array.
                Dim listLines(Lines.Count - 1) As String
                [Lines].CopyTo(listLines, 0)
                Me.EditRichTextBox1.AppendText(listLines)
                Me.EditRichTextBox1.BringToFront()
            End If
        Catch Ex As Exception
            Me.RaiseException(Ex)
        End Try
    End Sub

    Public Sub Navigate(ByVal URL As String)
        Try
            Me.WebBrowser1.Navigate(URL)
            Me.WebBrowser1.BringToFront()
        Catch Ex As Exception
            Me.RaiseException(Ex)
        End Try
    End Sub

    Public Sub NavigateLocal(ByVal FileName As String, Optional ByVal PathInFileName As Boolean = False)
        Try
            Dim strPath As String = ""
            If PathInFileName = False Then
                strPath = Me.CallerAssemblyLocation
            End If

            ' The two parts are joined with no separator added, so CallerAssemblyLocation must end
            ' with one or FileName must start with one. With PathInFileName True, FileName is used
            ' unchanged.
            Me.Navigate(strPath & FileName)
        Catch Ex As Exception
            Me.RaiseException(Ex)
        End Try
    End Sub
#End Region

#Region "Private Methods"
    Private Sub MeException(ByVal Ex As Exception) Handles Me.Exception
        Xception.Handler(Ex)
    End Sub

    ''' <summary>
    ''' Each browser event below is re-raised as the matching exception, message or warning of this
    ''' control, so subscribers to this control also receive what the browser reports.
    ''' </summary>
    Private Sub WebBrowser1_Exception(ByVal Ex As System.Exception) Handles WebBrowser1.Exception
        Me.RaiseException(Ex)
    End Sub

    Private Sub WebBrowser1_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles WebBrowser1.ExceptionMessage
        Me.RaiseException(Message, ExceptionType)
    End Sub

    Private Sub WebBrowser1_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles WebBrowser1.ExceptionMessages
        Me.RaiseException(Messages)
    End Sub

    Private Sub WebBrowser1_Message(ByVal What As String) Handles WebBrowser1.Message
        Me.RaiseMessage(What)
    End Sub

    Private Sub WebBrowser1_Warning(ByVal Message As String) Handles WebBrowser1.Warning
        Me.RaiseWarning(Message)
    End Sub
#End Region

End Class
