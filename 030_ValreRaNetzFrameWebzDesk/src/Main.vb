' Starts the desktop host: it scans the command-line arguments for configuration files, opens each
' one with one shared application object and runs the window type that the configuration asks for.
' Events raised by that object go to the handlers at the bottom. Those handlers log, show an error
' dialog or pass exceptions to a common handler. The shared flag mbooEx records that an exception
' was handled, and the license page opens only while it is still false.
Imports ValreRa.NetzFrame.Data.HardDrive.Extension
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Syztem.Base
Imports ValreRa.NetzFrame.Netz
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Assembly
Imports ValreRa.NetzFrame.Desk
Imports ValreRa.NetzFrame.Syztem.WebzDesk
Module Main

    ''' <summary>
    ''' Declared WithEvents so that its Exception, ExceptionMessage, DeveloperException and Message
    ''' events reach the Handles methods below. It is created once and reused for every matching
    ''' argument.
    ''' </summary>
    Private WithEvents mobjNetzApp As ValreRa.NetzFrame.Netz.App
    ''' <summary>
    ''' Set by every exception path. Once it is true, GotoBrowserForLicense does nothing, so a
    ''' failed load after an error opens no license page.
    ''' </summary>
    Private mbooEx As Boolean

    <STAThread()> Public Sub Main()

        Try
            Dim larrCommandLines As String() = ValreRa.NetzFrame.Syztem.Process.CommandLineArgs
            mobjNetzApp = New ValreRa.NetzFrame.Netz.App()
            Dim lstrCmd As String
            For Each lstrCmd In larrCommandLines
                ' Matches any argument that contains the extension anywhere in it. Application.Run
                ' blocks until its form closes, so a later matching argument is opened only after
                ' the earlier window is gone.
                If InStr(lstrCmd, ".wdzk") > 0 Then
                    Dim lobjNetzInit As WebzDeskConfig = New WebzDeskInitZFile(lstrCmd)
                    lobjNetzInit.Open(FileOpenMode.Read)
                    mobjNetzApp.Open(lobjNetzInit)
                    ' 1 runs a plain form, 2 an MDI parent and 3 an SDI form, and the app object
                    ' is cast to the matching loader type. A Nothing result from Load is treated
                    ' as a license failure.
                    Select Case lobjNetzInit.Interface
                        Case 1
                            Dim lfrmDesk As ValreRa.NetzFrame.Desk.FormZ = CType(mobjNetzApp, ValreRa.NetzFrame.Netz.aFormZ).Load()
                            If Not lfrmDesk Is Nothing Then
                                Application.Run(lfrmDesk)
                            Else
                                GotoBrowserForLicense()
                            End If
                        Case 2
                            Dim lfrmDesk As ValreRa.NetzFrame.Desk.MDIParent = CType(mobjNetzApp, ValreRa.NetzFrame.Netz.aMDIParent).Load()
                            If Not lfrmDesk Is Nothing Then
                                Application.Run(lfrmDesk)
                            Else
                                GotoBrowserForLicense()
                            End If
                        Case 3
                            Dim lfrmDesk As ValreRa.NetzFrame.Desk.SDIForm = CType(mobjNetzApp, ValreRa.NetzFrame.Netz.aSDIForm).Load()
                            If Not lfrmDesk Is Nothing Then
                                Application.Run(lfrmDesk)
                            Else
                                GotoBrowserForLicense()
                            End If
                        Case Else
                            ' Any other value leaves the loop through the outer Catch, so the
                            ' remaining arguments are not processed.
                            Throw New Exception("lintInterface case error.")
                    End Select
                End If
            Next
        Catch Ex As Exception
            RaiseException(Ex)
        End Try

    End Sub
    Private Sub GotoBrowserForLicense()
        Try
            If mbooEx = False Then
                System.Diagnostics.Process.Start("http://www.licensing-portal.example/license.htm")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub RaiseMessage(ByVal What As String)
        Try
            ' Messages from the app become information entries in the event log under the WebzDesk
            ' source.
            EventLog.WriteEntry("WebzDesk", What, System.Diagnostics.EventLogEntryType.Information)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    Private Sub RaiseException(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType)
        Try
            ' The browser is opened before mbooEx is set, so a license error opens the page unless
            ' an earlier exception was already recorded.
            If ExceptionType = ValreRa.NetzFrame.Syztem.ExceptionType.License Then
                GotoBrowserForLicense()
            End If
            mbooEx = True
            EventLog.WriteEntry("WebzDesk", ExceptionType.ToString + " : " + Message, System.Diagnostics.EventLogEntryType.Error)
            Dim lfrmError As New ValreRa.NetzFrame.Desk.ErrorForm(ValreRa.NetzFrame.Assembly.Local.Location)
            lfrmError.Text = "WebzDesk Error"
            lfrmError.Display(Message, ExceptionType)
            lfrmError.ShowDialog()
            lfrmError.Dispose()
        Catch Ex As Exception
            ' A failure while logging or showing the dialog goes to the Exception overload, not
            ' back into this one.
            RaiseException(Ex)
        End Try

    End Sub
    Private Sub RaiseException(ByVal Ex As Exception)
        mbooEx = True
        ValreRa.NetzFrame.Syztem.Xception.Handler(Ex)
    End Sub
    Private Sub mobjNetzApp_DeveloperException(ByVal Ex As System.Exception, ByVal aDeveloperInfo As ValreRa.NetzFrame.Syztem.WebzDesk.DeveloperInfo) Handles mobjNetzApp.DeveloperException
        mbooEx = True
        ' The developer details travel with the exception to the common handler, and the flag is
        ' set first so no license page follows.
        ValreRa.NetzFrame.Syztem.Xception.Handler(Ex, aDeveloperInfo)
    End Sub

    Private Sub mobjNetzApp_Exception(ByVal Ex As Exception) Handles mobjNetzApp.Exception
        RaiseException(Ex)
    End Sub

    Private Sub mobjNetzApp_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjNetzApp.ExceptionMessage
        RaiseException(ErrorMessage, ExceptionType)
    End Sub

    Private Sub mobjNetzApp_Message(ByVal What As String) Handles mobjNetzApp.Message
        RaiseMessage(What)
    End Sub

End Module
