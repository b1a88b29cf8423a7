Partial Class PrivacyPolicyForm
    Inherits ValreRa.NetzFrame.Desk.MDIChild
    Friend WithEvents WebBrowserWithControls1 As ValreRa.NetzFrame.Desk.Controls2.WebBrowserWithControls

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.WebBrowserWithControls1 = New ValreRa.NetzFrame.Desk.Controls2.WebBrowserWithControls(Me.CallerAssemblyLocation)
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
        'PrivacyPolicyForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(680, 560)
        Me.Controls.Add(Me.WebBrowserWithControls1)
        Me.Name = "PrivacyPolicyForm"
        Me.Text = "ValreRa Co. Privacy Policy"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
