' Displays server messages in an MDI child form. Button1 clears the text box and raises
' RefreshMessages, passing the form's own wrapper. When that wrapper raises Received, the handler
' passes the messages to Say, which writes them into the rich text box. Label1 shows text from the
' base form's Message event, and this file routes every caught exception to RaiseException.
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Desk


Public Class WWDServerMessagesForm
    Inherits MDIChild

    ''' <summary>
    ''' The only argument is the form's own wrapper. A listener fills that wrapper, and its Received
    ''' event then feeds Say.
    ''' </summary>
    Friend Event RefreshMessages(ByVal Boos As BoolMessagesWrapper)


    Private WithEvents mobjBoos As BoolMessagesWrapper


    Public Sub New()
        MyBase.New()

        InitializeComponent()

        mobjBoos = New BoolMessagesWrapper()
    End Sub
    ''' <summary>
    ''' A Nothing argument and an empty list give the same notice. Otherwise each message is copied
    ''' by index into a string array, and the array is appended in one call.
    ''' </summary>
    Friend Sub Say(ByVal Boos As BoolMessages)
        Try
            If Not Boos Is Nothing Then
                If Boos.Messages.Count > 0 Then
                    Dim s(Boos.Messages.Count) As String

                    Dim i As Integer
                    Dim c As Integer = Boos.Messages.Count - 1
                    For i = 0 To c
                        s(i) = Boos.Messages(i)
                    Next
                    Me.EditRichTextBox1.AppendText(s)
                Else
                    Me.EditRichTextBox1.AppendText("No AlbeMex server messages available.")
                End If
            Else
                Me.EditRichTextBox1.AppendText("No AlbeMex server messages available.")
            End If
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' Clearing before raising the event makes new messages replace the earlier output
            ' instead of following it.
            Me.EditRichTextBox1.Clear()

            RaiseEvent RefreshMessages(mobjBoos)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub
    Private Sub Warning_Handler(ByVal Message As String) Handles MyBase.Warning
        Try

        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

#Region "      mobjBoos      "

    Private Sub mobjBoos_Received(ByVal Boos As ValreRa.NetzFrame.Data.Com.BoolMessages) Handles mobjBoos.Received
        Try
            Me.Say(Boos)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

#End Region

#Region "      Label1      "

    Private Sub Form_Message(ByVal What As String, ByVal TextAlingment As System.Windows.Forms.HorizontalAlignment) Handles MyBase.Message
        Try
            Me.Label1.Text = What
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Button1.Click is also handled here, so a refresh clears the label text set by Form_Message.
    ''' </summary>
    Private Sub Label_Clear(ByVal o As Object, ByVal e As EventArgs) Handles MyBase.Resize, MyBase.Click, MyBase.LocationChanged, Button1.Click
        Try
            Me.Label1.Text = ""
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

#End Region


End Class
