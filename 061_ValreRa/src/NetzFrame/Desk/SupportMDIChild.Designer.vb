Imports ValreRa.NetzFrame.Desk.Controls2

Namespace ValreRa.NetzFrame.Desk

    Partial Class SupportMDIChild
        Inherits MDIChild

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Friend WithEvents WebBrowserWithControls1 As WebBrowserWithControls
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.WebBrowserWithControls1 = New WebBrowserWithControls
            Me.SuspendLayout()
            '
            'WebBrowserWithControls1
            '
            Me.WebBrowserWithControls1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.WebBrowserWithControls1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.WebBrowserWithControls1.Location = New System.Drawing.Point(4, 5)
            Me.WebBrowserWithControls1.Name = "WebBrowserWithControls1"
            Me.WebBrowserWithControls1.Size = New System.Drawing.Size(680, 555)
            Me.WebBrowserWithControls1.TabIndex = 0
            '
            'SupportMDIChild
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
            Me.ClientSize = New System.Drawing.Size(680, 560)
            Me.Controls.Add(Me.WebBrowserWithControls1)
            Me.Name = "SupportMDIChild"
            Me.Text = "ValreRa Co. Support"
            Me.ResumeLayout(False)
        End Sub

    End Class

End Namespace
