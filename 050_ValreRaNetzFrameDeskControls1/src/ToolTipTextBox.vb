' A text box whose tooltip always shows its current text, which helps when the text is wider than
' the box. On entry it selects all the text unless some text is already selected. Errors are sent
' to the shared Xception handler; if that handler fails too, the error is written to the Windows
' event log.
Option Strict On

<Serializable()> Public Class ToolTipTextBox
    Inherits System.Windows.Forms.TextBox

#Region " Windows Form Designer generated code "

    Public Sub New()

        MyBase.New()

        ' ?This call is required by the Windows Form Designer.
        InitializeComponent()


        ' ?Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' In multiline mode each line is added with a trailing CrLf, so the tooltip shows the same
    ''' line breaks as the box, plus one final break.
    ''' </summary>
    Private Sub ToolTipTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged

        Dim line As String
        Dim builder As System.Text.StringBuilder
        Try

            If MyBase.Multiline = True Then
                builder = New System.Text.StringBuilder
                For Each line In MyBase.Lines
                    builder.Append(line & vbCrLf)
                Next

                ToolTip1.SetToolTip(Me, builder.ToString)
                Return
            End If

            ToolTip1.SetToolTip(Me, MyBase.Text)

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The SelectionLength check keeps any selection already made, for example by a mouse click.
    ''' </summary>
    Private Sub TextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        'Select the text when it is entered.           
        Try
            'Makes sure that no other code has touched this property.
            If MyBase.SelectionLength = 0 Then MyBase.SelectAll()

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " Shared Methods "

    ''' <summary>
    ''' Shared and Protected, so derived text boxes report errors the same way. The inner catch
    ''' stops a failing handler from throwing back into event code.
    ''' </summary>
    Protected Shared Sub RaiseException(ByVal ex As Exception)
        Try
            ValreRa.NetzFrame.Syztem.Xception.Handler(ex)

        Catch _ex As Exception
            EventLog.WriteEntry("ValreRa.NetzFrame.Desk.Controls1.ToolTipTextBox", _ex.Message, EventLogEntryType.Error)
        End Try
    End Sub

#End Region

End Class
