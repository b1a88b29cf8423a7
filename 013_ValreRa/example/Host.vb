' An example host for the 013 editors, not part of the first commit's code: the MDI parent that
' their own program, which is not in the code, would be. It opens each file named on the command
' line in its editor by the file's extension: .dszf (security file), .wdzk (WebzDesk), .dzrl (Media
' Desk). DocStateMDIParent gives each editor the shared state, its error windows and the save prompt.
Imports ValreRa.LanraTra.FilezWriter.Desk
Imports ValreRa.NetzFrame.FilezWriter.Desk

Public Class Host
    Inherits ValreRa.NetzFrame.Desk.DocStateMDIParent

    <STAThread()> Public Shared Sub Main()
        Application.Run(New Host)
    End Sub

    Public Sub New()
        MyBase.New(ValreRa.NetzFrame.Assembly.Local.Location)
        Me.Text = "FilezWriter"
    End Sub

    Private Sub Host_Loaded() Handles MyBase.Loaded
        For Each File As String In Environment.GetCommandLineArgs()
            Select Case IO.Path.GetExtension(File).ToLower
                Case ".dszf" : ShowChildForm(New SecurityFileForm(CallerAssemblyLocation, File), False)
                Case ".wdzk" : ShowChildForm(New WebzDeskFileForm(CallerAssemblyLocation, File), False)
                Case ".dzrl" : ShowChildForm(New MediaDeskFileForm(CallerAssemblyLocation, File), False)
            End Select
        Next
    End Sub

End Class
