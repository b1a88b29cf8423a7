' A user control holding one button that raises OK when the button is clicked. On load it also
' makes that button the parent form's accept button, so pressing Enter on the form clicks it too.
' Exceptions raised through the control's Exception event go to the shared Xception handler.
Option Strict On

<System.Serializable()>Public Class OKButton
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

#Region " Events "

    Public Event OK()

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        RaiseEvent OK()

    End Sub

#End Region

#Region " Methods "
    Private Sub OKButton_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The control must already sit on a form when Load fires, because ParentForm is used
        ' directly here.
        Me.ParentForm.AcceptButton = Button1

    End Sub

    ''' <summary>
    ''' Receives the Exception event that RaiseException in the constructor can trigger.
    ''' </summary>
    Private Sub MeException(ByVal Ex As Exception) Handles Me.Exception

        ValreRa.NetzFrame.Syztem.Xception.Handler(Ex)

    End Sub

#End Region

End Class
