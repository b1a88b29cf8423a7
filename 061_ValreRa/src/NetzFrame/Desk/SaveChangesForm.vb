' A dialog with yes, no and cancel buttons that passes the user's choice to the message wrapper
' given to its constructor, then closes itself. If passing the choice fails, the error is reported
' and the dialog stays open.
Option Strict On

Imports ValreRa.NetzFrame.Data.com

Namespace ValreRa.NetzFrame.Desk

<Serializable()> Public Class SaveChangesForm

    ''' <summary>
    ''' Stays Nothing when the parameterless constructor is used, so button presses then end in
    ''' RaiseException.
    ''' </summary>
    Private mobjYNCMessageWrapper As YNCMessageWrapper

    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal CallerAssemblyLocation As String, ByVal YNCMessageWrapper As YNCMessageWrapper)
        MyBase.New(CallerAssemblyLocation)
        Try
            InitializeComponent()
            mobjYNCMessageWrapper = YNCMessageWrapper
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub YncButtons1_Yes() Handles YncButtons1.Yes
        Try
            ' The answer is sent before closing. If Send throws, Close is skipped and the user can
            ' try again.
            mobjYNCMessageWrapper.Send(YNC.Yes)
            Me.Close()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub YncButtons1_No() Handles YncButtons1.No
        Try
            mobjYNCMessageWrapper.Send(YNC.No)
            Me.Close()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub YncButtons1_Cancel() Handles YncButtons1.Cancel
        Try
            mobjYNCMessageWrapper.Send(YNC.Cancel)
            Me.Close()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
End Class

End Namespace
