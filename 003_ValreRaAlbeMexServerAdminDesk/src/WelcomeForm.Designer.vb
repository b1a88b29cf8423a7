Partial Class WelcomeForm
    Inherits ValreRa.NetzFrame.Desk.MDIChild

    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(WelcomeForm))
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'LinkLabel1
        '
        CType(Me.LinkLabel1, System.Windows.Forms.Label).Image = CType(resources.GetObject("LinkLabel1.Image"), System.Drawing.Image)
        Me.LinkLabel1.Location = New System.Drawing.Point(2, 2)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(494, 302)
        Me.LinkLabel1.TabIndex = 1
        CType(Me.LinkLabel1, System.Windows.Forms.Label).TabStop = True
        Me.LinkLabel1.Text = "ValreRa Co."
        '
        'WelcomeForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ClientSize = New System.Drawing.Size(510, 324)
        Me.Controls.Add(Me.LinkLabel1)
        Me.DeviceName = "Administrator"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.HelpID = 1
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "WelcomeForm"
        Me.Text = "Welcome"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
