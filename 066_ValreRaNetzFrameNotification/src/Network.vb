Imports ValreRa.NetzFrame.Syztem

<Serializable()> Public Class Network
    Inherits ObjectZ

    Sub New()
        MyBase.New()
    End Sub

    Public Sub SendMessage(ByVal Message As String, ByVal MachineOnLAN As String)
        Try
            ' Builds a command line such as "net send PC01 Backup done"; Shell starts it without
            ' waiting for it to finish.
            Shell("net send " & MachineOnLAN & " " & Message, AppWinStyle.MinimizedFocus)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
End Class
