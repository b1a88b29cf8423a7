' A dialog form that builds its designer controls on construction and opens a browser form when
' its link is clicked. Failures in the constructor and the handlers are passed to RaiseException
' instead of being thrown, and warnings from the base form go to debug output.
Imports ValreRa.NetzFrame.Desk
Imports System.Resources
Public NotInheritable Class AboutForm

#Region ".             Collections            ."
#End Region

#Region ".             Variables              ."
#End Region

#Region ".             Properties             ."
#End Region

#Region ".             Events                 ."
#End Region

#Region ".             Overridded             ."
#End Region

#Region ".             Constraction           ."
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub
    ''' <summary>
    ''' The caller's assembly location goes to the base constructor before any controls exist, and a
    ''' failure while building controls is reported instead of escaping to the caller.
    ''' </summary>
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)

        Try
            Me.InitializeComponent()

        Catch ex As System.Exception

            Me.RaiseException(ex)

        End Try
    End Sub
#End Region

#Region ".             Methods                ."
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' ShowDialog blocks until the browser form closes, and Using then disposes it.
            Using HomeBrowserForm As New ValreRaHomeBrowserForm
                HomeBrowserForm.ShowDialog()
            End Using
        Catch ex As System.Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    Private Sub Warning_Handler(ByVal Message As String) Handles MyBase.Warning
        Try
            ' Debug.WriteLine only runs in builds that define DEBUG, so release builds drop
            ' warnings silently.
            System.Diagnostics.Debug.WriteLine("Warning : " & Message)
        Catch ex As System.Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Exceptions from the base form go to the shared error handling.
    ''' </summary>
    Private Sub AboutForm_Exception(ByVal Ex As System.Exception) Handles MyBase.Exception
        ValreRa.NetzFrame.Syztem.Xception.Handler(Ex)
    End Sub

#End Region

#Region ".             Shared Methods         ."
#End Region

#Region ".             Procedures             ."
#End Region

End Class
