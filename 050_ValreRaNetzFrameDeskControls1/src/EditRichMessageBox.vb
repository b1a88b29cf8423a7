' Shows messages in a rich text box inside a captioned group box, with a button that closes it.
' Caption maps to the group box title and Text to the rich text box contents, and the AppendText
' and Clear overloads forward to that box. Most public members catch any error and pass it to the
' base RaiseException rather than throwing, and the control's own Exception event is routed to
' Xception.Handler. Closing raises Hiding first, then hides the control and wipes its text.
Imports ValreRa.NetzFrame.Syztem

#Region "Rich Text Message Box"

<Serializable()> Public Class EditRichMessageBox
    Inherits ValreRa.NetzFrame.Desk.Controls0.UserControlZ

#Region "Events"

    Public Event Hiding()

#End Region

#Region "Inicialization"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Only this constructor guards InitializeComponent; the parameterless one lets any error
    ''' escape.
    ''' </summary>
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        Try
            InitializeComponent()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#End Region

#Region "Properties"

    Public Property Caption() As String
        Get
            Return Me.GroupBox1.Text
        End Get
        Set(ByVal SetMe As String)
            Me.GroupBox1.Text = SetMe
        End Set
    End Property

    ''' <summary>
    ''' Overloads hides the inherited Text, so this returns the message body, not the control's own
    ''' text; use Caption for the title.
    ''' </summary>
    Public Overloads Property Text() As String
        Get
            Return Me.EditRichTextBox1.Text
        End Get
        Set(ByVal SetMe As String)
            Me.EditRichTextBox1.Text = SetMe
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' The flag is passed through to the rich text box, which decides how a period is added to each
    ''' line.
    ''' </summary>
    Public Overloads Sub AppendText(ByVal Lines() As String, ByVal AddPeriodToEndOfEachLine As Boolean)
        Try
            Me.EditRichTextBox1.AppendText(Lines, AddPeriodToEndOfEachLine)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Public Overloads Sub AppendText(ByVal Lines() As String)
        Try
            Me.EditRichTextBox1.AppendText(Lines)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Public Overloads Sub AppendText(ByVal Lines As String)
        Try
            Me.EditRichTextBox1.AppendText(Lines)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Public Overloads Sub Clear()
        Try
            Me.EditRichTextBox1.Clear()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hiding is raised before Hide and Clear, so its handlers can still read the message through
    ''' Text; once it is cleared, the box opens empty the next time it is shown.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            RaiseEvent Hiding()
            Me.Hide()
            Me.EditRichTextBox1.Clear()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub EditRichMessageBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.ToolTip1.SetToolTip(Me.Button1, "Close Message(s).")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the control's own Exception event by passing the error to the shared
    ''' Xception.Handler.
    ''' </summary>
    Private Sub MeException(ByVal Ex As Exception) Handles Me.Exception
        Xception.Handler(Ex)
    End Sub

#End Region

End Class
#End Region
