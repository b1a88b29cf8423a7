Imports ValreRa.NetzFrame.Syztem

''' <summary>
''' A picture of the last result: a question mark before a try, OK after a success, No after a
''' failure.
''' </summary>
<Serializable()> Public Class OK_NO_PictureBox
    Inherits UserControlZ

    Public Enum InitialImage
        QuestionMark
        OK
        No
    End Enum

    Friend WithEvents PictureBox1 As New PictureBox

    Public Sub New()
        MyBase.New()
        ' Fills the control and centres the icon, so the control's size only sets the margin
        ' around the picture.
        Me.PictureBox1.Dock = DockStyle.Fill
        Me.PictureBox1.SizeMode = PictureBoxSizeMode.CenterImage
        Me.Controls.Add(Me.PictureBox1)
        ' Starts on the question mark, the state before any try.
        QuestionMark()
    End Sub

    Public WriteOnly Property Initial_Image() As InitialImage
        Set(ByVal Value As InitialImage)
            ' Any enum number outside OK and No, including undefined ones, falls to Case Else and
            ' shows the question mark.
            Select Case Value
                Case InitialImage.OK : OK()
                Case InitialImage.No : No()
                Case Else : QuestionMark()
            End Select
        End Set
    End Property

    Public Sub QuestionMark()
        ' The three states use the system question, information and error icons, each converted to
        ' a new bitmap on every call.
        Me.PictureBox1.Image = SystemIcons.Question.ToBitmap
    End Sub
    Public Sub OK()
        Me.PictureBox1.Image = SystemIcons.Information.ToBitmap
    End Sub
    Public Sub No()
        Me.PictureBox1.Image = SystemIcons.Error.ToBitmap
    End Sub
    ''' <summary>
    ''' Handles this control's own Exception event by passing the exception to Xception.Handler.
    ''' </summary>
    Private Sub MeException(ByVal Ex As Exception) Handles MyClass.Exception
        Xception.Handler(Ex)
    End Sub
End Class
