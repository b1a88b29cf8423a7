Namespace ValreRa.NetzFrame.Desk

Partial Class ProxyDocStateMDIParent
    Inherits ValreRa.NetzFrame.Desk.DocStateMDIParent

    Private components As System.ComponentModel.IContainer
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(688, 438)
        Me.Name = "ProxyDocStateMDIParent"
        Me.Text = "ProxyDocStateMDIParent"
    End Sub
End Class

End Namespace
