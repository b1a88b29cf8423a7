' Runs a welcome window as the program's entry point: Main starts the message loop on a new
' instance of this form. Clicking the link opens a browser window, and the button opens a help
' file. Hovering over either control shows a hand cursor and sends a hint through RaiseMessage;
' leaving restores the default cursor and sends an empty message. Every handler catches any
' exception and passes it to RaiseException.
Imports System.Windows.Forms.Control
Imports ValreRa.NetzFrame.Desk

<Serializable()> _
Public Class Form : Inherits SDIForm

    ''' <summary>
    ''' Windows Forms expects its UI thread to run in a single-threaded apartment.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New Form())
    End Sub

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub


    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' Each click creates another non-modal window, so earlier ones stay open.
            Dim datanetz As New ValreRaHomeBrowserForm
            datanetz.Show()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' The relative name is resolved against the current working directory and opened by
            ' the shell's associated viewer.
            Process.Start("NetzFrame R1 Developer.chm")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Button1_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.MouseEnter
        Try
            Me.Cursor = Cursors.Hand
            RaiseMessage("Show NetzFrame help.", HorizontalAlignment.Center)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Button1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.MouseLeave
        Try
            Me.Cursor = Cursors.Default
            ' The empty text replaces the hint shown on MouseEnter.
            RaiseMessage("", HorizontalAlignment.Center)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub LinkLabel1_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabel1.MouseEnter
        Try
            Me.Cursor = Cursors.Hand
            RaiseMessage("Go ValreRa Co. home page.", HorizontalAlignment.Center)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub LinkLabel1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabel1.MouseLeave
        Try
            Me.Cursor = Cursors.Default
            RaiseMessage("", HorizontalAlignment.Center)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
End Class
