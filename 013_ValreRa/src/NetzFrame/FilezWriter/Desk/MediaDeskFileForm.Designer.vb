Namespace NetzFrame.FilezWriter.Desk
Partial Class MediaDeskFileForm

    Friend WithEvents BoxedTextBox2 As ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox
    Friend WithEvents BoxedTextBox3 As ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox
    Friend WithEvents BoxedTextBox4 As ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents BoxedTextBox1 As ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox
    Friend WithEvents OcaButtons1 As ValreRa.NetzFrame.Desk.Controls1.OCAButtons
    Friend WithEvents BoxedButton1 As ValreRa.NetzFrame.Desk.Controls4.BoxedButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RequiredOptionalKey1 As ValreRa.NetzFrame.Desk.Controls4.RequiredOptionalKey
    Private components As System.ComponentModel.IContainer 'REQUIRED by Windows Form Designer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form Designer requires the following procedure
    'It may be modified in Windows Form Designer.
    'do not modify it in the code editor!
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.BoxedTextBox1 = New ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox
        Me.BoxedButton1 = New ValreRa.NetzFrame.Desk.Controls4.BoxedButton
        Me.OcaButtons1 = New ValreRa.NetzFrame.Desk.Controls1.OCAButtons
        Me.BoxedTextBox2 = New ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox
        Me.BoxedTextBox3 = New ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox
        Me.BoxedTextBox4 = New ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.RequiredOptionalKey1 = New ValreRa.NetzFrame.Desk.Controls4.RequiredOptionalKey
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BoxedTextBox1
        '
        Me.BoxedTextBox1.Caption = "Media File Name +"
        Me.BoxedTextBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoxedTextBox1.IsOptional = False
        Me.BoxedTextBox1.IsRequired = False
        Me.BoxedTextBox1.Location = New System.Drawing.Point(8, 10)
        Me.BoxedTextBox1.Name = "BoxedTextBox1"
        Me.BoxedTextBox1.Size = New System.Drawing.Size(400, 56)
        Me.BoxedTextBox1.TabIndex = 0
        Me.BoxedTextBox1.Tag = "Validating"
        '
        'BoxedButton1
        '
        Me.BoxedButton1.ButtonText = "&Test"
        Me.BoxedButton1.Caption = ""
        Me.BoxedButton1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoxedButton1.Location = New System.Drawing.Point(194, 272)
        Me.BoxedButton1.Name = "BoxedButton1"
        Me.BoxedButton1.Size = New System.Drawing.Size(208, 56)
        Me.BoxedButton1.TabIndex = 5
        Me.BoxedButton1.ToolTipText = Nothing
        '
        'OcaButtons1
        '
        Me.OcaButtons1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OcaButtons1.GroupBoxText = ""
        Me.OcaButtons1.Location = New System.Drawing.Point(192, 328)
        Me.OcaButtons1.Name = "OcaButtons1"
        Me.OcaButtons1.Size = New System.Drawing.Size(216, 48)
        Me.OcaButtons1.TabIndex = 6
        '
        'BoxedTextBox2
        '
        Me.BoxedTextBox2.Caption = "Local File Location #"
        Me.BoxedTextBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoxedTextBox2.IsOptional = False
        Me.BoxedTextBox2.IsRequired = False
        Me.BoxedTextBox2.Location = New System.Drawing.Point(8, 66)
        Me.BoxedTextBox2.Name = "BoxedTextBox2"
        Me.BoxedTextBox2.Size = New System.Drawing.Size(400, 56)
        Me.BoxedTextBox2.TabIndex = 1
        Me.BoxedTextBox2.Tag = "Validating"
        '
        'BoxedTextBox3
        '
        Me.BoxedTextBox3.Caption = "Remote File Domain Host #"
        Me.BoxedTextBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoxedTextBox3.IsOptional = False
        Me.BoxedTextBox3.IsRequired = False
        Me.BoxedTextBox3.Location = New System.Drawing.Point(8, 122)
        Me.BoxedTextBox3.Name = "BoxedTextBox3"
        Me.BoxedTextBox3.Size = New System.Drawing.Size(400, 56)
        Me.BoxedTextBox3.TabIndex = 2
        Me.BoxedTextBox3.Tag = "Validating"
        '
        'BoxedTextBox4
        '
        Me.BoxedTextBox4.Caption = "Title #"
        Me.BoxedTextBox4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoxedTextBox4.IsOptional = False
        Me.BoxedTextBox4.IsRequired = False
        Me.BoxedTextBox4.Location = New System.Drawing.Point(9, 178)
        Me.BoxedTextBox4.Name = "BoxedTextBox4"
        Me.BoxedTextBox4.Size = New System.Drawing.Size(253, 56)
        Me.BoxedTextBox4.TabIndex = 3
        Me.BoxedTextBox4.Tag = "Validating"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(261, 178)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(147, 48)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Background Image #"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(8, 17)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(128, 24)
        Me.CheckBox1.TabIndex = 0
        Me.CheckBox1.Text = "Show"
        '
        'RequiredOptionalKey1
        '
        Me.RequiredOptionalKey1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RequiredOptionalKey1.Location = New System.Drawing.Point(48, 275)
        Me.RequiredOptionalKey1.Name = "RequiredOptionalKey1"
        Me.RequiredOptionalKey1.Size = New System.Drawing.Size(96, 56)
        Me.RequiredOptionalKey1.TabIndex = 0
        Me.RequiredOptionalKey1.TabStop = False
        '
        'MediaDeskFileForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(414, 404)
        Me.Controls.Add(Me.RequiredOptionalKey1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BoxedTextBox4)
        Me.Controls.Add(Me.BoxedTextBox3)
        Me.Controls.Add(Me.BoxedTextBox2)
        Me.Controls.Add(Me.BoxedTextBox1)
        Me.Controls.Add(Me.BoxedButton1)
        Me.Controls.Add(Me.OcaButtons1)
        Me.DeviceName = "FilezWriter"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.HelpID = 1
        Me.MaximizeBox = False
        Me.Name = "MediaDeskFileForm"
        Me.Tag = "MD"
        Me.Text = "Media Desk Resource File"
        Me.Controls.SetChildIndex(Me.OcaButtons1, 0)
        Me.Controls.SetChildIndex(Me.BoxedButton1, 0)
        Me.Controls.SetChildIndex(Me.BoxedTextBox1, 0)
        Me.Controls.SetChildIndex(Me.BoxedTextBox2, 0)
        Me.Controls.SetChildIndex(Me.BoxedTextBox3, 0)
        Me.Controls.SetChildIndex(Me.BoxedTextBox4, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.RequiredOptionalKey1, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
