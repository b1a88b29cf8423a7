Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Desk.Controls1

Partial Class WWDKeysControl
    Inherits UserControlZ

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents AddFindTextbox1 As AddFindTextbox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents NdcButtons1 As NDCButtons
    Friend WithEvents CortexCheckList1 As CortexCheckList

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.AddFindTextbox1 = New AddFindTextbox
        Me.NdcButtons1 = New NDCButtons
        Me.CortexCheckList1 = New CortexCheckList
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.AddFindTextbox1)
        Me.GroupBox1.Controls.Add(Me.NdcButtons1)
        Me.GroupBox1.Controls.Add(Me.CortexCheckList1)
        Me.GroupBox1.Location = New System.Drawing.Point(3, -3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(317, 475)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'AddFindTextbox1
        '
        Me.AddFindTextbox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddFindTextbox1.Location = New System.Drawing.Point(11, 391)
        Me.AddFindTextbox1.Name = "AddFindTextbox1"
        Me.AddFindTextbox1.Size = New System.Drawing.Size(296, 64)
        Me.AddFindTextbox1.TabIndex = 7
        Me.AddFindTextbox1.Tag = "State"
        '
        'NdcButtons1
        '
        Me.NdcButtons1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NdcButtons1.Location = New System.Drawing.Point(120, 35)
        Me.NdcButtons1.Name = "NdcButtons1"
        Me.NdcButtons1.Size = New System.Drawing.Size(176, 24)
        Me.NdcButtons1.TabIndex = 6
        '
        'CortexCheckList1
        '
        Me.CortexCheckList1.BoxText = "AlbeMex Keys"
        Me.CortexCheckList1.CheckOnClick = False
        Me.CortexCheckList1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CortexCheckList1.Location = New System.Drawing.Point(8, 13)
        Me.CortexCheckList1.Name = "CortexCheckList1"
        Me.CortexCheckList1.Size = New System.Drawing.Size(304, 379)
        Me.CortexCheckList1.TabIndex = 5
        '
        'WWDKeysControl
        '
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "WWDKeysControl"
        Me.Size = New System.Drawing.Size(320, 464)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
