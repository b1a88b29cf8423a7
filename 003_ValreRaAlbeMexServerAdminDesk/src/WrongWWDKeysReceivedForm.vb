Imports ValreRa.NetzFrame.Desk.Controls1
Imports ValreRa.NetzFrame.Data.Com


''' <summary>
''' MDI child listing rejected keys. Refresh clears the box and raises RefreshMessages with this
''' form's own wrapper. That wrapper's Received event feeds Say.
''' </summary>
Public Class WrongWWDKeysReceivedForm

    Friend Event RefreshMessages(ByVal StringsWrapper As StringsMessageWrapper)
    Private WithEvents mobjStringsWrapper As StringsMessageWrapper

#Region " Contructors "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Instantiate new objects
        mobjStringsWrapper = New StringsMessageWrapper

    End Sub

#End Region

#Region " Say what? "

    ''' <summary>
    ''' Say only appends and never clears; only Button1_Click clears. A null array and an empty
    ''' array both show the same notice.
    ''' </summary>
    Friend Sub Say(ByVal WrongWWDKeysReceived() As String)
        Try

            'Say
            If WrongWWDKeysReceived IsNot Nothing Then
                If WrongWWDKeysReceived.Length > 0 Then
                    Me.EditRichTextBox1.AppendText(WrongWWDKeysReceived)
                Else
                    Me.EditRichTextBox1.AppendText(("No wrong AlbeMex Keys have been received."))
                End If
            Else
                Me.EditRichTextBox1.AppendText(("No wrong AlbeMex Keys have been received."))
            End If

        Catch ex As Exception
            'Let the user know what went wrong.
            MyBase.RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " Button 1 Click "

    ''' <summary>
    ''' Button1.Click is also handled by Label_Clear, so one click clears both the box and the
    ''' status line.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The clear comes before the event is raised because Say only appends. A reply raised
        ' while RefreshMessages runs would otherwise be mixed with the old list.
        Try
            'Refresh / Clear
            Me.EditRichTextBox1.Clear()

            'Refresh and wait for new messages
            RaiseEvent RefreshMessages(Me.mobjStringsWrapper)

        Catch ex As Exception
            'Let the user know what went wrong.
            MyBase.RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " StringsWrapper "

    ''' <summary>
    ''' Keys handed back through the wrapper given out in RefreshMessages arrive here.
    ''' </summary>
    Private Sub mobjStringsWrapper_Received(ByVal Strings() As String) Handles mobjStringsWrapper.Received

        'Say what?
        Say(Strings)

    End Sub

#End Region

#Region " Form Message "

    Private Sub Form_Message(ByVal What As String, ByVal TextAlignment As System.Windows.Forms.HorizontalAlignment) Handles MyBase.Message
        Try
            'If this form was called to show a message then show it.
            Me.Label1.Text = What

        Catch ex As Exception
            'Let the user know what went wrong.
            MyBase.RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " Label Clear "

    ''' <summary>
    ''' A message shown by Form_Message lasts only until the form is resized, clicked or moved, or
    ''' Refresh is pressed.
    ''' </summary>
    Private Sub Label_Clear(ByVal o As Object, ByVal e As EventArgs) Handles MyBase.Resize, MyBase.Click, MyBase.LocationChanged, Button1.Click
        Try
            Me.Label1.Text = ""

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

End Class
