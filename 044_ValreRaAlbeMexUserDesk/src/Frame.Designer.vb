Partial Class Frame
    Inherits ValreRa.NetzFrame.Desk.SDIForm

#Region " Windows Form Designer generated code "

    Friend WithEvents WWDChannelsControl1 As ValreRa.AlbeMex.User.Desk.Controls.WWDChannelsControl
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents SprocParamsDataGrid1 As ValreRa.NetzFrame.Desk.Controls1.SprocParamsDataGrid
    Friend WithEvents DataReturnTypeComboBox1 As ValreRa.AlbeMex.User.Desk.Controls.DataReturnTypeComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Frame))
        Me.WWDChannelsControl1 = New ValreRa.AlbeMex.User.Desk.Controls.WWDChannelsControl
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.SprocParamsDataGrid1 = New ValreRa.NetzFrame.Desk.Controls1.SprocParamsDataGrid
        Me.DataReturnTypeComboBox1 = New ValreRa.AlbeMex.User.Desk.Controls.DataReturnTypeComboBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.DataGrid1 = New System.Windows.Forms.DataGrid
        Me.SuspendLayout()
        '
        'WWDChannelsControl1
        '
        Me.WWDChannelsControl1.Location = New System.Drawing.Point(8, 8)
        Me.WWDChannelsControl1.Name = "WWDChannelsControl1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(248, 8)
        Me.GroupBox1.Size = New System.Drawing.Size(384, 48)
        Me.GroupBox1.Text = "AlbeMex Domain Host"
        Me.TextBox1.Location = New System.Drawing.Point(9, 18)
        Me.TextBox1.Size = New System.Drawing.Size(366, 22)
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TextBox2)
        Me.GroupBox2.Location = New System.Drawing.Point(248, 64)
        Me.GroupBox2.Size = New System.Drawing.Size(384, 48)
        Me.GroupBox2.Text = "AlbeMex Key"
        Me.TextBox2.Location = New System.Drawing.Point(9, 18)
        Me.TextBox2.Size = New System.Drawing.Size(366, 22)
        '
        'RadioButton1, RadioButton2
        '
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(8, 152)
        Me.RadioButton1.Size = New System.Drawing.Size(80, 24)
        Me.RadioButton1.Text = "&Query"
        Me.RadioButton2.Location = New System.Drawing.Point(96, 152)
        Me.RadioButton2.Size = New System.Drawing.Size(144, 24)
        Me.RadioButton2.Text = "&Stored Procedure"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(8, 180)
        Me.TextBox3.Size = New System.Drawing.Size(624, 22)
        '
        'SprocParamsDataGrid1
        '
        Me.SprocParamsDataGrid1.Location = New System.Drawing.Point(8, 208)
        Me.SprocParamsDataGrid1.Size = New System.Drawing.Size(624, 96)
        Me.SprocParamsDataGrid1.Visible = False
        '
        'DataReturnTypeComboBox1
        '
        Me.DataReturnTypeComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DataReturnTypeComboBox1.Location = New System.Drawing.Point(248, 152)
        Me.DataReturnTypeComboBox1.Size = New System.Drawing.Size(160, 24)
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(424, 152)
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.Text = "&Execute"
        '
        'DataGrid1
        '
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.Location = New System.Drawing.Point(8, 312)
        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.Size = New System.Drawing.Size(624, 216)
        '
        'Frame
        '
        Me.ClientSize = New System.Drawing.Size(640, 556)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.WWDChannelsControl1, Me.GroupBox1, Me.GroupBox2, Me.RadioButton1, Me.RadioButton2, Me.TextBox3, Me.SprocParamsDataGrid1, Me.DataReturnTypeComboBox1, Me.Button1, Me.DataGrid1})
        Me.DeviceName = "User"
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Frame"
        Me.Text = "AlbeMex : User"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
