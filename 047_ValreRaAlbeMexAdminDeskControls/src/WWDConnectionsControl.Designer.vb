Partial Class WWDConnectionsControl
    Inherits NetzFrame.Desk.Controls0.UserControlZ

	'UserControl overrides dispose to clean up the component list.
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
    Friend WithEvents DbLogonWithDBType1 As NetzFrame.Desk.Controls1.DBLogonWithDBType
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents WwdKeysControl1 As WWDKeysControl
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.DbLogonWithDBType1 = New ValreRa.NetzFrame.Desk.Controls1.DBLogonWithDBType
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.WwdKeysControl1 = New WWDKeysControl
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DbLogonWithDBType1
        '
        Me.DbLogonWithDBType1.AllowBlankPassword = False
        Me.DbLogonWithDBType1.ButtonText_Failed = "Failed"
        Me.DbLogonWithDBType1.ButtonText_Succeeded = "Succeeded"
        Me.DbLogonWithDBType1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DbLogonWithDBType1.Location = New System.Drawing.Point(8, 15)
        Me.DbLogonWithDBType1.Name = "DbLogonWithDBType1"
        Me.DbLogonWithDBType1.Size = New System.Drawing.Size(328, 320)
        Me.DbLogonWithDBType1.TabIndex = 1
        Me.DbLogonWithDBType1.TestButtonText = "Test Connection"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.WwdKeysControl1)
        Me.GroupBox1.Controls.Add(Me.DbLogonWithDBType1)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(648, 496)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'WwdKeysControl1
        '
        Me.WwdKeysControl1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WwdKeysControl1.Location = New System.Drawing.Point(320, 16)
        Me.WwdKeysControl1.Name = "WwdKeysControl1"
        Me.WwdKeysControl1.Size = New System.Drawing.Size(320, 472)
        Me.WwdKeysControl1.TabIndex = 1
        Me.WwdKeysControl1.WWDConnections = Nothing
        '
        'WWDConnectionsControl
        '
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "WWDConnectionsControl"
        Me.Size = New System.Drawing.Size(648, 496)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
