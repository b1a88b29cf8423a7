Namespace NetzFrame.Desk.Controls4
Partial Class ValidatingColorCaptionBoxedComboBox
    Private Components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        'ValidatingColorCaptionBoxedComboBox
        '
        Me.Name = "ValidatingColorCaptionBoxedComboBox"

    End Sub
End Class
End Namespace
