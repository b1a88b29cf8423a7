Partial Public NotInheritable Class WWDConnectionsForm
    Inherits ValreRa.NetzFrame.Desk.OCATwoProxyDocStateMDIChild

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents OcaButtons1 As ValreRa.NetzFrame.Desk.Controls1.OCAButtons
    Friend WithEvents WwdChannelControl1 As ValreRa.AlbeMex.Admin.Desk.Controls.WWDChannelControl
    Friend WithEvents WwdConnectionsControl1 As ValreRa.AlbeMex.Admin.Desk.Controls.WWDConnectionsControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(WWDConnectionsForm))
        Me.OcaButtons1 = New ValreRa.NetzFrame.Desk.Controls1.OCAButtons
        Me.WwdConnectionsControl1 = New ValreRa.AlbeMex.Admin.Desk.Controls.WWDConnectionsControl
        Me.WwdChannelControl1 = New ValreRa.AlbeMex.Admin.Desk.Controls.WWDChannelControl
        Me.SuspendLayout()
        '
        'OcaButtons1
        '
        Me.OcaButtons1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OcaButtons1.GroupBoxText = ""
        Me.OcaButtons1.Location = New System.Drawing.Point(444, 517)
        Me.OcaButtons1.Name = "OcaButtons1"
        Me.OcaButtons1.Size = New System.Drawing.Size(209, 43)
        Me.OcaButtons1.TabIndex = 3
        '
        'WwdConnectionsControl1
        '
        Me.WwdConnectionsControl1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WwdConnectionsControl1.Location = New System.Drawing.Point(4, -2)
        Me.WwdConnectionsControl1.Name = "WwdConnectionsControl1"
        Me.WwdConnectionsControl1.Size = New System.Drawing.Size(648, 514)
        Me.WwdConnectionsControl1.TabIndex = 4
        Me.WwdConnectionsControl1.Tag = "WWDConn"
        '
        'WwdChannelControl1
        '
        Me.WwdChannelControl1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WwdChannelControl1.HTTPChannelPort = CType(80, Short)
        Me.WwdChannelControl1.HTTPSChannelPort = CType(443, Short)
        Me.WwdChannelControl1.Location = New System.Drawing.Point(61, 340)
        Me.WwdChannelControl1.Name = "WwdChannelControl1"
        Me.WwdChannelControl1.Size = New System.Drawing.Size(208, 144)
        Me.WwdChannelControl1.TabIndex = 5
        '
        'WWDConnectionsForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(654, 588)
        Me.Controls.Add(Me.WwdChannelControl1)
        Me.Controls.Add(Me.WwdConnectionsControl1)
        Me.Controls.Add(Me.OcaButtons1)
        Me.DeviceName = "Administrator"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.HelpID = CType(3, Short)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "WWDConnectionsForm"
        Me.PopStateControls = True
        Me.Text = "Connections"
        Me.Controls.SetChildIndex(Me.OcaButtons1, 0)
        Me.Controls.SetChildIndex(Me.WwdConnectionsControl1, 0)
        Me.Controls.SetChildIndex(Me.WwdChannelControl1, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
