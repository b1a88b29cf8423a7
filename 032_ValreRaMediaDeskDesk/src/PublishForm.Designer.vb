Partial Class PublishForm
    Inherits NetzFrame.Desk.OCADocStateMDIChild

#Region " Designer Variables "
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents OcaButtons1 As NetzFrame.Desk.Controls1.OCAButtons
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents MediaSeriesDataGrid1 As MediaSeriesDataGrid
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents AdButtons1 As NetzFrame.Desk.Controls1.ADButtons
    Friend WithEvents DataGridTableStyle2 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents DataGridTableStyle3 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents DataGridTableStyle4 As System.Windows.Forms.DataGridTableStyle
    Private components As System.ComponentModel.IContainer
#End Region

#Region " Windows Form Designer generated code "
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If (Not components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PublishForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.MediaSeriesDataGrid1 = New MediaSeriesDataGrid()
        Me.DataGridTableStyle4 = New System.Windows.Forms.DataGridTableStyle()
        Me.DataGridTableStyle3 = New System.Windows.Forms.DataGridTableStyle()
        Me.DataGridTableStyle2 = New System.Windows.Forms.DataGridTableStyle()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.AdButtons1 = New NetzFrame.Desk.Controls1.ADButtons()
        Me.OcaButtons1 = New NetzFrame.Desk.Controls1.OCAButtons()
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.MediaSeriesDataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(19, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(709, 517)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Media File(s)"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Controls.Add(Me.MediaSeriesDataGrid1)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 111)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(681, 387)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Series File(s)"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(576, 342)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(86, 26)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "&Test"
        '
        'MediaSeriesDataGrid1
        '
        Me.MediaSeriesDataGrid1.AlternatingBackColor() = System.Drawing.Color.Azure
        Me.MediaSeriesDataGrid1.DataMember = ""
        Me.MediaSeriesDataGrid1.DataTable() = Nothing
        Me.MediaSeriesDataGrid1.HeaderForeColor() = System.Drawing.SystemColors.ControlText
        Me.MediaSeriesDataGrid1.Location = New System.Drawing.Point(10, 18)
        Me.MediaSeriesDataGrid1.Name = "MediaSeriesDataGrid1"
        Me.MediaSeriesDataGrid1.Size = New System.Drawing.Size(662, 314)
        Me.MediaSeriesDataGrid1.TabIndex = 0
        ' The three styles map no table (MappingName ""); Mono refuses a second style of the same
        ' mapping name, so one stands for them.
        Me.MediaSeriesDataGrid1.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle4})
        '
        'DataGridTableStyle4
        '
        Me.DataGridTableStyle4.DataGrid = Me.MediaSeriesDataGrid1
        Me.DataGridTableStyle4.HeaderForeColor() = System.Drawing.SystemColors.ControlText
        Me.DataGridTableStyle4.MappingName = ""
        '
        'DataGridTableStyle3
        '
        Me.DataGridTableStyle3.DataGrid = Me.MediaSeriesDataGrid1
        Me.DataGridTableStyle3.HeaderForeColor() = System.Drawing.SystemColors.ControlText
        Me.DataGridTableStyle3.MappingName = ""
        '
        'DataGridTableStyle2
        '
        Me.DataGridTableStyle2.DataGrid = Me.MediaSeriesDataGrid1
        Me.DataGridTableStyle2.HeaderForeColor() = System.Drawing.SystemColors.ControlText
        Me.DataGridTableStyle2.MappingName = ""
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ComboBox1)
        Me.GroupBox2.Controls.Add(Me.AdButtons1)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 28)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(678, 83)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Series Name"
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(10, 33)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(499, 24)
        Me.ComboBox1.TabIndex = 0
        Me.ComboBox1.Text = "Select Media Series"
        '
        'AdButtons1
        '
        Me.AdButtons1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdButtons1.Location = New System.Drawing.Point(528, 24)
        Me.AdButtons1.Name = "AdButtons1"
        Me.AdButtons1.Size = New System.Drawing.Size(128, 55)
        Me.AdButtons1.TabIndex = 2
        '
        'OcaButtons1
        '
        Me.OcaButtons1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OcaButtons1.GroupBoxText = ""
        Me.OcaButtons1.Location = New System.Drawing.Point(520, 528)
        Me.OcaButtons1.Name = "OcaButtons1"
        Me.OcaButtons1.Size = New System.Drawing.Size(216, 47)
        Me.OcaButtons1.TabIndex = 1
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.DataGrid = Nothing
        Me.DataGridTableStyle1.HeaderForeColor() = System.Drawing.SystemColors.ControlText
        Me.DataGridTableStyle1.MappingName = ""
        '
        'PublishForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(752, 606)
        Me.Controls.Add(Me.OcaButtons1)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "PublishForm"
        Me.Text = "Publish Resource Locator"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.OcaButtons1, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.MediaSeriesDataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
