' Groups OK, Cancel and Apply buttons, one per event, inside a captioned group box. On load, it
' makes the first two buttons the parent form's AcceptButton and CancelButton, so Enter and Esc
' also raise OK and Cancel.
Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Syztem

<Serializable()> _
Public Class OCAButtons
    Inherits UserControlZ

#Region " Constructor "
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        Try
            Me.InitializeComponent()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

#End Region


    Public Property GroupBoxText() As String
        Get
            ' Unlike the combo controls, the caption is returned untrimmed.
            Return Me.GroupBox1.Text
        End Get
        Set(ByVal Value As String)
            Me.GroupBox1.Text = Value
        End Set
    End Property

    Public Event OK()
    Public Event Cancel()
    Public Event Apply()

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent OK()
    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        RaiseEvent Cancel()
    End Sub

    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        RaiseEvent Apply()
    End Sub


    Private Sub OCAButtons_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' ParentForm is Nothing if the control is not on a form; the resulting exception goes
            ' to RaiseException, and neither key binding is set.
            Me.ParentForm.AcceptButton = Me.Button1
            Me.ParentForm.CancelButton = Me.Button2
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the base control's Exception event to the shared Xception.Handler.
    ''' </summary>
    Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
        Xception.Handler(Ex)
    End Sub

End Class
