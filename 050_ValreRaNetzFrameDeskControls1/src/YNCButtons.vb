' A control with three buttons whose clicks raise the Yes, No and Cancel events. On Load it makes
' Yes the parent form's accept button and Cancel its cancel button, so pressing Enter or Escape
' raises the same events as clicking. Text reads and writes the group box caption. Errors caught
' in the constructor and in Load go to RaiseException, and the control's own Exception event is
' passed on to Xception.Handler.
Option Strict On

Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.Memory

'YES NO CANCEL BUTTONS
<Serializable()> Public Class YNCButtons
    Inherits UserControlZ

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)

        'This Call is Required by user control designer [ ]
        Try
            InitializeComponent()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#Region " Programer Declarations "                                              'Programer Declarations.

    Public Event Yes()                                                     'Yes Event.
    Public Event No()                                                      'No Event.
    Public Event Cancel()                                               'Cancel Event.

#End Region

#Region " My Properties "                                                       'My Properties Area.

    'Text
    Public Shadows Property Text() As String
        Get
            ' The getter trims but the setter does not, so setting " Save " reads back as "Save".
            Return GroupBox1.Text.Trim()
        End Get
        Set(ByVal Nv As String)
            GroupBox1.Text = Nv
        End Set
    End Property

#End Region

#Region " My Methods "                                                          'My Methods Area.

    'My Yes Button Handler.
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent Yes()
    End Sub
    'My No Button Handler.
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        RaiseEvent No()
    End Sub
    'My Cancel Button Handler.
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        RaiseEvent Cancel()
    End Sub

    'My Event Handlers.
    Private Sub YNCButtons_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' ParentForm is Nothing when the control is not placed on a form; the assignment then
            ' throws, and the Catch below passes that error to RaiseException.
            Me.ParentForm.AcceptButton = Button1
            Me.ParentForm.CancelButton = Button3
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub MeException(ByVal Ex As Exception) Handles MyClass.Exception
        Xception.Handler(Ex)
    End Sub

#End Region

End Class
