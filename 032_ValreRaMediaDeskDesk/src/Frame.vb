Imports ValreRa.NetzFrame.Assembly

''' <summary>
''' The Media Desk window, the program that resource locators (.dzrl) open with. Each locator named
''' on the command line is played and opened for publishing; with none, a new locator is opened
''' for publishing.
''' </summary>
Public Class Frame
    Inherits NetzFrame.Desk.DocStateMDIParent

    <STAThread()> Public Shared Sub Main()
        Application.Run(New Frame)
    End Sub

    Public Sub New()
        MyBase.New(Local.Location)
        Me.Text = "Media Desk"
    End Sub

    Private Sub Frame_Loaded() Handles MyBase.Loaded
        Try
            ShowChildForm(New WelcomeForm(Me.CallerAssemblyLocation), True)
            Dim lstrLocators() As String = Array.FindAll(Global.System.Environment.GetCommandLineArgs(), Function(Arg) Arg.EndsWith(".dzrl"))
            If lstrLocators.Length = 0 Then ShowChildForm(New PublishForm(Me.CallerAssemblyLocation), True)
            For Each lstrLocator As String In lstrLocators
                ShowChildForm(New PublishForm(Me.CallerAssemblyLocation, lstrLocator), False)
                ShowChildForm(New MediaForm(Me.CallerAssemblyLocation, lstrLocator), False)
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

End Class
