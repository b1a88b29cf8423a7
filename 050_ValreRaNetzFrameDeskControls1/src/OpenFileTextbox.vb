' A user control that pairs a text box with a button that opens a file dialog. A chosen file name
' is written into the box through the Text property, which also copies it into the tooltip so long
' paths can be read in full. The control then raises FileSelected. Changes to the inner text box
' are passed on through the control's own TextChanged event. The filter and title are stored on
' the dialog itself, so they must be set before the button is clicked.
Option Strict On

Imports ValreRa.NetzFrame.Syztem.Xception

<System.Serializable()>Public Class OpenFileTextbox
    Inherits ValreRa.NetzFrame.Desk.Controls0.UserControlZ

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        ' ?This call is required by the Windows Form Designer.
        InitializeComponent()

        ' ?Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)

        Try
            InitializeComponent()

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Passes the value straight through to the dialog, so it uses the dialog's filter syntax, e.g.
    ''' "Text files|*.txt".
    ''' </summary>
    Public Property FileFilter() As String
        Get
            Return OpenFileDialog1.Filter
        End Get

        Set(ByVal Value As String)
            OpenFileDialog1.Filter = Value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return OpenFileDialog1.Title
        End Get

        Set(ByVal Value As String)
            OpenFileDialog1.Title = Value
        End Set
    End Property

    ''' <summary>
    ''' Hides the base Text and works on the inner text box instead, keeping the tooltip the same as
    ''' the shown path.
    ''' </summary>
    Public Overloads Property Text() As String
        Get
            Return TextBox1.Text
        End Get
        Set(ByVal file As String)
            Try
                TextBox1.Text = file
                ToolTip1.SetToolTip(TextBox1, file)

            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Set
    End Property

#End Region

#Region " Events "

    ''' <summary>
    ''' Passes the inner box's sender on unchanged, so handlers receive TextBox1, not this control.
    ''' </summary>
    Private Sub Text_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Try
            RaiseEvent TextChanged(sender, e)

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Public Event TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' The box is disabled while the modal dialog is open and enabled again whether the user picks
    ''' a file or cancels.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        Try
            TextBox1.Enabled = False
            If OpenFileDialog1.ShowDialog = DialogResult.OK Then
                Dim file As String = OpenFileDialog1.FileName
                TextBox1.Enabled = True
                ' Setting the text raises TextChanged before FileSelected, so handlers of
                ' FileSelected already see the new Text.
                Me.Text = file
                RaiseEvent FileSelected(file)
            End If
            TextBox1.Enabled = True

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

    Public Event FileSelected(ByVal File As String)

    ''' <summary>
    ''' Selects the whole path on focus, so typing replaces it instead of adding to it.
    ''' </summary>
    Private Sub TextBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Enter

        Try
            TextBox1.SelectAll()

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

    Private Sub MeException(ByVal Ex As Exception) Handles Me.Exception

        ValreRa.NetzFrame.Syztem.Xception.Handler(Ex)

    End Sub

#End Region

End Class
