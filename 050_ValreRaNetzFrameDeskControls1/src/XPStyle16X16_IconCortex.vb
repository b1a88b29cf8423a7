Imports ValreRa.NetzFrame.Data.Memory
Imports System.Resources.ResourceManager

<Serializable()> Public Class XPStyle16X16_IconCortex
    Inherits Cortex

    'Type should be determened by the number of the element 0-37 _
    '   group 0-14 center   _
    '   group 15-28 right   _
    '   group 29-37 left

    Public Sub New()
        MyBase.New

        Try
            Dim GG As New System.Resources.ResourceManager("WindowsXPStyle16X16_Icons", System.Reflection.Assembly.GetExecutingAssembly())
            Dim idx As Int16 = 0
            Dim GroupName As String

            ' Loads 38 icons keyed "0.ico" to "37.ico", matching the 0-37 numbering above.
            For idx = 0 To 37
                GroupName = idx.ToString & ".ico"
                Me.Add(GroupName, DirectCast(GG.GetObject(GroupName), System.Drawing.Icon))
            Next
        Catch ex As Exception
            ' A failure ends the loop, so icons already added stay and later ones are skipped.
            RaiseException(ex)
        End Try
    End Sub

End Class
