Partial Class DatabaseSupportForm
    Inherits Global.ValreRa.NetzFrame.Desk.SDIForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents WebBrowserWithControls1 As Global.ValreRa.NetzFrame.Desk.Controls2.WebBrowserWithControls

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.WebBrowserWithControls1 = New Global.ValreRa.NetzFrame.Desk.Controls2.WebBrowserWithControls
        Me.SuspendLayout()
        '
        'WebBrowserWithControls1
        '
        Me.WebBrowserWithControls1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.WebBrowserWithControls1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WebBrowserWithControls1.Location = New System.Drawing.Point(5, 2)
        Me.WebBrowserWithControls1.Name = "WebBrowserWithControls1"
        Me.WebBrowserWithControls1.Size = New System.Drawing.Size(680, 608)
        Me.WebBrowserWithControls1.TabIndex = 1
        '
        'DatabaseSupportForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(680, 638)
        Me.Controls.Add(Me.WebBrowserWithControls1)
        Me.Name = "DatabaseSupportForm"
        Me.Text = "Database Support"
        Me.Controls.SetChildIndex(Me.WebBrowserWithControls1, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
